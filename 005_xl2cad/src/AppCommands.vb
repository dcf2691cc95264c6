' Registers the plugin's command-line commands with the host CAD application and routes each one
' to a modal dialog or a routine. Every command except XLCUI and XLDATALIST first calls
' AppSupport.VersionSupported and does nothing when it returns false. Dialog commands pass a new
' form to Application.ShowModalDialog, so the command waits until that form closes. XL2CADEP hands
' its picked block to the properties dialog through the shared AppSupport.AppPrcLst list, and
' afterwards refreshes only if that list still holds entries.
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices

Public Class AppCommands
    Private DocLst As New List(Of String)

''' <summary>
''' Reloads the product's menu group. Any loaded group whose name matches the product name, ignoring
''' case, is unloaded first. The .cui file named after the product in the plugin folder is then
''' loaded, and each of its menus is added to the menu bar.
''' </summary>
<CommandMethod("XLCUI")> Public Shared Sub XLCUI()
    Dim MnuNam As String = My.Application.Info.ProductName
    Dim MnuGrp As Object = Nothing
    ' MenuGroups is reached late-bound through Object, so a wrong member name fails only at run
    ' time, not at compile time.
    For Each AutMnu As Object In Bricscad.ApplicationServices.Application.AcadApplication.MenuGroups
        If AutMnu.Name.ToUpper = MnuNam.ToUpper Then
            MnuGrp = AutMnu
            Exit For
        End If
    Next
    If Not MnuGrp Is Nothing Then MnuGrp.Unload()
    MnuGrp = Bricscad.ApplicationServices.Application.AcadApplication.MenuGroups.Load(My.Application.Info.DirectoryPath & "\" & MnuNam & ".cui")
    For Each AutMnu As Object In MnuGrp.Menus
        AutMnu.InsertInMenuBar(99)
    Next
End Sub

''' <summary>
''' Prompts for one block reference; the True argument also admits classes derived from
''' BlockReference. If the block name starts with XL2CAD in any letter case, it echoes each
''' extended-data field stored under DSTP_XL2CAD as "index: value" between two dashed lines.
''' </summary>
<CommandMethod("XLDATALIST")> Public Shared Sub XLDATALIST()
    Dim promptOptions As Bricscad.EditorInput.PromptEntityOptions = New Bricscad.EditorInput.PromptEntityOptions(vbCrLf & "DS> Select Object to List XData:")
    promptOptions.SetRejectMessage(vbCrLf & "Select only insert objects !!!")
    promptOptions.AddAllowedClass(GetType(Teigha.DatabaseServices.BlockReference), True)
    Dim EntResult As Bricscad.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(promptOptions)
    ' A cancelled pick or any other non-OK status ends the command with no output.
    If EntResult.Status = Bricscad.EditorInput.PromptStatus.OK Then
        Using XTrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim TmpDref As Teigha.DatabaseServices.BlockReference = CType(EntResult.ObjectId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.BlockReference)
            If TmpDref.Name.ToUpper.StartsWith("XL2CAD") Then
                Dim FldIdx() As Short = Nothing
                Dim FldVal() As Object = Nothing
                ' XdataGet fills the two parallel arrays, and the loop relies on them having equal
                ' length. For example, FldIdx {1, 2} with FldVal {"A", 5} prints "1: A" and then
                ' "2: 5".
                If SupExtEntity.XdataGet(TmpDref, "DSTP_XL2CAD", FldIdx, FldVal) Then
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(50, "-"), True)
                    Dim ChkLoop As Integer
                    For ChkLoop = 0 To FldIdx.Length - 1
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, FldIdx(ChkLoop).ToString & ": " & FldVal(ChkLoop), True)
                    Next
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(50, "-"), True)
                End If
            Else
                MsgBox("Not XL2CAD Block")
            End If
            ' Committed on both branches; the entity was opened for read only, so nothing in the
            ' drawing is changed.
            XTrans.Commit()
        End Using
    End If
End Sub

''' <summary>
''' Opens help at the AppIndex topic through SupExtEditor.ShowHelp, unlike XL2CADHLP, which opens an
''' HTML file directly.
''' </summary>
<CommandMethod("XL2SHOHLP")> Public Shared Sub XL2SHOHLP()
    If AppSupport.VersionSupported() Then
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "AppIndex")
    End If
