' Exposes the application's AutoCAD commands as shared subs marked with CommandMethod, so each
' command name typed in the editor runs its matching sub. XLCUI and XLDATALIST run directly, and
' every other command first calls AppSupport.VersionSupported and does nothing when it returns
' False. Past that check, most commands either open a form through ShowModalDialog or hand off to
' one shared routine on another class. XL2CADEP is the one command that passes data to its form:
' it puts the picked object's ObjectId into the shared AppSupport.AppPrcLst list before showing
' the form and checks that list after the form closes.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Public Class AppCommands
#Region "Application Events"
#Region "Load Custom UI"
    ''' <summary>
    ''' Finds a loaded menu group whose name matches the product name, unloads it, then loads the
    ''' customization file from the assembly folder and adds its menus to the menu bar, so a group
    ''' already loaded under that name is replaced rather than loaded a second time.
    ''' </summary>
    <CommandMethod("XLCUI")> Public Shared Sub XLCUI()
        Dim sDir, sMenuExt As String
        Dim oObjMen As Object = Nothing
        Dim sName As String = My.Application.Info.ProductName
        Dim oObjFas As Object

        ' MenuGroups is reached through late-bound COM, and both names are uppercased so the match
        ' ignores case; Exit For keeps the first match only.
        For Each oObjFas In AcadApplication.MenuGroups
            If oObjFas.Name.ToUpper = sName.ToUpper Then
                oObjMen = oObjFas
                Exit For
            End If
        Next

        ' When no group matched, oObjMen stays Nothing and the unload step is skipped, so a
        ' first-time load goes straight to Load.
        If Not oObjMen Is Nothing Then
            oObjMen.Unload()
        End If

        sDir = My.Application.Info.DirectoryPath & "\"
        ' Major version 17 picks ".cui" and any other version picks ".cuix"; for example, Major 18
        ' yields "<assembly folder>\<product>.cuix" on the next line.
        sMenuExt = IIf(Autodesk.AutoCAD.ApplicationServices.Application.Version.Major = 17, ".cui", ".cuix")

        oObjMen = AcadApplication.MenuGroups.Load(sDir & sName & sMenuExt)

        ' The group returned by Load is walked menu by menu, and each of its menus is inserted
        ' into the menu bar at index 99.
        For Each oObjFas In oObjMen.Menus
            oObjFas.InsertInMenuBar(99)
        Next
    End Sub
#End Region
#End Region

#Region "XL2CAD Commands"
#Region "List Custom Attributes Values (XDATA)"
    ''' <summary>
    ''' Prints the extended data that a selected block reference holds under the application name
    ''' "DSTP_XL2CAD", one line per entry, between two 50-dash rulers.
    ''' </summary>
    <CommandMethod("XLDATALIST")> Public Shared Sub XLDATALIST()
        Dim pOpt As New PromptEntityOptions(vbCrLf & "DS> Select Object to List XData:")
        ' The reject message has to be set before AddAllowedClass, because the AutoCAD API throws
        ' if a class filter is added with no reject message.
        pOpt.SetRejectMessage(vbCrLf & "Select only insert objects !!!")
        ' Passing True requests an exact type match, so objects derived from BlockReference are
        ' turned away along with every non-insert.
        pOpt.AddAllowedClass(GetType(BlockReference), True)
        Dim per As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(pOpt)
        If per.Status = PromptStatus.OK Then
            ' The transaction gives GetObject a scope to open the entity in; it is opened for read
            ' only.
            Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                Dim oBlk As BlockReference = CType(per.ObjectId.GetObject(OpenMode.ForRead), BlockReference)
                Dim aVal() As Object
                Dim aTyp() As Short
                Dim i As Integer
                ' Only blocks whose name starts with "XL2CAD", in any case, are examined; any
                ' other block gets a message box and no output.
                If oBlk.Name.ToUpper.StartsWith("XL2CAD") Then
                    aTyp = Nothing
                    aVal = Nothing
                    ' XdataGet fills aTyp and aVal as parallel arrays of type codes and values;
                    ' when it returns False nothing is printed, not even the rulers.
                    If SupExtEntity.XdataGet(oBlk, "DSTP_XL2CAD", aTyp, aVal) Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(50, "-"), True)
                        For i = 0 To aTyp.Length - 1
                            ' Each entry prints as code then value, for example a code of 1000
                            ' with value "A" prints "1000: A".
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, aTyp(i) & ": " & aVal(i), True)
                        Next
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(50, "-"), True)
                    End If
                Else
                    MsgBox("Not XL2CAD Block", MsgBoxStyle.OkOnly)
                End If
                ' Commit ends the transaction in both branches; nothing was opened for write, so
                ' the drawing is not changed.
                tr.Commit()
            End Using
        End If
    End Sub
#End Region

#Region "XL2CAD Help Info"
    <CommandMethod("XL2SHOHLP")> Public Shared Sub XL2SHOHLP()
        If AppSupport.VersionSupported() Then
            SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "AppIndex")
        End If
    End Sub
#End Region

#Region "XL2CAD About Online Help"
    <CommandMethod("XL2CADAL")> Public Shared Sub XL2CADAL()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New PriAuditLinks)
        End If
    End Sub
#End Region

#Region "XL2CAD Create New File"
    <CommandMethod("XL2CADCN")> Public Shared Sub XL2CADCN()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New PriCreateNew)
        End If
    End Sub
#End Region

#Region "XL2CAD Application Defaults"
    <CommandMethod("XL2CADDE")> Public Shared Sub XL2CADDE()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New AppDefaults)
        End If
    End Sub
#End Region

#Region "XL2CAD Edit Properties"
    ''' <summary>
    ''' Lets the user pick one exact BlockReference, puts only its ObjectId into
    ''' AppSupport.AppPrcLst, and shows the properties form.
    ''' </summary>
    <CommandMethod("XL2CADEP")> Public Shared Sub XL2CADEP()
        If AppSupport.VersionSupported() Then
            Dim pOpt As New PromptEntityOptions(vbCrLf & "DS> Select Object to Modify Properties:")
            pOpt.SetRejectMessage(vbCrLf & "Select only insert objects !!!")
            pOpt.AddAllowedClass(GetType(BlockReference), True)
            Dim per As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(pOpt)
            If per.Status = PromptStatus.OK Then
                ' The list is cleared first so that ids left over from an earlier command cannot
                ' reach the form.
                AppSupport.AppPrcLst.Clear()
                AppSupport.AppPrcLst.Add(per.ObjectId)
                ShowModalDialog(New PriProperties)
                ' The form may empty the list; UpdateCollection runs only when at least one id is
                ' still there after the form closes.
                If AppSupport.AppPrcLst.Count > 0 Then
                    PriSupport.UpdateCollection()
                End If
            End If
        End If
    End Sub
#End Region

#Region "XL2CAD Help"
    <CommandMethod("XL2CADHLP")> Public Shared Sub XL2CADHLP()
        If AppSupport.VersionSupported() Then
            Dim sDir As String = My.Application.Info.DirectoryPath
            ' InStrRev returns the 1-based position of the last backslash, which used as a length
            ' keeps the parent folder with its trailing slash: "C:\A\B" gives position 5 and
            ' "C:\A\", so the help file is read from "C:\A\Help\". With no backslash the position
            ' is 0 and the path becomes relative.
            Dim sPath As String = sDir.Substring(0, InStrRev(sDir, "\"))
            Dim sHelpFile As String = sPath & "Help\" & My.Application.Info.ProductName & ".htm"
            ' Process.Start opens the .htm file with whatever program the system associates with
            ' that extension.
            Process.Start(sHelpFile)
        End If
    End Sub
#End Region

#Region "XL2CAD Launch Doc"
    <CommandMethod("XL2CADLE")> Public Shared Sub XL2CADLE()
        If AppSupport.VersionSupported() Then
            PriLaunch.LaunchAppDoc()
        End If
    End Sub
#End Region

#Region "XL2CAD Manager"
    <CommandMethod("XL2CADMG")> Public Shared Sub XL2CADMG()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New PriManager)
        End If
    End Sub
#End Region

#Region "XL2CAD Style Manager"
    <CommandMethod("XL2CADSM")> Public Shared Sub XL2CADSM()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New PriStyleMan)
        End If
    End Sub
#End Region

#Region "XL2CAD Update Drawing"
    <CommandMethod("XL2CADUD")> Public Shared Sub XL2CADUD()
        If AppSupport.VersionSupported() Then
            ' Shows the update form, while XL2CADUS below calls PriSupport.UpdateDrawing(False)
            ' directly with no form.
            ShowModalDialog(New PriDwgUpdate)
        End If
    End Sub
#End Region

#Region "XL2CAD Update Drawing"
    <CommandMethod("XL2CADUS")> Public Shared Sub XL2CADUS()
        If AppSupport.VersionSupported() Then
            PriSupport.UpdateDrawing(False)
        End If
    End Sub
#End Region

#Region "XL2CAD Version"
    <CommandMethod("XL2CADVER")> Public Shared Sub XL2CADVER()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New AppAbout)
        End If
    End Sub
#End Region

#Region "XL2CAD Annotation Exporter"
    <CommandMethod("XL2CADTAE")> Public Shared Sub XL2CADTAE()
        If AppSupport.VersionSupported() Then
            ' The annotation export runs straight away with no form of its own in this command.
            SecAnnoExport.AnnoExportSub()
        End If
    End Sub
#End Region

#Region "XL2CAD Bulk Exports"
    <CommandMethod("XL2CADTBA")> Public Shared Sub XL2CADTBA()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New SecBulkExport)
        End If
    End Sub
#End Region

#Region "XL2CAD Block Count"
    <CommandMethod("XL2CADTBC")> Public Shared Sub XL2CADTBC()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New SecBlokCount)
        End If
    End Sub
#End Region

#Region "XL2CAD Block Export"
    <CommandMethod("XL2CADTBE")> Public Shared Sub XL2CADTBE()
        If AppSupport.VersionSupported() Then
            ' XL2CADTBE, XL2CADTBH and XL2CADTBR call Export, Highlight and Recall on the same
            ' SecAttrExpImp class.
            SecAttrExpImp.Export()
        End If
    End Sub
#End Region

#Region "XL2CAD Block List"
    <CommandMethod("XL2CADTBL")> Public Shared Sub XL2CADTBL()
        If AppSupport.VersionSupported() Then
            SecBlockList.ProcessSub()
        End If
    End Sub
#End Region

#Region "XL2CAD Block Import Highlight"
    <CommandMethod("XL2CADTBH")> Public Shared Sub XL2CADTBH()
        If AppSupport.VersionSupported() Then
            SecAttrExpImp.Highlight()
        End If
    End Sub
#End Region

#Region "XL2CAD Block Import Recall"
    <CommandMethod("XL2CADTBR")> Public Shared Sub XL2CADTBR()
        If AppSupport.VersionSupported() Then
            SecAttrExpImp.Recall()
        End If
    End Sub
#End Region

#Region "XL2CAD Block Place"
    <CommandMethod("XL2CADTBP")> Public Shared Sub XL2CADTBP()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New SecBlokPlace)
        End If
    End Sub
#End Region

#Region "XL2CAD Block Scan"
    <CommandMethod("XL2CADTBS")> Public Shared Sub XL2CADTBS()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New SecBlokScan)
        End If
    End Sub
#End Region

#Region "XL2CAD Draw Catalog"
    <CommandMethod("XL2CADTDC")> Public Shared Sub XL2CADTDC()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New SecDwgCatalog)
        End If
    End Sub
#End Region

#Region "XL2CAD Edit Manager"
    <CommandMethod("XL2CADTEM")> Public Shared Sub XL2CADTEM()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New SecPropLinkMgr)
        End If
    End Sub
#End Region

#Region "XL2CAD Edit Update"
    <CommandMethod("XL2CADTEU")> Public Shared Sub XL2CADTEU()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New SecPropLinkUpd)
        End If
    End Sub
#End Region

#Region "XL2CAD URL Path Update"
    <CommandMethod("XL2CADTFR")> Public Shared Sub XL2CADTFR()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New SecPathReplace)
        End If
    End Sub
#End Region

#Region "XL2CAD Annotation Link Make"
    <CommandMethod("XL2CADTLA")> Public Shared Sub XL2CADTLA()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New SecAnnoLinkMake)
        End If
    End Sub
#End Region

#Region "XL2CAD Dynamic Link Importer"
    <CommandMethod("XL2CADTLI")> Public Shared Sub XL2CADTLI()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New SecLayerImport)
        End If
    End Sub
#End Region

#Region "XL2CAD Annotation Links Removal"
    <CommandMethod("XL2CADTLR")> Public Shared Sub XL2CADTLR()
        If AppSupport.VersionSupported() Then
            ' XL2CADTLR and XL2CADTLU call Remove and Update on the same SecAnnoLinkSupp class.
            SecAnnoLinkSupp.Remove()
        End If
    End Sub
#End Region

#Region "XL2CAD Annotation Links Update"
    <CommandMethod("XL2CADTLU")> Public Shared Sub XL2CADTLU()
        If AppSupport.VersionSupported() Then
            SecAnnoLinkSupp.Update()
        End If
    End Sub
#End Region

#Region "XL2CAD Annotation Links Report"
    <CommandMethod("XL2CADTLL")> Public Shared Sub XL2CADTLL()
        If AppSupport.VersionSupported() Then
            SecLinkReport.GenReport()
        End If
    End Sub
#End Region

#Region "XL2CAD Point Export"
    <CommandMethod("XL2CADTPE")> Public Shared Sub XL2CADTPE()
        If AppSupport.VersionSupported() Then
            ' XL2CADTPE, XL2CADTRP and XL2CADTSE call their export routines directly; table
            ' export, by contrast, opens the SecTableExport form.
            SecPointExport.PointExportSub()
        End If
    End Sub
#End Region

#Region "XL2CAD Layer Caps Report"
    <CommandMethod("XL2CADTRP")> Public Shared Sub XL2CADTRP()
        If AppSupport.VersionSupported() Then
            SecLayerReport.LayerExportSub()
        End If
    End Sub
#End Region

#Region "XL2CAD Table Export"
    <CommandMethod("XL2CADTTE")> Public Shared Sub XL2CADTTE()
        If AppSupport.VersionSupported() Then
            ShowModalDialog(New SecTableExport)
        End If
    End Sub
#End Region

#Region "XL2CAD Solid Export"
    <CommandMethod("XL2CADTSE")> Public Shared Sub XL2CADTSE()
        If AppSupport.VersionSupported() Then
            SecSolidExport.SolidExportSub()
        End If
    End Sub
#End Region

#Region "Audit Sessions"
    <CommandMethod("XL2CADTXA")> Public Shared Sub XL2CADTXA()
        If AppSupport.VersionSupported() Then
            ' XL2CADTXA and XL2CADTXL call Audit and Display on the same SecSessions class.
            SecSessions.Audit()
        End If
    End Sub
#End Region

#Region "Display Sessions"
    <CommandMethod("XL2CADTXL")> Public Shared Sub XL2CADTXL()
        If AppSupport.VersionSupported() Then
            SecSessions.Display()
        End If
    End Sub
#End Region
#End Region
End Class
