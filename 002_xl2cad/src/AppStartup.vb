Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Win32

Public Class AppStartup
   Implements IExtensionApplication

   Public Sub Initialize() Implements IExtensionApplication.Initialize
      Dim AsmDir As String = My.Application.Info.DirectoryPath & "\"
      Dim AsmDsc As String = My.Application.Info.Description
      Dim AsmNam As String = AsmDir & My.Application.Info.AssemblyName & ".dll"

      '-----------------------------------------------------------------------------------------------------------
      '--Supplemental to the INI file which serves to setup XL2CAD to load at Startup...in the Registry we store
      '  the name of the assembly (.dll) name so in the event of a name change all loading will still occur (the
      '  .ini loading will always try to load the original .dll name which, if changed, causes a pop-up with an 
      '  error in loading.
      '-----------------------------------------------------------------------------------------------------------

      '--Does the Registry string path exist in the user's HKEY_CURRENT_USER Keys -OR-
      '  does the Loader point to a different name?
      Dim RegApp As String = SupExtEditor.ProductKeyFull(SupExtEditor.ActEdt) & "\" & "Applications" & "\" & AppKey
      If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & RegApp, "Description", Nothing) = Nothing Then
         Dim AcdReg As RegistryKey = Nothing
         AcdReg = Registry.CurrentUser.CreateSubKey(RegApp)
         AcdReg.SetValue("DESCRIPTION", AsmDsc, RegistryValueKind.String)
         AcdReg.SetValue("LOADER", AsmNam, RegistryValueKind.String)
         AcdReg.SetValue("LOADCTRLS", 2, RegistryValueKind.DWord)
         AcdReg.SetValue("MANAGED", 1, RegistryValueKind.DWord)
         Dim RegMsg As String = vbCr & "*** XL2CAD Registered for Autoloading ***" & vbCrLf
         SupExtEditor.EchoString(SupExtEditor.ActEdt, RegMsg, False)
      Else
         Dim AcdReg As RegistryKey = Nothing
         AcdReg = Registry.CurrentUser.CreateSubKey(RegApp)
         Dim AsmLod As String = AcdReg.GetValue("LOADER").ToString.ToUpper
         If AsmLod <> AsmNam.ToUpper Then
            AcdReg.SetValue("LOADER", AsmNam, RegistryValueKind.String)
            Dim RegMsg As String = vbCr & "*** XL2CAD Autoloading Registration Updated ***" & vbCrLf
            SupExtEditor.EchoString(SupExtEditor.ActEdt, RegMsg, False)
         End If
      End If


      '--Show We Are Loaded on Command Line
      Dim CuiVer As String = IIf(Application.Version.Major = 17, ".cui", ".cuix")
      Dim AsmPrd As String = My.Application.Info.ProductName

      '--Check Globally If CUI is Loaded and Add If Not
      Dim CuiFnd As Boolean = False
      For Each AcdCui As Object In Application.AcadApplication.MenuGroups
         If AcdCui.Name.ToUpper = AsmPrd.ToUpper Then
            CuiFnd = True
            Exit For
         End If
      Next
      If Not CuiFnd Then
#If T_V9 Then
         Application.MenuGroups.Add(AsmDir & AsmPrd & CuiVer)
#Else
         Dim CuiPthFil As String = AsmDir & AsmPrd & CuiVer
         Dim CuiMenusV5 As Object = Application.MenuGroups
         Call CuiMenusV5.Load(CuiPthFil)
#End If
      End If

      '--Echo Date to Command Line
      SupExtEditor.EchoString(SupExtEditor.ActEdt, vbCrLf & "DS> AlreMex XL2CAD " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & SupExtEditor.BitDepth(SupExtEditor.ActEdt).ToString & "bit) Loaded.", True)

      '--Check On Section
      Dim UpdOpn As Boolean = SupExtRegistry.RegGetValue(AppKey, "Defaults", "UpdOpn", True)
      Dim UpdXrf As Boolean = SupExtRegistry.RegGetValue(AppKey, "Defaults", "UpdXrf", False)
      Dim AnnUpd As Boolean = SupExtRegistry.RegGetValue(AppKey, "Defaults", "AnnUpd", True)
      Dim PrpUpd As Boolean = SupExtRegistry.RegGetValue(AppKey, "Defaults", "PrpUpd", True)

      '--Should we update the drawing?
      If UpdOpn OrElse UpdXrf OrElse AnnUpd OrElse PrpUpd Then
         AddHandler Application.DocumentManager.DocumentCreated, AddressOf DocCreated
         CheckUpdate()
      End If
   End Sub
   Public Sub DocCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
      CheckUpdate()
   End Sub
   Public Sub Terminate() Implements IExtensionApplication.Terminate
   End Sub
   Private Sub CheckUpdate()
      If Application.DocumentManager.MdiActiveDocument IsNot Nothing AndAlso Application.DocumentManager.MdiActiveDocument.Database IsNot Nothing Then
         '--Typical Drawing Open / Imported Drawing / XRef Opened
         Dim UpdOpn As Boolean = SupExtRegistry.RegGetValue(AppKey, "Defaults", "UpdOpn", True)
         If UpdOpn Then PriSupport.UpdateDrawing(True)

         '--Update Any Out of Date XRefs
         Dim UpdXrf As Boolean = SupExtRegistry.RegGetValue(AppKey, "Defaults", "UpdXrf", False)
         If UpdXrf Then PriUpdXrefs.ProcessCollection()

         '--Maintain Annotation Display
         Dim AnnUpd As Boolean = SupExtRegistry.RegGetValue(AppKey, "Defaults", "AnnUpd", True)
         If AnnUpd Then SecAnnoLinkSupp.UpdateAll()

         '--Update Linked Attributes
         Dim PrpUpd As Boolean = SupExtRegistry.RegGetValue(AppKey, "Defaults", "PrpUpd", True)
         If PrpUpd Then SecPropLinkSupp.UpdateAll()
      End If
   End Sub
   Private Function UserMacList() As Dictionary(Of String, Integer)
      Dim ComDic As New Dictionary(Of String, Integer)

      ComDic.Add("", 2405)
      ComDic.Add("", 2410)
      ComDic.Add("", 2313)

      Return ComDic
   End Function

End Class
