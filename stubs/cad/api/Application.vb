' Stand-in for the CAD host's .NET API (Bricscad.ApplicationServices: Application, Document,
' DocumentCollection; Bricscad.Windows.Window; the late-bound AcadApplication menu objects); not the real product.

Imports System.Collections
Imports System.Collections.Generic
Imports Teigha.DatabaseServices

Namespace Bricscad.ApplicationServices

    ''' <summary>The running CAD application.</summary>
    Public NotInheritable Class Application

        Private Shared ReadOnly DocMgr As New DocumentCollection
        Private Shared ReadOnly SysVars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private Shared MainWin As Bricscad.Windows.Window
        Private Shared AcadApp As CadHostStandIn.HostAcadApplication

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return DocMgr
            End Get
        End Property

        Public Shared ReadOnly Property Version As System.Version
            Get
                Return New System.Version(21, 2)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow As Bricscad.Windows.Window
            Get
                If MainWin Is Nothing Then MainWin = New Bricscad.Windows.Window(CadHostStandIn.Host.MainForm)
                Return MainWin
            End Get
        End Property

        ''' <summary>Late-bound COM-style application object (menu groups).</summary>
        Public Shared ReadOnly Property AcadApplication As Object
            Get
                If AcadApp Is Nothing Then AcadApp = New CadHostStandIn.HostAcadApplication
                Return AcadApp
            End Get
        End Property

        Public Shared Function GetSystemVariable(name As String) As Object
            Dim doc As Document = DocMgr.MdiActiveDocument
            Select Case name.ToUpperInvariant()
                Case "DWGTITLED"
                    If doc Is Nothing Then Return CShort(0)
                    Return CShort(If(doc.Titled, 1, 0))
                Case "DWGPREFIX"
                    If doc Is Nothing Then Return Environment.CurrentDirectory & "\"
                    Return doc.Prefix
                Case "DWGNAME"
                    If doc Is Nothing Then Return ""
                    Return System.IO.Path.GetFileName(doc.Name)
                Case "_VERNUM"
                    ' CADHOST_VERNUM lets a run pose as another host release.
                    Return If(Environment.GetEnvironmentVariable("CADHOST_VERNUM"), "21.2.07")
                Case "ACADVER"
                    Return "21.2 BricsCAD"
                Case "COLORTHEME"
                    If SysVars.ContainsKey(name) Then Return SysVars(name)
                    Return CShort(1)
                Case "SRCHPATH"
                    If SysVars.ContainsKey(name) Then Return SysVars(name)
                    ' The user's support folder (the drawing's folder is searched apart from it).
                    Return System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Bricsys", "BricsCAD", "V21x64", "en_US", "Support")
                Case "CTAB"
                    Return "Model"
                Case "CLAYER"
                    If doc Is Nothing Then Return "0"
                    Return CadHostStandIn.HostDb.CurrentLayerName(doc.Database)
            End Select
            If SysVars.ContainsKey(name) Then Return SysVars(name)
            Return Nothing
        End Function

        Public Shared Sub SetSystemVariable(name As String, value As Object)
            Select Case name.ToUpperInvariant()
                Case "DWGTITLED", "DWGPREFIX", "DWGNAME", "_VERNUM", "ACADVER", "CTAB"
                    Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NotApplicable, "Read-only system variable " & name)
                Case "CLAYER"
                    Dim doc As Document = DocMgr.MdiActiveDocument
                    If doc IsNot Nothing Then CadHostStandIn.HostDb.SetCurrentLayer(doc.Database, CStr(value))
                    Return
            End Select
            SysVars(name) = value
        End Sub

        Public Shared Function ShowModalDialog(formToShow As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
            Return CadHostStandIn.Host.ShowModal(Nothing, formToShow)
        End Function

    End Class

    ''' <summary>One open drawing.</summary>
    Public Class Document

        Private ReadOnly Db As Database
        Private Ed As Bricscad.EditorInput.Editor
        Private FullPath As String
        Friend Titled As Boolean
        Friend ReadOnlyFlag As Boolean
        ' Current view (GetCurrentView/SetCurrentView) and UCS
        Friend ViewCenter As New Teigha.Geometry.Point2d(0, 0)
        Friend ViewWidth As Double = 100
        Friend ViewHeight As Double = 100

        Friend Sub New(database As Database, path As String, titled As Boolean, isReadOnly As Boolean)
            Db = database
            FullPath = path
            Me.Titled = titled
            ReadOnlyFlag = isReadOnly
        End Sub

        Public ReadOnly Property Database As Database
            Get
                Return Db
            End Get
        End Property

        Public ReadOnly Property Editor As Bricscad.EditorInput.Editor
            Get
                If Ed Is Nothing Then Ed = New Bricscad.EditorInput.Editor(Me)
                Return Ed
            End Get
        End Property

        ''' <summary>Full path of the drawing ("Drawing1.dwg" while untitled).</summary>
        Public ReadOnly Property Name As String
            Get
                Return FullPath
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean
            Get
                Return ReadOnlyFlag
            End Get
        End Property

        ''' <summary>DWGPREFIX: the drawing's folder with a trailing "\".</summary>
        Friend ReadOnly Property Prefix As String
            Get
                Dim dir As String = Nothing
                If Titled Then dir = System.IO.Path.GetDirectoryName(FullPath)
                If String.IsNullOrEmpty(dir) Then dir = Environment.CurrentDirectory
                If dir.EndsWith("\") OrElse dir.EndsWith("/") Then Return dir
                Return dir & "\"
            End Get
        End Property

        Friend Sub Rename(path As String)
            FullPath = path
            Titled = True
            ReadOnlyFlag = False
            CadHostStandIn.Host.UpdateCaption()
        End Sub

        Public Function LockDocument() As DocumentLock
            Return New DocumentLock
        End Function

    End Class

    ''' <summary>Returned by Document.LockDocument; disposing it unlocks (nothing to do here).</summary>
    Public NotInheritable Class DocumentLock
        Implements IDisposable

        Friend Sub New()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class DocumentCollectionEventArgs
        Inherits EventArgs

        Private ReadOnly Doc As Document

        Public Sub New(document As Document)
            Doc = document
        End Sub

        Public ReadOnly Property Document As Document
            Get
                Return Doc
            End Get
        End Property
    End Class

    Public Delegate Sub DocumentCollectionEventHandler(sender As Object, e As DocumentCollectionEventArgs)

    ''' <summary>The open documents.</summary>
    Public NotInheritable Class DocumentCollection
        Implements IEnumerable

        Private ReadOnly Docs As New List(Of Document)
        Private Active As Document
        Private Untitled As Integer

        Public Event DocumentCreated As DocumentCollectionEventHandler
        Public Event DocumentBecameCurrent As DocumentCollectionEventHandler
        Public Event DocumentActivated As DocumentCollectionEventHandler
        Public Event DocumentToBeDestroyed As DocumentCollectionEventHandler

        Friend Sub New()
        End Sub

        Public Property MdiActiveDocument As Document
            Get
                Return Active
            End Get
            Set(value As Document)
                If value Is Active Then Return
                Active = value
                If value IsNot Nothing Then HostApplicationServices.WorkingDatabase = value.Database
                CadHostStandIn.Host.UpdateCaption()
                If value IsNot Nothing Then
                    Dim e As New DocumentCollectionEventArgs(value)
                    RaiseEvent DocumentBecameCurrent(Me, e)
                    RaiseEvent DocumentActivated(Me, e)
                End If
            End Set
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Docs.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Docs.ToArray().GetEnumerator()
        End Function

        Public Function Open(fileName As String) As Document
            Return Open(fileName, False)
        End Function

        Public Function Open(fileName As String, forReadOnly As Boolean) As Document
            Return Open(fileName, forReadOnly, Nothing)
        End Function

        ''' <summary>Opens a drawing as a new document and makes it current.</summary>
        Public Function Open(fileName As String, forReadOnly As Boolean, password As String) As Document
            Dim full As String = System.IO.Path.GetFullPath(fileName)
            If Not System.IO.File.Exists(full) Then
                Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.FileNotFound, "Drawing not found: " & fileName)
            End If
            Dim db As New Database(False, True)
            db.ReadDwgFile(full, System.IO.FileShare.ReadWrite, True, "")
            Return AddDocument(New Document(db, full, True, forReadOnly))
        End Function

        ''' <summary>A new untitled drawing "DrawingN.dwg".</summary>
        Friend Function AddNew() As Document
            Untitled += 1
            Dim db As New Database(True, True)
            Return AddDocument(New Document(db, "Drawing" & Untitled & ".dwg", False, False))
        End Function

        Private Function AddDocument(doc As Document) As Document
            Docs.Add(doc)
            RaiseEvent DocumentCreated(Me, New DocumentCollectionEventArgs(doc))
            MdiActiveDocument = doc
            Return doc
        End Function

        ''' <summary>Closes a document; the last remaining one becomes current.</summary>
        Friend Sub CloseDocument(doc As Document)
            If Not Docs.Contains(doc) Then Return
            RaiseEvent DocumentToBeDestroyed(Me, New DocumentCollectionEventArgs(doc))
            Docs.Remove(doc)
            CadHostStandIn.Host.ForgetDocument(doc)
            If Active Is doc Then
                Active = Nothing
                HostApplicationServices.WorkingDatabase = Nothing
                If Docs.Count > 0 Then
                    MdiActiveDocument = Docs(Docs.Count - 1)
                Else
                    CadHostStandIn.Host.UpdateCaption()
                End If
            End If
        End Sub

    End Class

End Namespace

Namespace Bricscad.Windows

    ''' <summary>The application's main window (a hidden form of the host).</summary>
    Public Class Window

        Private ReadOnly Frm As System.Windows.Forms.Form

        Friend Sub New(form As System.Windows.Forms.Form)
            Frm = form
        End Sub

        Public Property Text As String
            Get
                If Frm Is Nothing Then Return "BricsCAD"
                Return Frm.Text
            End Get
            Set(value As String)
                If Frm IsNot Nothing Then Frm.Text = value
            End Set
        End Property

        Public ReadOnly Property Location As System.Drawing.Point
            Get
                If Frm Is Nothing Then Return System.Drawing.Point.Empty
                Return Frm.Location
            End Get
        End Property

        Public ReadOnly Property Size As System.Drawing.Size
            Get
                If Frm Is Nothing Then Return New System.Drawing.Size(1024, 768)
                Return Frm.Size
            End Get
        End Property

        Public ReadOnly Property Visible As Boolean
            Get
                Return Frm IsNot Nothing AndAlso Frm.Visible
            End Get
        End Property

    End Class

End Namespace

Namespace CadHostStandIn

    ''' <summary>Application.AcadApplication: answers the late-bound menu-group calls.</summary>
    Public Class HostAcadApplication

        Private ReadOnly Groups As New HostMenuGroups

        Public ReadOnly Property MenuGroups As HostMenuGroups
            Get
                Return Groups
            End Get
        End Property

    End Class

    Public Class HostMenuGroups
        Implements IEnumerable

        Private ReadOnly Items As New List(Of HostMenuGroup)

        Friend Sub New()
            Items.Add(New HostMenuGroup(Me, "BRICSCAD", New List(Of String)))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>Item(index) or Item(name).</summary>
        Default Public ReadOnly Property Item(index As Object) As HostMenuGroup
            Get
                If TypeOf index Is String Then
                    For Each g As HostMenuGroup In Items
                        If String.Equals(g.Name, CStr(index), StringComparison.OrdinalIgnoreCase) Then Return g
                    Next
                    Throw New System.Runtime.InteropServices.COMException("Menu group not found: " & CStr(index), &H80070057)
                End If
                Dim i As Integer = CInt(index)
                If i < 0 OrElse i >= Items.Count Then Throw New System.Runtime.InteropServices.COMException("Invalid index", &H80070057)
                Return Items(i)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function

        ''' <summary>Loads a CUI (XML) file; the group takes the file's MenuGroup name.</summary>
        Public Function Load(menuFileName As String, Optional baseMenu As Object = Nothing) As HostMenuGroup
            If Not System.IO.File.Exists(menuFileName) Then
                Throw New System.Runtime.InteropServices.COMException("File not found: " & menuFileName, &H80070002)
            End If
            Dim name As String = System.IO.Path.GetFileNameWithoutExtension(menuFileName)
            Dim menus As New List(Of String)
            Try
                Dim xml As New System.Xml.XmlDocument
                xml.Load(menuFileName)
                For Each el As System.Xml.XmlElement In xml.GetElementsByTagName("MenuGroup")
                    If el.HasAttribute("Name") Then
                        name = el.GetAttribute("Name")
                        Exit For
                    End If
                Next
                For Each el As System.Xml.XmlElement In xml.GetElementsByTagName("PopMenu")
                    If el.ParentNode IsNot Nothing AndAlso el.ParentNode.Name = "PopMenu" Then Continue For
                    Dim n As System.Xml.XmlNode = el.SelectSingleNode("Name")
                    If n IsNot Nothing Then menus.Add(n.InnerText)
                Next
            Catch ex As System.Xml.XmlException
                Throw New System.Runtime.InteropServices.COMException("Invalid menu file: " & menuFileName, &H80004005)
            End Try
            For Each g As HostMenuGroup In Items
                If String.Equals(g.Name, name, StringComparison.OrdinalIgnoreCase) Then
                    Throw New System.Runtime.InteropServices.COMException("Menu group already loaded: " & name, &H80004005)
                End If
            Next
            Dim grp As New HostMenuGroup(Me, name, menus)
            Items.Add(grp)
            Host.Out("Menu group " & name & " loaded." & vbLf)
            Return grp
        End Function

        Friend Sub Remove(grp As HostMenuGroup)
            Items.Remove(grp)
        End Sub

    End Class

    Public Class HostMenuGroup

        Private ReadOnly Owner As HostMenuGroups
        Private ReadOnly GroupName As String
        Private ReadOnly MenuList As HostPopupMenus

        Friend Sub New(owner As HostMenuGroups, name As String, menus As List(Of String))
            Me.Owner = owner
            GroupName = name
            MenuList = New HostPopupMenus(menus)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return GroupName
            End Get
        End Property

        Public ReadOnly Property Menus As HostPopupMenus
            Get
                Return MenuList
            End Get
        End Property

        Public Sub Unload()
            Owner.Remove(Me)
            Host.Out("Menu group " & GroupName & " unloaded." & vbLf)
        End Sub

    End Class

    Public Class HostPopupMenus
        Implements IEnumerable

        Private ReadOnly Items As New List(Of HostPopupMenu)

        Friend Sub New(names As List(Of String))
            For Each n As String In names
                Items.Add(New HostPopupMenu(n))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Object) As HostPopupMenu
            Get
                If TypeOf index Is String Then
                    For Each m As HostPopupMenu In Items
                        If String.Equals(m.Name, CStr(index), StringComparison.OrdinalIgnoreCase) Then Return m
                    Next
                    Throw New System.Runtime.InteropServices.COMException("Menu not found: " & CStr(index), &H80070057)
                End If
                Return Items(CInt(index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function

    End Class

    Public Class HostPopupMenu

        Private ReadOnly MenuName As String

        Friend Sub New(name As String)
            MenuName = name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return MenuName
            End Get
        End Property

        Public Sub InsertInMenuBar(index As Object)
        End Sub

    End Class

End Namespace
