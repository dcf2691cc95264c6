' Registers the plug-in for autoloading under the current user's registry on its first start, and
' later keeps its loader path current. It loads its menu file once and prints the loaded version
' on the command line. Initialize then reads four update flags, and when any of them is on it
' subscribes to document activation and destruction events. DocActivated and DocDestroyed share
' the DocLst fingerprint list so that CheckUpdate runs once per opened document. CheckUpdate reads
' each flag again and runs the enabled drawing, xref, annotation-link and property-link updates on
' the active document.
Imports Bricscad.ApplicationServices

Public Class AppStartup
    Implements Teigha.Runtime.IExtensionApplication

    ''' <summary>
    ''' Fingerprint GUIDs of documents already checked since they became current; an entry is
    ''' removed when its document is destroyed, so reopening the drawing checks it again.
    ''' </summary>
    Private DocLst As New List(Of String)


    ''' -----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' XL2CAD Startup Entry - Called by the Loader to Load XL2CAD
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------------------
    Public Sub Initialize() Implements Teigha.Runtime.IExtensionApplication.Initialize

        Dim AutTxt As String = My.Application.Info.Description
        Dim AutStr As String = My.Application.Info.DirectoryPath & "\"

        ' Registry Autoload Check...

        Dim AutKey As String = SupExtEditor.ProductKeyFull(SupExtEditor.ActEdt()) & "\Applications\" & AppKey

        ' A missing Description value counts as not registered; the test reads the same
        ' HKEY_CURRENT_USER key that CreateSubKey opens or creates below.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & AutKey, "Description", Nothing) Is Nothing Then

            ' XL2CAD Not Registered, Register the Loader and Enable Autoload

            Dim AutReg As Microsoft.Win32.RegistryKey = Nothing

            AutReg = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(AutKey)
            AutReg.SetValue("DESCRIPTION", AutTxt, Microsoft.Win32.RegistryValueKind.String)
            ' The loader path points at this assembly's DLL in the folder it was loaded from, so a
            ' moved install folder is caught by the comparison in the other branch.
            AutReg.SetValue("LOADER", AutStr & My.Application.Info.AssemblyName & ".dll", Microsoft.Win32.RegistryValueKind.String)
            AutReg.SetValue("LOADCTRLS", 2, Microsoft.Win32.RegistryValueKind.DWord)
            AutReg.SetValue("MANAGED", 1, Microsoft.Win32.RegistryValueKind.DWord)
            AutReg.Close()

            ' Inform the User

            Dim AutMsg As String = vbCr & "*** XL2CAD Registered for Autoloading ***" & vbNewLine
            SupExtEditor.EchoString(SupExtEditor.ActEdt, AutMsg, False)

        Else

            ' XL2CAD Already Registered, Confirm the Current Loader

            Dim AutReg As Microsoft.Win32.RegistryKey = Nothing

            AutReg = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(AutKey)

            ' Paths are compared case-insensitively, so only a real change of folder or assembly
            ' name rewrites LOADER and prints the update message.
            If AutReg.GetValue("LOADER").ToString.ToUpper <> (AutStr & My.Application.Info.AssemblyName & ".dll").ToUpper Then

                AutReg.SetValue("LOADER", AutStr & My.Application.Info.AssemblyName & ".dll", Microsoft.Win32.RegistryValueKind.String)

                Dim AutMsg As String = vbCr & "*** XL2CAD Autoloading Registration Updated ***" & vbNewLine
                SupExtEditor.EchoString(SupExtEditor.ActEdt, AutMsg, False)

            End If
            AutReg.Close()

        End If

        ' XL2CAD is Autoregistered for Autoloading, Now Handle the CUI...

        Dim MnuNam As String = My.Application.Info.ProductName
        Dim MnuLod As Boolean = False

        ' MenuGroups is walked late-bound and the product name is matched case-insensitively, so
        ' the .cui from the install folder is loaded only when no group of that name is already
        ' present.
        For Each AutMnu As Object In Bricscad.ApplicationServices.Application.AcadApplication.MenuGroups
            If AutMnu.Name.ToUpper = MnuNam.ToUpper Then
                MnuLod = True
                Exit For
            End If
        Next

        If Not MnuLod Then Bricscad.ApplicationServices.Application.AcadApplication.MenuGroups.Load(AutStr & MnuNam & ".cui")

        SupExtEditor.EchoString(SupExtEditor.ActEdt, vbNewLine & "DS> AlreMex XL2CAD " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & SupExtEditor.BitDepth(SupExtEditor.ActEdt).ToString & "bit) Loaded.", True)

        ' Check if Document Update Routines Have to be Used...

        Dim UpdOpn As Boolean = RegGetValue(AppKey, "Defaults", "UpdOpn", True)
        Dim UpdXrf As Boolean = RegGetValue(AppKey, "Defaults", "UpdXrf", False)
        Dim AnnUpd As Boolean = RegGetValue(AppKey, "Defaults", "AnnUpd", True)
        Dim PrpUpd As Boolean = RegGetValue(AppKey, "Defaults", "PrpUpd", True)

        ' Handlers are attached only when at least one flag is on at load time; if all four are
        ' off, later registry changes do nothing until the next load. The current document gets
        ' its check directly because no activation event fires for it, and it is not added to
        ' DocLst, so the first switch back to it checks it once more.
        If UpdOpn OrElse UpdXrf OrElse AnnUpd OrElse PrpUpd Then

            ' Handle Document Update Check Events...

            AddHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
            AddHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed

            ' Do the Actual Update Check on the Current Document...

            CheckUpdate()

        End If

    End Sub


    ''' <summary>
    ''' Called for Document Activation
    ''' </summary>
    Public Sub DocActivated(ByVal sender As Object, ByVal e As Bricscad.ApplicationServices.DocumentCollectionEventArgs)

        ' Only the first activation of each fingerprint triggers the checks; later switches
        ' between open drawings do nothing.
        If Not DocLst.Contains(e.Document.Database.FingerprintGuid) Then

            DocLst.Add(e.Document.Database.FingerprintGuid)
            CheckUpdate()

        End If

    End Sub


    ''' <summary>
    ''' Called for Document Closing
    ''' </summary>
    Public Sub DocDestroyed(ByVal sender As Object, ByVal e As Bricscad.ApplicationServices.DocumentCollectionEventArgs)

        ' Removing the fingerprint lets the same drawing be checked again when it is reopened;
        ' Remove returns False for a fingerprint that was never added.
        DocLst.Remove(e.Document.Database.FingerprintGuid)

    End Sub


    ''' <summary>
    ''' Called for Session Termination
    ''' </summary>
    Public Sub Terminate() Implements Teigha.Runtime.IExtensionApplication.Terminate

    End Sub


    ''' <summary>
    ''' Each flag is read again here rather than taken from Initialize, so registry changes apply on
    ''' the next first activation. The updates run in a fixed order: drawing, xrefs, annotation
    ''' links, property links. Nothing runs when no document or database is active.
    ''' </summary>
    Private Sub CheckUpdate()

        ' Do Update Checks for the Current Document as Defined in the Registry Settings...

        If Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument IsNot Nothing AndAlso Not Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database Is Nothing Then

            Dim UpdOpn As Boolean = RegGetValue(AppKey, "Defaults", "UpdOpn", True)

            If UpdOpn Then

                UpdateDrawing(True)

            End If

            Dim UpdXrf As Boolean = RegGetValue(AppKey, "Defaults", "UpdXrf", False)

            If UpdXrf Then

                PriUpdXrefs.ProcessCollection()

            End If

            Dim AnnUpd As Boolean = RegGetValue(AppKey, "Defaults", "AnnUpd", True)

            If AnnUpd Then

                SecAnnoLinkSupp.UpdateAll()

            End If

            Dim PrpUpd As Boolean = RegGetValue(AppKey, "Defaults", "PrpUpd", True)

            If PrpUpd Then

                SecPropLinkSupp.UpdateAll()

            End If

        End If

    End Sub


    Private Function UserMacList() As Dictionary(Of String, Integer)

        Dim ChkIds As New Dictionary(Of String, Integer)

        ChkIds.Add("", 2405)
        ChkIds.Add("", 2410)
        ChkIds.Add("", 2313)

        Return ChkIds

    End Function


End Class