End Sub

''' <summary>
''' Each dialog command builds a fresh form instance, so the form itself keeps no state from one run
''' to the next.
''' </summary>
<CommandMethod("XL2CADAL")> Public Shared Sub XL2CADAL()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New PriAuditLinks)
    End If
End Sub

<CommandMethod("XL2CADCN")> Public Shared Sub XL2CADCN()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New PriCreateNew)
    End If
End Sub

<CommandMethod("XL2CADDE")> Public Shared Sub XL2CADDE()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New AppDefaults)
    End If
End Sub

<CommandMethod("XL2CADEP")> Public Shared Sub XL2CADEP()
    If AppSupport.VersionSupported() Then
        Dim promptOptions As Bricscad.EditorInput.PromptEntityOptions = New Bricscad.EditorInput.PromptEntityOptions(vbCrLf & "DS> Select Object to Modify Properties:")
        promptOptions.SetRejectMessage(vbCrLf & "Select only insert objects !!!")
        promptOptions.AddAllowedClass(GetType(Teigha.DatabaseServices.BlockReference), True)
        Dim EntResult As Bricscad.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(promptOptions)
        If EntResult.Status = Bricscad.EditorInput.PromptStatus.OK Then
            ' AppPrcLst is shared state that PriProperties works on; clearing it and then adding
            ' the pick makes that block its only entry.
            AppSupport.AppPrcLst.Clear()
            AppSupport.AppPrcLst.Add(EntResult.ObjectId)
            Call Application.ShowModalDialog(New PriProperties)
            ' If the list is empty when the dialog closes, UpdateCollection is not run.
            If AppSupport.AppPrcLst.Count > 0 Then Call PriSupport.UpdateCollection()
        End If
    End If
End Sub

<CommandMethod("XL2CADLE")> Public Shared Sub XL2CADLE()
    If AppSupport.VersionSupported() Then
        Call PriLaunch.LaunchAppDoc()
    End If
End Sub

<CommandMethod("XL2CADMG")> Public Shared Sub XL2CADMG()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New PriManager)
    End If
End Sub

<CommandMethod("XL2CADSM")> Public Shared Sub XL2CADSM()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New PriStyleMan)
    End If
End Sub

<CommandMethod("XL2CADUD")> Public Shared Sub XL2CADUD()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New PriDwgUpdate)
    End If
End Sub

