' Lists every block insert in the active drawing that carries DSTP_XL2CAD extended data, lets the
' user edit its link fields in a grid, and writes the changes back. Load selects the inserts,
' reads each link with ObjectLinkRead, fills one row per insert and keeps its ObjectId in the row
' Tag. Manual edits and the batch actions run by CmdBeg turn cells red, and Delete only hides
' rows. Accept then erases hidden inserts, rewrites rows for which RowHasRed is true through
' ObjectLinkWrite, and passes the rewritten ids through AppPrcLst to UpdateCollection, all inside
' one transaction. Other buttons show insert details, zoom to an insert, open the linked
' spreadsheet or export the grid.
Imports System.IO
Imports System.IO.File
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports xl2cad.AppSupport

Public Class PriManager

  ''' <summary>
  ''' Set to False as the final step of MainForm_Load.
  ''' </summary>
  Private IsInit As Boolean = True '....suppresses init issues in grid events
  ''' <summary>
  ''' Registry key under XL2CAD where the RelPth checkbox state is read on load and saved on
  ''' closing.
  ''' </summary>
  Private ObjKey As String = "PriMgrDia" '........ registry access key id
  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

  ''' <summary>
  ''' Applies all pending grid changes to the drawing in one transaction and then closes the form.
  ''' Nothing reaches the drawing before this point, and Cancel discards every change.
  ''' </summary>
  Private Sub Accept_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles Accept.Click

    Using Dbstrx As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim LnkIdx As Integer
      Dim InsIds As New List(Of ObjectId)
      Dim InsIdt As ObjectId
      Dim LnkReader As LinkDataType
      ' Hidden rows are still counted by RowCount, so this loop reaches deleted rows as well as
      ' visible ones. Each row's Tag holds the insert id stored during load.
      For LnkIdx = 0 To WrkGrd.RowCount - 1
        'read current record object id
        InsIdt = CType(WrkGrd.Rows(LnkIdx).Tag, ObjectId)
        'if row marked to delete
        If Not WrkGrd.Rows(LnkIdx).Visible Then
          'erase target object link
          ObjectErase(ActDbs, InsIdt)
        Else
          'if updates present for record
          If RowHasRed(WrkGrd, LnkIdx) Then
            LnkReader = New LinkDataType
            'load required structure fields
            With LnkReader
              'name key
              .InsNam = CStr(WrkGrd.Rows(LnkIdx).Cells("InsNam").Value)
              .LnkNam = CStr(WrkGrd.Rows(LnkIdx).Cells("LnkNam").Value)
              .FilLnk = CStr(WrkGrd.Rows(LnkIdx).Cells("FilLnk").Value)
              ' The grid shows the lock option as "True"/"False", but the link data stores it as
              ' "1"/"0". This reverses the mapping applied at load.
              .LnkOpt = CStr(IIf(WrkGrd.Rows(LnkIdx).Cells("LnkOpt").Value = "True", "1", "0"))
              .OrgDat = CStr(WrkGrd.Rows(LnkIdx).Cells("OrgDat").Value)
              .StyNam = CStr(WrkGrd.Rows(LnkIdx).Cells("StyNam").Value)
              .SclFac = CStr(WrkGrd.Rows(LnkIdx).Cells("SclFac").Value)
            End With
            'update target record object link
            ObjectLinkWrite(InsIdt, LnkReader)
            ' Only rewritten inserts are collected. Erased ones are not passed on.
            InsIds.Add(InsIdt)
          End If
        End If

      Next
      ' AppPrcLst is replaced and UpdateCollection runs only when at least one row was rewritten.
      ' An Accept that only deletes rows skips both.
      If InsIds.Count > 0 Then
        AppPrcLst.Clear()
        AppPrcLst.AddRange(InsIds.ToArray)
        UpdateCollection()
      End If
      'commit database changes
      Dbstrx.Commit()
    End Using
    ' Closes only after the commit, so the form never closes with the transaction still open.
    Me.Close()
  End Sub
  ''' <summary>
  ''' Resets every optional control to hidden, then shows only those the chosen action needs, so no
  ''' control is left over from the previous choice.
  ''' </summary>
  Private Sub ActLst_SelectedIndexChanged(ByVal sender As System.Object, _
              ByVal e As System.EventArgs) Handles ActLst.SelectedIndexChanged

    SelDia.Visible = False
    RelPth.Visible = False
    LabOne.Visible = False
    ValOne.Visible = False
    ValOne.AutoSize = True
    ValOne.Width = 72
    LabTwo.Visible = False
    ValTwo.Visible = False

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
        ' The value box stretches with the toolbar to hold a full path; for example, a TopBar 900
        ' wide gives a box 300 wide.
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
      ' Lock and Unlock take no value, so every optional control stays hidden.
      Case "Lock Instance"
      Case "Unlock Instance"
    End Select

  End Sub
  Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Applies the chosen action to the selected rows only and turns each changed cell red. The
  ''' drawing is still untouched until Accept.
  ''' </summary>
  Private Sub CmdBeg_Click(ByVal sender As System.Object, _
              ByVal e As System.EventArgs) Handles CmdBeg.Click

    Select Case ActLst.Text
      Case "Change Extension"
        ' Leaves every row unchanged when IsValid rejects the entered value. The spreadsheet and
        ' style actions have no such check.
        If Not IsValid(ValOne.Text) Then Exit Sub
        For WrkRow As Integer = 0 To WrkGrd.RowCount - 1
          If WrkGrd.Rows(WrkRow).Selected Then
            ' Keeps the path and replaces only the extension; for example, C:\a\book.xls with
            ' ".xlsx" becomes C:\a\book.xlsx.
            WrkGrd.Item("FilLnk", WrkRow).Value = Path.ChangeExtension(CStr(WrkGrd.Item("FilLnk", WrkRow).Value), ValOne.Text)
            WrkGrd.Item("FilLnk", WrkRow).Style.ForeColor = Color.Red
          End If
        Next
      Case "Change Spreadsheet"
        For WrkRow As Integer = 0 To WrkGrd.RowCount - 1
          If WrkGrd.Rows(WrkRow).Selected Then
            WrkGrd.Item("FilLnk", WrkRow).Value = ValOne.Text
            WrkGrd.Item("FilLnk", WrkRow).Style.ForeColor = Color.Red
          End If
        Next
      Case "Change Scale"
        If Not IsValid(ValOne.Text) Then Exit Sub
        For WrkRow As Integer = 0 To WrkGrd.RowCount - 1
          If WrkGrd.Rows(WrkRow).Selected Then
            WrkGrd.Item("SclFac", WrkRow).Value = ValOne.Text
            WrkGrd.Item("SclFac", WrkRow).Style.ForeColor = Color.Red
          End If
        Next
      Case "Change Style"
        For WrkRow As Integer = 0 To WrkGrd.RowCount - 1
          If WrkGrd.Rows(WrkRow).Selected Then
            WrkGrd.Item("StyNam", WrkRow).Value = ValOne.Text
            WrkGrd.Item("StyNam", WrkRow).Style.ForeColor = Color.Red
          End If
        Next
      Case "Lock Instance"
        For WrkRow As Integer = 0 To WrkGrd.RowCount - 1
          If WrkGrd.Rows(WrkRow).Selected Then
            ' Uses the same "True" string that Accept compares against when it converts the option
            ' back to "1".
            WrkGrd.Item("LnkOpt", WrkRow).Value = "True"
            WrkGrd.Item("LnkOpt", WrkRow).Style.ForeColor = Color.Red
          End If
        Next
      Case "Unlock Instance"
        For WrkRow As Integer = 0 To WrkGrd.RowCount - 1
          If WrkGrd.Rows(WrkRow).Selected Then
            WrkGrd.Item("LnkOpt", WrkRow).Value = "False"
            WrkGrd.Item("LnkOpt", WrkRow).Style.ForeColor = Color.Red
          End If
        Next
    End Select

  End Sub

  Private Sub LnkGrd_RowEnter(ByVal sender As Object, _
                              ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                              Handles WrkGrd.RowEnter
  End Sub
  Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    ' Saves the relative-path choice so the next MainForm_Load restores it.
    SupExtRegistry.RegPutValue("XL2CAD", ObjKey, "RelPth", RelPth.Checked)

  End Sub
  Private Sub MainForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    ' Works from any focused control because MainForm_Load sets KeyPreview.
    If e.KeyCode = Windows.Forms.Keys.Escape Then Me.Close()

  End Sub
  Private Sub MainForm_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

  End Sub
  ''' <summary>
  ''' Fills the grid from the drawing, restores saved settings and applies the dark theme when the
  ''' editor uses one.
  ''' </summary>
  Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    Const LnkDes As String = "DSTP_XL2CAD", LtyCad As String = "INSERT"
    Dim CurEdt As Editor
    Dim BlkLst As List(Of ObjectId)
    Dim AllFlt() As TypedValue
    Dim ObjFlt As SelectionFilter
    Dim ObjSet As PromptSelectionResult
    Dim LnkDat As LinkDataType '.......................... external data placed in target object
    Dim InsIds As ObjectId '............................. object identity containing application data
    Dim WrkRow As Integer '................... grid row receiving extracted keys
    If DarkTheme(ActEdt) Then SetDark(Me)

    'set control values
    RelPth.Checked = CBool(SupExtRegistry.RegGetValue("XL2CAD", ObjKey, "RelPth", False))

    'initialize datagridview control and declare column dataset
    WrkGrd.Rows.Clear()

    'create filter
    ReDim AllFlt(1)
    ' Both filter entries must match. DxfCode.Start limits the selection to INSERT entities, and
    ' the RegAppName entry limits it to those with extended data registered under DSTP_XL2CAD.
    AllFlt.SetValue(New TypedValue(DxfCode.Start, LtyCad), 0)
    AllFlt.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, LnkDes), 1)
    ObjFlt = New SelectionFilter(AllFlt)

    CurEdt = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
    ObjSet = CurEdt.SelectAll(ObjFlt)
    ' When nothing matches, the status is not OK, the grid stays empty and the frame title reads
    ' "(0)".
    If ObjSet.Status = PromptStatus.OK Then
      BlkLst = New List(Of ObjectId)(ObjSet.Value.GetObjectIds)

      Using CdaStx As Transaction = ActDbs.TransactionManager.StartTransaction
        For Each InsIds In BlkLst
          LnkDat = ObjectLinkRead(InsIds)
          'update formx table with saved key values
          WrkRow = WrkGrd.Rows.Add
          WrkGrd.Rows(WrkRow).Cells("InsNam").Value = LnkDat.InsNam
          WrkGrd.Rows(WrkRow).Cells("LnkNam").Value = LnkDat.LnkNam
          WrkGrd.Rows(WrkRow).Cells("FilLnk").Value = LnkDat.FilLnk
          WrkGrd.Rows(WrkRow).Cells("LnkOpt").Value = IIf(LnkDat.LnkOpt = "1", "True", "False")
          WrkGrd.Rows(WrkRow).Cells("OrgDat").Value = LnkDat.OrgDat
          WrkGrd.Rows(WrkRow).Cells("StyNam").Value = LnkDat.StyNam
          WrkGrd.Rows(WrkRow).Cells("SclFac").Value = LnkDat.SclFac
          ' The Tag carries the insert id used by Accept, Info and Zoom. Because the id travels
          ' with the row, the sort below cannot separate a row from its insert.
          WrkGrd.Rows(WrkRow).Tag = InsIds
        Next
        CdaStx.Commit()
      End Using
    End If
    ' Sorts ascending on the first column.
    WrkGrd.Sort(WrkGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
    LnkFrm.Text = "Drawing Links (" + WrkGrd.RowCount.ToString + ")"
    'do not allow auto selection in grid view control
    WrkGrd.CurrentCell = Nothing

    ' The dialog button and relative-path checkbox stay hidden until an action that uses them is
    ' chosen.
    SelDia.Visible = False
    RelPth.Visible = False

    'capture any variables if set
    KeyPreview = True
    IsInit = False

  End Sub

  Private Sub OptAll_Click(ByVal sender As System.Object, _
                        ByVal e As System.EventArgs) Handles OptAll.Click

    'set selection to true for every row
    For hcnt As Integer = 0 To WrkGrd.RowCount - 1
      WrkGrd.Rows(hcnt).Selected = True
    Next
  End Sub
  ''' <summary>
  ''' Selected rows are hidden rather than removed, so Accept can still reach them and erase their
  ''' inserts. OptUnd makes them visible again.
  ''' </summary>
  Private Sub OptDel_Click(ByVal sender As System.Object, _
                      ByVal e As System.EventArgs) Handles OptDel.Click

    'delete marked rows
    For hcnt As Integer = 0 To WrkGrd.RowCount - 1
      If WrkGrd.Rows(hcnt).Selected Then WrkGrd.Rows(hcnt).Visible = False
    Next
  End Sub
  Private Sub OptInf_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles OptInf.Click

    Dim BlkInf As String
    Dim InsIdb As ObjectId
    Dim AryTyp() As Int16
    Dim AryVal() As Object

    ' Details are shown for exactly one selected row. Any other count shows a prompt instead.
    If WrkGrd.SelectedRows.Count = 1 Then
      BlkInf = ""
      InsIdb = CType(WrkGrd.SelectedRows(0).Tag, ObjectId)
      ReDim AryTyp(7)
      ReDim AryVal(7)
      Using InfStx As Transaction = ActDbs.TransactionManager.StartTransaction
        'open target reference
        Dim BrfObj As BlockReference = CType(InsIdb.GetObject(OpenMode.ForRead), BlockReference)
        BlkInf = BlkInf + "Layer: " + BrfObj.Layer + vbCrLf
        BlkInf = BlkInf + "Color: " + BrfObj.Color.ToString + vbCrLf
        BlkInf = BlkInf + "Point: " + BrfObj.Position.ToStringXYZ("0.00") + vbCrLf
        BlkInf = BlkInf + "Scale: " + BrfObj.ScaleFactors.X.ToString("0.00") + vbCrLf
        ' Rotation is held in radians and converted to degrees for display; for example, 1.5708
        ' shows as 90.00.
        BlkInf = BlkInf + "Rotation: " + CDbl(BrfObj.Rotation).ToDegrees.ToString("0.00") + vbCrLf
        ' Shows the handle in hexadecimal.
        BlkInf = BlkInf + "Handle: " + BrfObj.Handle.Value.ToString("X") + vbCrLf
        MsgBox(BlkInf, MsgBoxStyle.Information, Text)
        InfStx.Commit()
      End Using
    Else
      MsgBox("Select A Single Record", MsgBoxStyle.Exclamation, Text)
    End If

  End Sub
  Private Sub OptNon_Click(ByVal sender As System.Object, _
                          ByVal e As System.EventArgs) Handles OptNon.Click

    'set unselected for every row
    For hcnt As Integer = 0 To WrkGrd.RowCount - 1
      WrkGrd.Rows(hcnt).Selected = False
    Next

  End Sub
  ''' <summary>
  ''' Opens the spreadsheet linked to the single selected row. The stored link goes through
  ''' ActualFileName first, and nothing happens when the resolved file does not exist.
  ''' </summary>
  Private Sub OptRun_Click(ByVal sender As System.Object, _
                        ByVal e As System.EventArgs) Handles OptRun.Click

    If WrkGrd.SelectedRows.Count = 1 Then
      Dim SprFil As String
      Dim LnkTab As String
      Dim DocFul As String
      SprFil = CStr(WrkGrd.Item("FilLnk", WrkGrd.SelectedRows(0).Index).Value)
      LnkTab = CStr(WrkGrd.Item("LnkNam", WrkGrd.SelectedRows(0).Index).Value)
      DocFul = ActualFileName(SprFil)
      If File.Exists(DocFul) Then
        ' AppMod chooses how the file opens. "ActiveX" opens it through ExcelComDriver and shows
        ' the range named by the row's LnkNam. "Direct" hands the file to the shell's default
        ' application. Any other mode does nothing.
        If AppMod = "ActiveX" Then
          Using xlsApp As New ExcelComDriver(1, True)
            xlsApp.FileOpen(DocFul)
            xlsApp.ShowRange(LnkTab)
            xlsApp.ExcelOpened = False
          End Using
        ElseIf AppMod = "Direct" Then
          Process.Start(DocFul)
        End If
      End If
    Else
      MsgBox("Select A Single Record", MsgBoxStyle.Exclamation, Text)
    End If

  End Sub
  Private Sub OptUnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptUnd.Click

    'make every row visible
    For hcnt As Integer = 0 To WrkGrd.RowCount - 1
      WrkGrd.Rows(hcnt).Visible = True
    Next

  End Sub
  ''' <summary>
  ''' Uses the current cell, not the selection. Because MainForm_Load clears the current cell, this
  ''' does nothing until a cell is clicked.
  ''' </summary>
  Private Sub OptZom_Click(ByVal sender As System.Object, _
                 ByVal e As System.EventArgs) Handles OptZom.Click

    Dim InsIdt As ObjectId
    If WrkGrd.CurrentCell Is Nothing Then Exit Sub
    InsIdt = CType(WrkGrd.Rows(WrkGrd.CurrentCell.RowIndex).Tag, ObjectId)
    Using CdaStx As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim TgtBrf As BlockReference = CType(InsIdt.GetObject(OpenMode.ForRead), BlockReference)
      ' The insert's geometric extents give the window corners.
      ZoomWindow(ActEdt, TgtBrf.GeometricExtents.MinPoint, TgtBrf.GeometricExtents.MaxPoint, 0.05F)
      CdaStx.Commit()
    End Using

  End Sub

  ''' <summary>
  ''' Only fills ValOne; the chosen value reaches the grid when CmdBeg runs.
  ''' </summary>
  Private Sub SelDia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelDia.Click

    Dim StyLst As List(Of String), CurStc As String
    Dim SltLst As List(Of String)

    Select Case ActLst.Text

      Case "Change Spreadsheet"
        Using FilObj As New OpenFileDialog
          With FilObj
            .Filter = "All Supported Formats|*.xls;*.xlsb;*.xlsm;*.xlsx|" +
                       "Excel Binary Files (*.xls)|*.xls|" +
                       "Excel Binary Workbook (*.xlsb)|*.xlsb|" +
                       "Excel Macro Workbook (*.xlsm)|*.xlsm|" +
                       "Excel OpenXML Files (*.xlsx)|*.xlsx"
            .Title = "Select Spreadsheet File"
            If .ShowDialog = System.Windows.Forms.DialogResult.OK _
            Then
              If Not RelPth.Checked Then
                ValOne.Text = .FileName
              Else
                ' When RelPth is checked, the chosen file is stored relative to the drawing's full
                ' path instead of as an absolute path.
                ValOne.Text = SupGenSystem.GetRelativePath(DwgFull(ActEdt), .FileName)
              End If
            End If
          End With
        End Using
      Case "Change Style"
        SltLst = New List(Of String)
        ' Lists styles by file name without extension. An empty choice returned from SelectItem
        ' leaves ValOne unchanged.
        StyLst = FindStylesAll("XSF")
        For Each CurStx As String In StyLst
          SltLst.Add(Path.GetFileNameWithoutExtension(CurStx))
        Next
        CurStc = GenSelectMod.SelectItem("Select Style", SltLst, False)
        If CurStc.Length > 0 Then ValOne.Text = CurStc
    End Select

  End Sub
  Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    ShowHelp(ActEdt, "PriRefManager")
  End Sub

  Private Sub WrkGrd_CellEndEdit(ByVal sender As System.Object, _
                          ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellEndEdit

    ' Every finished edit is marked red, even when the value did not change, matching the marking
    ' that CmdBeg applies.
    WrkGrd.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
  End Sub
  ''' <summary>
  ''' Each export button hands the whole grid to a shared routine.
  ''' </summary>
  Private Sub TbrBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
    SendToBrowser(WrkGrd)
  End Sub
  Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
    SendToTable(WrkGrd)
  End Sub
  Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
    SendToExcel(WrkGrd, False)
  End Sub
  Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
    SendToWord(WrkGrd, False)
  End Sub
  ''' <summary>
  ''' When the form becomes visible, it is recentred unless its full rectangle fits inside one
  ''' screen's working area. Rectangle.Contains needs full containment, so a form spanning two
  ''' monitors or left on a removed monitor is also recentred.
  ''' </summary>
  Private Sub MainForm_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged

    If Me.Visible Then
      Dim InsCrn As Boolean = False
      For Each CurScr As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
        If CurScr.WorkingArea.Contains(New System.Drawing.Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
          InsCrn = True
          Exit For
        End If
      Next
      If Not InsCrn Then Me.CenterToParent()
    End If

  End Sub
End Class
