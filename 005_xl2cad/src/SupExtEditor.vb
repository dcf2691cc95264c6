Imports System.IO
Imports System.Windows.Forms
Imports System.Runtime.CompilerServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.EditorInput
Imports CadApp = Bricscad.ApplicationServices.Application

''' <summary>Editor and application helpers: active editor, drawing names, messages, progress, help.</summary>
Public Module SupExtEditor

    ' Highest drawing format number the host reads (AC1032 = 2018 format).
    Private Const MaxDwgVersion As Integer = 1032

    Private _Meter As Teigha.Runtime.ProgressMeter
    Private _HelpTopic As String = ""

    ''' <summary>Editor of the active document.</summary>
    Public Function ActEdt() As Editor
        Dim Doc = CadApp.DocumentManager.MdiActiveDocument
        If Doc Is Nothing Then Return Nothing
        Return Doc.Editor
    End Function

    ''' <summary>Current space of the active drawing, opened for write in the top transaction.</summary>
    Public Function ActSpc() As BlockTableRecord
        Dim Dbs As Database = SupExtDatabase.ActDbs()
        Dim Trn As Transaction = Dbs.TransactionManager.TopTransaction
        If Trn Is Nothing Then Return CType(Dbs.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord)
        Return CType(Trn.GetObject(Dbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
    End Function

    ''' <summary>Top transaction of the active drawing.</summary>
    Public Function ActTrn() As Transaction
        Return SupExtDatabase.ActDbs().TransactionManager.TopTransaction
    End Function

    ''' <summary>Bitness of the running process (32 or 64).</summary>
    Public Function BitDepth(ByVal Edt As Editor) As Integer
        Return IntPtr.Size * 8
    End Function

    ''' <summary>Title of the host main window.</summary>
    <Extension()>
    Public Function Caption(ByVal Edt As Editor) As String
        Return CadApp.MainWindow.Text
    End Function

    ''' <summary>COM ProgId of the host application.</summary>
    Public Function ComAppString(ByVal Edt As Editor) As String
        Return "BricscadApp.AcadApplication"
    End Function

    ''' <summary>True when the host shows its dark colour theme (COLORTHEME = 0).</summary>
    <Extension()>
    Public Function DarkTheme(ByVal Edt As Editor) As Boolean
        Dim Val As Object = SysVar("COLORTHEME")
        If Val Is Nothing Then Return False
        Return CInt(Val) = 0
    End Function

    ''' <summary>Full path and name of the active drawing.</summary>
    Public Function DwgFull(ByVal Edt As Editor) As String
        Return FullName(Edt)
    End Function

    ''' <summary>Name of the active drawing without its extension.</summary>
    Public Function DwgName(ByVal Edt As Editor) As String
        Return Path.GetFileNameWithoutExtension(SysText("DWGNAME"))
    End Function

    ''' <summary>Folder of the active drawing, with a trailing separator.</summary>
    Public Function DwgPath(ByVal Edt As Editor) As String
        Return Prefix(Edt)
    End Function

    ''' <summary>
    ''' Format number of a drawing file ("AC1032" gives 1032), read from the start of the file.
    ''' A file with no version mark is taken as the host's own format; an unreadable one gives
    ''' Integer.MaxValue, so callers treat it as not openable.
    ''' </summary>
    Public Function DwgVersInt(ByVal DwgFile As String) As Integer
        Try
            Dim Buf(4095) As Byte
            Dim Cnt As Integer
            Using Fs As New FileStream(DwgFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Cnt = Fs.Read(Buf, 0, Buf.Length)
            End Using
            Dim Txt As String = System.Text.Encoding.ASCII.GetString(Buf, 0, Cnt)
            Dim Mat = System.Text.RegularExpressions.Regex.Match(Txt, "AC(1\d{3})")
            If Mat.Success Then Return CInt(Mat.Groups(1).Value)
            Return MaxDwgVersion
        Catch
            Return Integer.MaxValue
        End Try
    End Function

    ''' <summary>Highest drawing format number the host reads.</summary>
    Public Function DwgVersMax() As Integer
        Return MaxDwgVersion
    End Function

    ''' <summary>Writes a message to the command line, on a new line when NewLine is True.</summary>
    <Extension()>
    Public Sub EchoString(ByVal Edt As Editor, ByVal Msg As String, ByVal NewLine As Boolean)
        If Edt Is Nothing Then Return
        Edt.WriteMessage("{0}", If(NewLine, vbLf, "") & Msg)
    End Sub

    ''' <summary>Takes a dialog out of sight so the user can pick in the drawing.</summary>
    <Extension()>
    Public Sub FormHide(ByVal Edt As Editor, ByVal Frm As Form, ByVal Flag As Boolean)
        ' Hiding a modal form would end its ShowDialog, so a modal one is made transparent.
        If Frm.Modal Then
            Frm.Opacity = 0
            Frm.Enabled = False
        Else
            Frm.Hide()
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>Brings back a dialog taken away by FormHide.</summary>
    <Extension()>
    Public Sub FormShow(ByVal Edt As Editor, ByVal Frm As Form, ByVal Flag As Boolean)
        If Frm.Modal Then
            Frm.Enabled = True
            Frm.Opacity = 1
        ElseIf Not Frm.Visible Then
            Frm.Show()
        End If
        Frm.Activate()
    End Sub

    ''' <summary>Full path and name of the active drawing (DWGPREFIX + DWGNAME).</summary>
    <Extension()>
    Public Function FullName(ByVal Edt As Editor) As String
        Return Path.Combine(Prefix(Edt), SysText("DWGNAME"))
    End Function

    ''' <summary>DWGPREFIX: folder of the active drawing with a trailing separator.</summary>
    Public Function Prefix(ByVal Edt As Editor) As String
        Dim Pth As String = SysText("DWGPREFIX")
        If Pth.Length > 0 AndAlso Not Pth.EndsWith("\") AndAlso Not Pth.EndsWith("/") Then Pth &= "\"
        Return Pth
    End Function

    ''' <summary>Registry key of the host product under HKCU.</summary>
    Public Function ProductKeyFull(ByVal Edt As Editor) As String
        Return HostApplicationServices.Current.UserRegistryProductRootKey
    End Function

    ''' <summary>Advances the progress meter by one step.</summary>
    <Extension()>
    Public Sub ProgressBump(ByVal Edt As Editor)
        If _Meter IsNot Nothing Then _Meter.MeterProgress()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>Starts the progress meter with a label and a step count.</summary>
    <Extension()>
    Public Sub ProgressInit(ByVal Edt As Editor, ByVal Label As String, ByVal Max As Integer)
        ProgressStop(Edt)
        _Meter = New Teigha.Runtime.ProgressMeter()
        _Meter.Start(Label)
        _Meter.SetLimit(Max)
    End Sub

    ''' <summary>Stops the progress meter.</summary>
    <Extension()>
    Public Sub ProgressStop(ByVal Edt As Editor)
        If _Meter Is Nothing Then Return
        _Meter.Stop()
        _Meter.Dispose()
        _Meter = Nothing
    End Sub

    ''' <summary>Refreshes the display after changes.</summary>
    Public Sub Redraw(ByVal Edt As Editor, ByVal Ids As Object, ByVal Mode As Integer)
        If Edt Is Nothing Then Return
        Edt.Regen()
        Edt.UpdateScreen()
    End Sub

    ''' <summary>Name of the format drawings are saved in.</summary>
    Public Function SaveFormat(ByVal Edt As Editor) As String
        Return "AutoCAD 2018 (AC1032)"
    End Function

    ''' <summary>Remembers the help topic of the running command ("" = default).</summary>
    Public Sub SetCommandHelp(ByVal Edt As Editor, ByVal Topic As String)
        _HelpTopic = If(Topic, "")
    End Sub

    ''' <summary>Shows a short message in the status bar (MODEMACRO).</summary>
    Public Sub SetStatus(ByVal Edt As Editor, ByVal Text As String)
        Try
            CadApp.SetSystemVariable("MODEMACRO", Text)
        Catch
        End Try
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>Opens the help page at a topic.</summary>
    <Extension()>
    Public Sub ShowHelp(ByVal Edt As Editor, ByVal Topic As String)
        Dim HlpDir As String = Path.Combine(Directory.GetParent(My.Application.Info.DirectoryPath).FullName, "Help")
        Dim HlpFil As String = Path.Combine(HlpDir, My.Application.Info.ProductName & ".htm")
        Dim Target As String = HlpFil
        Try
            Target = New Uri(HlpFil).AbsoluteUri
            If Not String.IsNullOrEmpty(Topic) Then Target &= "#" & Topic
            Dim Psi As New ProcessStartInfo(Target) With {.UseShellExecute = True}
            Process.Start(Psi)
        Catch
            If Edt IsNot Nothing Then Edt.WriteMessage("{0}", vbLf & "Help: " & Target)
        End Try
    End Sub

    ''' <summary>Support search path of the host (";"-separated folders).</summary>
    Public Function SupportPath(ByVal Edt As Editor) As String
        Return SysText("SRCHPATH")
    End Function

    ''' <summary>True when the active drawing has been saved under a name (DWGTITLED = 1).</summary>
    <Extension()>
    Public Function Titled(ByVal Edt As Editor) As Boolean
        Dim Val As Object = SysVar("DWGTITLED")
        If Val Is Nothing Then Return False
        Return CInt(Val) = 1
    End Function

    ''' <summary>Screen rectangle of the host main window (the screen when it is not shown).</summary>
    Public Function WindowsRect(ByVal Edt As Editor) As System.Drawing.Rectangle
        Dim MainWin = CadApp.MainWindow
        If MainWin.Visible AndAlso MainWin.Size.Width > 0 AndAlso MainWin.Size.Height > 0 Then
            Dim Rct As New System.Drawing.Rectangle(MainWin.Location, MainWin.Size)
            If Screen.PrimaryScreen.Bounds.IntersectsWith(Rct) Then Return Rct
        End If
        Return Screen.PrimaryScreen.WorkingArea
    End Function

    ''' <summary>Zooms to the window MinPnt..MaxPnt enlarged by Margin (0.05 = 5 %).</summary>
    Public Sub ZoomWindow(ByVal Edt As Editor, ByVal MinPnt As Point3d, ByVal MaxPnt As Point3d, ByVal Margin As Double)
        Dim Wid As Double = Math.Abs(MaxPnt.X - MinPnt.X) * (1 + 2 * Margin)
        Dim Hgt As Double = Math.Abs(MaxPnt.Y - MinPnt.Y) * (1 + 2 * Margin)
        If Wid <= 0 Then Wid = 1
        If Hgt <= 0 Then Hgt = 1
        Using View As ViewTableRecord = Edt.GetCurrentView()
            View.CenterPoint = New Point2d((MinPnt.X + MaxPnt.X) / 2, (MinPnt.Y + MaxPnt.Y) / 2)
            View.Width = Wid
            View.Height = Hgt
            Edt.SetCurrentView(View)
        End Using
    End Sub

    ' A system variable, or Nothing when the host does not know it.
    Private Function SysVar(ByVal Name As String) As Object
        Try
            Return CadApp.GetSystemVariable(Name)
        Catch
            Return Nothing
        End Try
    End Function

    ' A system variable as text ("" when unknown).
    Private Function SysText(ByVal Name As String) As String
        Dim Val As Object = SysVar(Name)
        If Val Is Nothing Then Return ""
        Return CStr(Val)
    End Function

End Module