''' <summary>
''' Runs the drawing update at once with False, without the dialog that XL2CADUD opens.
''' </summary>
<CommandMethod("XL2CADUS")> Public Shared Sub XL2CADUS()
    If AppSupport.VersionSupported() Then
        Call PriSupport.UpdateDrawing(False)
    End If
End Sub

<CommandMethod("XL2CADHLP")> Public Shared Sub XL2CADHLP()
    If AppSupport.VersionSupported() Then
        Dim AppDllDir As String = My.Application.Info.DirectoryPath
        ' InStrRev gives the 1-based position of the last directory separator, so the result is the
        ' parent folder with its trailing separator. For "C:\Plug\Bin" the position is 8 and the result
        ' is "C:\Plug\". With no separator it returns 0, the folder part becomes empty, and the help
        ' path is relative.
        Dim AppDotDir As String = AppDllDir.Substring(0, InStrRev(AppDllDir, IO.Path.DirectorySeparatorChar))
        ' For example, with parent "C:\Plug\" and product name P, the file opened is
        ' "C:\Plug\Help\P.htm".
        Dim HlpFle As String = AppDotDir & "Help\" & My.Application.Info.ProductName & ".htm"
        ' Process.Start opens the file with the program associated with .htm files; if the file is
        ' missing, it raises an exception.
        Process.Start(HlpFle)
    End If
End Sub

<CommandMethod("XL2CADVER")> Public Shared Sub XL2CADVER()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New AppAbout)
    End If
End Sub

''' <summary>
''' The commands from here on keep the same guard-then-dispatch shape. Those that call a routine
''' directly run in the command context with no dialog, and the rest open a modal form.
''' </summary>
<CommandMethod("XL2CADTAE")> Public Shared Sub XL2CADTAE()
    If AppSupport.VersionSupported() Then
        Call SecAnnoExport.AnnoExportSub()
    End If
End Sub

<CommandMethod("XL2CADTBA")> Public Shared Sub XL2CADTBA()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New SecBulkExport)
    End If
End Sub

<CommandMethod("XL2CADTBC")> Public Shared Sub XL2CADTBC()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New SecBlokCount)
    End If
End Sub

<CommandMethod("XL2CADTBE")> Public Shared Sub XL2CADTBE()
    If AppSupport.VersionSupported() Then
        Call SecAttrExpImp.Export()
    End If
End Sub

<CommandMethod("XL2CADTBL")> Public Shared Sub XL2CADTBL()
    If AppSupport.VersionSupported() Then
        Call SecBlockList.ProcessSub()
    End If
End Sub

<CommandMethod("XL2CADTBH")> Public Shared Sub XL2CADTBH()
    If AppSupport.VersionSupported() Then
        Call SecAttrExpImp.Highlight()
    End If
End Sub

<CommandMethod("XL2CADTBR")> Public Shared Sub XL2CADTBR()
    If AppSupport.VersionSupported() Then
        Call SecAttrExpImp.Recall()
    End If
End Sub

<CommandMethod("XL2CADTBP")> Public Shared Sub XL2CADTBP()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New SecBlokPlace)
    End If
End Sub

<CommandMethod("XL2CADTBS")> Public Shared Sub XL2CADTBS()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New SecBlokScan)
    End If
End Sub

<CommandMethod("XL2CADTDC")> Public Shared Sub XL2CADTDC()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New SecDwgCatalog)
    End If
End Sub

<CommandMethod("XL2CADTEM")> Public Shared Sub XL2CADTEM()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New SecPropLinkMgr)
    End If
End Sub

<CommandMethod("XL2CADTEU")> Public Shared Sub XL2CADTEU()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New SecPropLinkUpd)
    End If
End Sub

<CommandMethod("XL2CADTFR")> Public Shared Sub XL2CADTFR()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New SecPathReplace)
    End If
End Sub

<CommandMethod("XL2CADTLA")> Public Shared Sub XL2CADTLA()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New SecAnnoLinkMake)
    End If
End Sub

<CommandMethod("XL2CADTLI")> Public Shared Sub XL2CADTLI()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New SecLayerImport)
    End If
End Sub

<CommandMethod("XL2CADTLR")> Public Shared Sub XL2CADTLR()
    If AppSupport.VersionSupported() Then
        Call SecAnnoLinkSupp.Remove()
    End If
End Sub

<CommandMethod("XL2CADTLU")> Public Shared Sub XL2CADTLU()
    If AppSupport.VersionSupported() Then
        Call SecAnnoLinkSupp.Update()
    End If
End Sub

<CommandMethod("XL2CADTLL")> Public Shared Sub XL2CADTLL()
    If AppSupport.VersionSupported() Then
        Call SecLinkReport.GenReport()
    End If
End Sub

<CommandMethod("XL2CADTPE")> Public Shared Sub XL2CADTPE()
    If AppSupport.VersionSupported() Then
        Call SecPointExport.PointExportSub()
    End If
End Sub

<CommandMethod("XL2CADTRP")> Public Shared Sub XL2CADTRP()
    If AppSupport.VersionSupported() Then
        Call SecLayerReport.LayerExportSub()
    End If
End Sub

<CommandMethod("XL2CADTTE")> Public Shared Sub XL2CADTTE()
    If AppSupport.VersionSupported() Then
        Call Application.ShowModalDialog(New SecTableExport)
    End If
End Sub

<CommandMethod("XL2CADTSE")> Public Shared Sub XL2CADTSE()
    If AppSupport.VersionSupported() Then
        Call SecSolidExport.SolidExportSub()
    End If
End Sub

<CommandMethod("XL2CADTXA")> Public Shared Sub XL2CADTXA()
    If AppSupport.VersionSupported() Then
        Call SecSessions.Audit()
    End If
End Sub

<CommandMethod("XL2CADTXL")> Public Shared Sub XL2CADTXL()
    If AppSupport.VersionSupported() Then
        Call SecSessions.Display()
    End If
End Sub

End Class
