' Registers the add-in for autoloading under the current user's profile for the active editor's
' product, loads its partial menu once, prints a load banner and sets up automatic updates on
' drawing open. Initialize runs when the extension loads. It writes or refreshes the autoload
' registry values, then checks the loaded menu groups before loading the menu file. Last, it reads
' four update flags, and if any is on it subscribes DocCreated and runs CheckUpdate at once for
' the drawing already open. CheckUpdate reads each flag again on every call, so changed defaults
' apply to drawings opened later.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Win32
Imports xl2cad.SupExtEntity
Imports xl2cad.SupExtEditor
Imports xl2cad.SupExtRegistry
Imports xl2cad.SupGenSystem
Imports xl2cad.SupExtStrings

Public Class AppStartup
    Implements IExtensionApplication

    Public Sub Initialize() Implements IExtensionApplication.Initialize
        Dim strBasDir As String = My.Application.Info.DirectoryPath & "\"

        Dim strVstDsc As String = My.Application.Info.Description
        Dim strVstAss As String = strBasDir & My.Application.Info.AssemblyName & ".dll"
        Dim strEdtKey As String = ProductKeyFull(ActEdt)
        Dim strUsrKey As String = strEdtKey & "\Applications\" & AppKey
        Dim strDscStr As String
        ' A missing Description value means the key has never been set up, so all four autoload
        ' values are written together; otherwise only the loader path is checked.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & strUsrKey, "Description", Nothing) = Nothing Then
            Dim objUsrReg As RegistryKey = Registry.CurrentUser.CreateSubKey(strUsrKey)
            objUsrReg.SetValue("DESCRIPTION", strVstDsc, RegistryValueKind.String)
            objUsrReg.SetValue("LOADER", strVstAss, RegistryValueKind.String)
            ' In the demand-load scheme, LOADCTRLS 2 loads the assembly at startup and MANAGED 1
            ' marks it as a .NET assembly.
            objUsrReg.SetValue("LOADCTRLS", 2, RegistryValueKind.DWord)
            objUsrReg.SetValue("MANAGED", 1, RegistryValueKind.DWord)
            objUsrReg.Close()
            strDscStr = vbCr & "*** " & AppKey & " Registered for Autoloading ***" & vbCrLf
            EchoString(ActEdt, strDscStr, False)
        Else
            Dim objUsrReg As RegistryKey = Nothing
            objUsrReg = Registry.CurrentUser.CreateSubKey(strUsrKey)
            ' Case-insensitive comparison, so when the DLL moves to another folder, only LOADER is
            ' rewritten and the other values stay as they are.
            If objUsrReg.GetValue("LOADER").ToString().ToUpper() <> strVstAss.ToUpper Then
                objUsrReg.SetValue("LOADER", strVstAss, RegistryValueKind.String)
                Dim strRegStr = vbCr & "*** " & AppKey & " Autoloading Registration Updated ***" & vbCrLf
                EchoString(ActEdt, strRegStr, False)
            End If
            objUsrReg.Close()
        End If

        Dim strCtrNam As String = My.Application.Info.ProductName
        Dim blnKeyExs As Boolean = False
        ' Major version 17 takes the older .cui menu format and every other version takes .cuix.
        Dim strCuiExt As String = IIf(Application.Version.Major = 17, ".cui", ".cuix")
        ' A menu group named like the product, in any case, means the menu is already loaded, so
        ' loading it again is skipped.
        For Each grpEnm In Application.AcadApplication.MenuGroups
            If grpEnm.Name.ToUpper = strCtrNam.ToUpper Then blnKeyExs = True : Exit For
        Next
        If Not blnKeyExs Then Application.LoadPartialMenu(strBasDir & strCtrNam & strCuiExt)

        EchoString(ActEdt, vbCrLf & "DS> AlreMex " & AppKey & " " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & BitDepth(ActEdt).ToString & "bit) Loaded.", True)

        Dim blnUpdOpn As Boolean = RegGetValue(AppKey, "Defaults", "UpdOpn", True)
        Dim blnUpdXrf As Boolean = RegGetValue(AppKey, "Defaults", "UpdXrf", False)
        Dim blnAnnUpd As Boolean = RegGetValue(AppKey, "Defaults", "AnnUpd", True)
        Dim blnPrpUpd As Boolean = RegGetValue(AppKey, "Defaults", "PrpUpd", True)

        ' With the defaults (UpdOpn True, UpdXrf False, AnnUpd True, PrpUpd True) this passes;
        ' only when all four are stored as False is no handler added and no initial update run.
        If (blnUpdOpn OrElse blnUpdXrf) Or blnAnnUpd Or blnPrpUpd Then
            AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
            CheckUpdate()
        End If
    End Sub

    Public Sub DocCreated(sender As Object, e As DocumentCollectionEventArgs)
        CheckUpdate()
    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate
    End Sub

    Private Sub CheckUpdate()
        ' Skips all updates when no drawing is active or it has no database.
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing AndAlso Not Application.DocumentManager.MdiActiveDocument.Database Is Nothing Then
            ' Fixed order: drawing update, then xrefs, annotation links, property links.
            If RegGetValue(AppKey, "Defaults", "UpdOpn", True) Then PriSupport.UpdateDrawing(True)
            If RegGetValue(AppKey, "Defaults", "UpdXrf", False) Then PriUpdXrefs.ProcessCollection()
            If RegGetValue(AppKey, "Defaults", "AnnUpd", True) Then SecAnnoLinkSupp.UpdateAll()
            If RegGetValue(AppKey, "Defaults", "PrpUpd", True) Then SecPropLinkSupp.UpdateAll()
        End If
    End Sub

    Private Function UserMacList() As Dictionary(Of String, Integer)
        Dim UserNam As New Dictionary(Of String, Integer)

        UserNam.Add("0000000000A1", 2405)
        UserNam.Add("0000000000A2", 2410)
        UserNam.Add("0000000000A3", 2313)

        Return UserNam
    End Function

End Class
