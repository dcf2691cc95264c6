' Lists every block insert in the active drawing that carries extended data registered under
' "DSTP_XL2CAD", with one grid row per insert and that insert's ObjectId kept in the row Tag.
' MainForm_Load fills the rows from ObjectLinkRead. The action list and CmdBeg_Click then edit the
' selected rows in the grid only, colouring changed cells red, while OptDel_Click hides rows.
' Accept_Click is the single point that touches the drawing: it erases the objects of hidden rows,
' writes link data back for the rows SupExtDataGrid.RowHasRed accepts, and hands the rewritten ids
' to AppPrcLst before calling UpdateCollection. The RelPth checkbox state is kept in the registry
' between sessions under ObjKey.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.ComponentModel
Imports System.IO
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class PriManager
    ''' <summary>
    ''' Set to False as the last step of MainForm_Load.
    ''' </summary>
    Dim IsInit As Boolean = True
    ''' <summary>
    ''' Registry key name for this dialog; it is used with "XL2CAD" to load and save the RelPth
    ''' checkbox state.
    ''' </summary>
    Dim ObjKey As String = "PriMgrDia"
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' The erase and link-write calls for every row run inside this one transaction, which is
        ' committed before the form closes.
        Using TR As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ObjLst As List(Of ObjectId) = New List(Of ObjectId)
            For I = 0 To WrkGrd.RowCount - 1
                Dim ObjID As ObjectId = WrkGrd.Rows(I).Tag
                ' Visibility is tested first, so a hidden row is erased even if its cells were
                ' edited; hiding comes from OptDel_Click and can be undone by OptUnd_Click until
                ' Accept is pressed.
                If WrkGrd.Rows(I).Visible = False Then
                    SupExtDatabase.ObjectErase(ActDbs, ObjID)
                ElseIf SupExtDataGrid.RowHasRed(WrkGrd, I) Then
                    Dim LnkDat As LinkDataType
                    LnkDat.InsNam = WrkGrd.Rows(I).Cells("InsNam").Value
                    LnkDat.LnkNam = WrkGrd.Rows(I).Cells("LnkNam").Value
                    LnkDat.FilLnk = WrkGrd.Rows(I).Cells("FilLnk").Value
                    ' Turns the grid text back into the stored flag: "True" gives "1", and any
                    ' other value, including empty, gives "0".
                    LnkDat.LnkOpt = IIf(WrkGrd.Rows(I).Cells("LnkOpt").Value = "True", "1", "0")
                    LnkDat.OrgDat = WrkGrd.Rows(I).Cells("OrgDat").Value
                    LnkDat.StyNam = WrkGrd.Rows(I).Cells("StyNam").Value
                    LnkDat.SclFac = WrkGrd.Rows(I).Cells("SclFac").Value
                    ObjectLinkWrite(ObjID, LnkDat)
                    ObjLst.Add(ObjID)
                End If
            Next
            ' AppPrcLst is cleared first so it holds only the ids rewritten in this pass. Erased
            ' objects are never added, so if rows were only deleted, UpdateCollection is not
            ' called.
            If ObjLst.Count > 0 Then
                AppPrcLst.Clear()
                AppPrcLst.AddRange(ObjLst.ToArray)
                UpdateCollection()
            End If
            TR.Commit()
        End Using
        Me.Close()
    End Sub

    ''' <summary>
    ''' Hides and resets all value controls first, then shows only those the chosen action needs.
    ''' This keeps controls from an earlier choice from staying visible.
    ''' </summary>
    Private Sub ActLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ActLst.SelectedIndexChanged
        '-1-Reset Primitives
        SelDia.Visible = False
        RelPth.Visible = False
        '-2-'Segment Guide
        LabOne.Visible = False
        ValOne.Visible = False
        ' These are the default size settings, which the "Change Spreadsheet" and "Change Style"
        ' cases override.
        ValOne.AutoSize = True
        ValOne.Width = 72
        LabTwo.Visible = False
        ValTwo.Visible = False

        '-3-'Set Variables
        Select Case ActLst.Text
            Case "Change Extension"
                LabOne.Visible = True
                LabOne.Text = "Value:"
                ValOne.Visible = True
                ValOne.Text = ".xlsx"
                ValOne.Width = 72
            Case "Change Spreadsheet"
                LabOne.Visible = True
                LabOne.Text = "Value:"
                ValOne.Visible = True
                ValOne.Text = ""
                ValOne.AutoSize = False
                ' The path box stretches with the toolbar, e.g. a TopBar 1000 wide gives a box 400
                ' wide.
                ValOne.Width = TopBar.Width - 600
                SelDia.Visible = True
                RelPth.Visible = True
            Case "Change Style"
                LabOne.Visible = True
                LabOne.Text = "Value:"
                ValOne.Visible = True
                ValOne.Text = "!default"
                ValOne.AutoSize = False
                ValOne.Width = 144
                SelDia.Visible = True
            Case "Change Scale"
                LabOne.Visible = True
                LabOne.Text = "Value:"
                ValOne.Visible = True
                ValOne.Text = "1.00"
                ValOne.Width = 72
            ' Lock and Unlock need no value, so every input control stays hidden.
            Case "Lock Instance"
            Case "Unlock Instance"
        End Select

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Applies ValOne to every selected row but changes only the grid. Nothing reaches the drawing
    ''' until Accept_Click. Only the extension and scale actions check ValOne with
    ''' SupExtStrings.IsValid, and a failed check exits without changing any row.
    ''' </summary>
    Private Sub CmdBeg_Click(sender As Object, e As EventArgs) Handles CmdBeg.Click
        '-3-Perform Command
        Select Case ActLst.Text
            Case "Change Extension"
                If SupExtStrings.IsValid(ValOne.Text) = False Then Exit Sub
                For I = 0 To WrkGrd.RowCount - 1
                    If WrkGrd.Rows(I).Selected = True Then
                        ' Path.ChangeExtension replaces the last extension, e.g. "Data\Book.xls"
                        ' with ".xlsx" becomes "Data\Book.xlsx"; a value given without the dot,
                        ' such as "xlsx", gets the dot added.
                        WrkGrd.Item("FilLnk", I).Value = Path.ChangeExtension(WrkGrd.Item("FilLnk", I).Value, ValOne.Text)
                        '--Mark The Data Grid Entry As Modified
                        WrkGrd.Item("FilLnk", I).Style.ForeColor = Color.Red
                    End If
                Next
            Case "Change Spreadsheet"
                For I = 0 To WrkGrd.RowCount - 1
                    If WrkGrd.Rows(I).Selected = True Then
                        WrkGrd.Item("FilLnk", I).Value = ValOne.Text
                        '--Mark The Data Grid Entry As Modified
                        WrkGrd.Item("FilLnk", I).Style.ForeColor = Color.Red
                    End If
                Next
            Case "Change Scale"
                If SupExtStrings.IsValid(ValOne.Text) = False Then Exit Sub
                For I = 0 To WrkGrd.RowCount - 1
                    If WrkGrd.Rows(I).Selected = True Then
                        WrkGrd.Item("SclFac", I).Value = ValOne.Text
                        '--Mark The Data Grid Entry As Modified
                        WrkGrd.Item("SclFac", I).Style.ForeColor = Color.Red
                    End If
                Next
            Case "Change Style"
                For I = 0 To WrkGrd.RowCount - 1
                    If WrkGrd.Rows(I).Selected = True Then
                        WrkGrd.Item("StyNam", I).Value = ValOne.Text
                        '--Mark The Data Grid Entry As Modified
                        WrkGrd.Item("StyNam", I).Style.ForeColor = Color.Red
                    End If
                Next
            Case "Lock Instance"
                For I = 0 To WrkGrd.RowCount - 1
                    If WrkGrd.Rows(I).Selected = True Then
                        ' Stored as display text; Accept_Click converts "True" to "1".
                        WrkGrd.Item("LnkOpt", I).Value = "True"
                        '--Mark The Data Grid Entry As Modified
                        WrkGrd.Item("LnkOpt", I).Style.ForeColor = Color.Red
                    End If
                Next
            Case "Unlock Instance"
                For I = 0 To WrkGrd.RowCount - 1
                    If WrkGrd.Rows(I).Selected = True Then
                        WrkGrd.Item("LnkOpt", I).Value = "False"
                        '--Mark The Data Grid Entry As Modified
                        WrkGrd.Item("LnkOpt", I).Style.ForeColor = Color.Red
                    End If
                Next
        End Select
    End Sub

    Private Sub LnkGrd_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles WrkGrd.RowEnter
    End Sub

    ''' <summary>
    ''' Saves the checkbox state however the form is closed, including Escape and Cancel.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SupExtRegistry.RegPutValue("XL2CAD", ObjKey, "RelPth", RelPth.Checked)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Applies the editor theme, restores RelPth, loads one grid row per linked insert, then sorts
    ''' and hides the browse controls.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        '-1-Apply Theme
        If SupExtEditor.DarkTheme(ActEdt) Then SupExtControls.SetDark(Me)
        RelPth.Checked = CBool(SupExtRegistry.RegGetValue("XL2CAD", ObjKey, "RelPth", False))
        WrkGrd.Rows.Clear()

        '-2-Find Linked Inserts
        Dim TypVal(1) As TypedValue
        ' Together with the next entry, this filter matches only INSERT entities whose extended
        ' data has the "DSTP_XL2CAD" application name, and SelectAll scans the whole drawing.
        TypVal.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
        TypVal.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSTP_XL2CAD"), 1)
        Dim SelFil As SelectionFilter = New SelectionFilter(TypVal)
        Dim SelRes As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(SelFil)

        ' When nothing matches, the status is not OK, so the grid stays empty and the frame shows
        ' a count of 0.
        If SelRes.Status = PromptStatus.OK Then
            Dim ObjLst As List(Of ObjectId) = New List(Of ObjectId)(SelRes.Value.GetObjectIds())
            Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each ObjID As ObjectId In ObjLst
                    Dim LnkDat As LinkDataType = ObjectLinkRead(ObjID)
                    Dim RowIdx As Integer = WrkGrd.Rows.Add()
                    WrkGrd.Rows(RowIdx).Cells("InsNam").Value = LnkDat.InsNam
                    WrkGrd.Rows(RowIdx).Cells("LnkNam").Value = LnkDat.LnkNam
                    WrkGrd.Rows(RowIdx).Cells("FilLnk").Value = LnkDat.FilLnk
                    ' The stored flag "1" shows as "True"; any other value shows as "False".
                    WrkGrd.Rows(RowIdx).Cells("LnkOpt").Value = IIf(LnkDat.LnkOpt = "1", "True", "False")
                    WrkGrd.Rows(RowIdx).Cells("OrgDat").Value = LnkDat.OrgDat
                    WrkGrd.Rows(RowIdx).Cells("StyNam").Value = LnkDat.StyNam
                    WrkGrd.Rows(RowIdx).Cells("SclFac").Value = LnkDat.SclFac
                    ' Every other handler finds the drawing object through this Tag, so rows must
                    ' never be added without it.
                    WrkGrd.Rows(RowIdx).Tag = ObjID
                Next
                TR.Commit()
            End Using
        End If

        '-3-Finish Grid
        WrkGrd.Sort(WrkGrd.Columns(0), ListSortDirection.Ascending)
        ' The count includes every row, and it is not updated when rows are later hidden or
        ' restored.
        LnkFrm.Text = "Drawing Links (" & WrkGrd.RowCount.ToString & ")"
        ' Clearing the current cell means no row starts as current, so OptZom_Click does nothing
        ' until the user clicks a cell.
        WrkGrd.CurrentCell = Nothing
        SelDia.Visible = False
        RelPth.Visible = False
        ' KeyPreview routes keys to MainForm_KeyDown even while the grid has focus, so Escape
        ' always closes the form.
        Me.KeyPreview = True
        IsInit = False
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' The form must fit wholly inside one screen's working area. A form straddling two
        ' monitors counts as not contained, so it is centred on its parent.
        If Me.Visible Then
            '--Form Must Be Fully Contained
            Dim All As Boolean = False
            For Each asd As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
                If asd.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
                    All = True
                    Exit For
                End If
            Next
            '--First Launch Centers Forms
            If All = False Then Me.CenterToParent()
        End If
    End Sub

    Private Sub OptAll_Click(sender As Object, e As EventArgs) Handles OptAll.Click
        For I = 0 To WrkGrd.RowCount - 1
            WrkGrd.Rows(I).Selected = True
        Next
    End Sub

    ''' <summary>
    ''' Rows are only hidden here; the matching objects are erased in Accept_Click.
    ''' </summary>
    Private Sub OptDel_Click(sender As Object, e As EventArgs) Handles OptDel.Click
        For I = 0 To WrkGrd.RowCount - 1
            If WrkGrd.Rows(I).Selected = True Then WrkGrd.Rows(I).Visible = False
        Next
    End Sub

    Private Sub OptInf_Click(sender As Object, e As EventArgs) Handles OptInf.Click
        ' Needs exactly one selected row; zero or several rows give the warning instead.
        If WrkGrd.SelectedRows.Count = 1 Then
            '-2-Get Info For This Instance
            Dim InfMsg As String = ""
            ' The data is read from the selected row.
            Dim ObjID As ObjectId = WrkGrd.SelectedRows(0).Tag
            Dim sinAry(7) As Short
            Dim vinAry(7) As Object

            Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim BlkRef As BlockReference = ObjID.GetObject(OpenMode.ForRead)

                InfMsg &= "Layer: " & BlkRef.Layer & vbNewLine
                InfMsg &= "Color: " & BlkRef.Color.ToString & vbNewLine
                InfMsg &= "Point: " & SupExtPoint3d.ToStringXYZ(BlkRef.Position, "0.00") & vbNewLine
                InfMsg &= "Scale: " & BlkRef.ScaleFactors.X.ToString("0.00") & vbNewLine
                InfMsg &= "Rotation: " & SupGenDouble.ToDegrees(BlkRef.Rotation).ToString("0.00") & vbNewLine
                ' The handle is shown in hexadecimal, e.g. a value of 255 shows as "FF".
                InfMsg &= "Handle: " & BlkRef.Handle.Value.ToString("X") & vbNewLine

                MsgBox(InfMsg, MsgBoxStyle.Information, Me.Text)

                TR.Commit()
            End Using
        Else
            MsgBox("Select A Single Record", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub OptNon_Click(sender As Object, e As EventArgs) Handles OptNon.Click
        For I = 0 To WrkGrd.RowCount - 1
            WrkGrd.Rows(I).Selected = False
        Next
    End Sub

    Private Sub OptRun_Click(sender As Object, e As EventArgs) Handles OptRun.Click
        ' Reads the link path and range name of the single selected row. ActualFileName resolves
        ' the path, and the handler returns silently if that file does not exist.
        If WrkGrd.SelectedRows.Count = 1 Then
            '-2-Get Info For This Instance
            Dim ActLnk As String = WrkGrd.Item("FilLnk", WrkGrd.SelectedRows(0).Index).Value
            Dim ActVal As String = WrkGrd.Item("LnkNam", WrkGrd.SelectedRows(0).Index).Value
            '-3-Make Sure Data Is Good
            Dim FulLnk As String = ActualFileName(ActLnk)
            If File.Exists(FulLnk) = False Then Exit Sub

            ' AppMod chooses between driving Excel through ExcelComDriver and letting the shell
            ' open the file. Any other AppMod value does nothing.
            If AppMod = "ActiveX" Then
                Using ExlDrv As ExcelComDriver = New ExcelComDriver(1, True)
                    ExlDrv.FileOpen(FulLnk)
                    ExlDrv.ShowRange(ActVal)
                    ExlDrv.ExcelOpened = False
                End Using
            ElseIf AppMod = "Direct" Then
                Process.Start(FulLnk)
            End If
        Else
            MsgBox("Select A Single Record", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub OptUnd_Click(sender As Object, e As EventArgs) Handles OptUnd.Click
        For I = 0 To WrkGrd.RowCount - 1
            WrkGrd.Rows(I).Visible = True
        Next
    End Sub

    ''' <summary>
    ''' Works on the current cell, not the selection, and zooms to the insert's geometric extents
    ''' using a 0.05 margin argument.
    ''' </summary>
    Private Sub OptZom_Click(sender As Object, e As EventArgs) Handles OptZom.Click
        If WrkGrd.CurrentCell Is Nothing Then Exit Sub
        '-2-Get Info For This Instance
        Dim ObjID As ObjectId = WrkGrd.Rows(WrkGrd.CurrentCell.RowIndex).Tag
        Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BlkRef As BlockReference = ObjID.GetObject(OpenMode.ForRead)
            SupExtEditor.ZoomWindow(ActEdt, BlkRef.GeometricExtents.MinPoint, BlkRef.GeometricExtents.MaxPoint, 0.05)
            TR.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Fills ValOne for the two actions that show SelDia; any other action does nothing.
    ''' </summary>
    Private Sub SelDia_Click(sender As Object, e As EventArgs) Handles SelDia.Click

        Select Case ActLst.Text
            Case "Change Spreadsheet"
                Using FIOXLS As OpenFileDialog = New OpenFileDialog
                    FIOXLS.Filter = "All Supported Formats|*.xls;*.xlsb;*.xlsm;*.xlsx|Excel Binary Files (*.xls)|*.xls|Excel Binary Workbook (*.xlsb)|*.xlsb|Excel Macro Workbook (*.xlsm)|*.xlsm|Excel OpenXML Files (*.xlsx)|*.xlsx"
                    FIOXLS.Title = "Select Spreadsheet File"
                    If FIOXLS.ShowDialog = DialogResult.OK Then
                        ' With RelPth checked, the chosen file is stored relative to the current
                        ' drawing's full path instead of as an absolute path.
                        If RelPth.Checked = False Then
                            ValOne.Text = FIOXLS.FileName
                        Else
                            Dim RelPat As String = SupGenSystem.GetRelativePath(SupExtEditor.DwgFull(ActEdt), FIOXLS.FileName)
                            ValOne.Text = RelPat
                        End If
                    End If
                End Using

            Case "Change Style"
                Dim StyLst As List(Of String) = New List(Of String)
                ' Style choices are the file names, without extension, of every style that
                ' FindStylesAll returns for "XSF".
                Dim ValLst = AppSupport.FindStylesAll("XSF")
                For Each StyVal In ValLst
                    StyLst.Add(Path.GetFileNameWithoutExtension(StyVal))
                Next

                Dim SelVal As String = GenSelectMod.SelectItem("Select Style", StyLst, False)
                ' An empty result, as when nothing is chosen, leaves the current value unchanged.
                If SelVal.Length > 0 Then
                    ValOne.Text = SelVal
                End If

        End Select

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        '-2-Open Help
        ShowHelp(ActEdt, "PriRefManager")
    End Sub

    ''' <summary>
    ''' Any manual cell edit marks that cell red, the same way the bulk actions do.
    ''' </summary>
    Private Sub WrkGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles WrkGrd.CellEndEdit
        '--Mark The Data Grid Entry As Modified
        WrkGrd.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
    End Sub

    Private Sub TbrBro_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
        ' The four toolbar buttons each pass the whole grid, hidden rows included, to a
        ' SupExtDataGrid export routine.
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(WrkGrd)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(WrkGrd, False)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(WrkGrd, False)
    End Sub

End Class
