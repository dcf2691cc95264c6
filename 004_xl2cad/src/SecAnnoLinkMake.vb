' A dialog that links AutoCAD text annotations to cells in the running Excel workbook. In single
' mode it creates or picks one annotation, sets its text from the selected cell, adds an Excel
' workbook name for that selection, and writes link xdata onto the entity. In multi mode, MulSel
' collects TEXT/MTEXT ids into OidLst, and MulMak matches each annotation against cells in the
' selected range using the rule in MulRul. Each match gets a named cell, the cell's text and the
' same xdata. MainForm_Activated reads the Excel state into the form, and the mode toggles call it
' again.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Public Class SecAnnoLinkMake
    ''' <summary>
    ''' Filled by MulSel_Click and read by MulMak_Click. MulMak stores each entity's position in
    ''' this list inside its sort records, so the list must not change between the two steps.
    ''' </summary>
    Dim OidLst As New List(Of ObjectId)
    Private Structure MulRec
        Dim WasUse As Boolean
        Dim ObjHnd As Long
        Dim CelRow As Integer
        Dim CelCol As Integer
        Dim StrLen As Integer
        Dim StrVal As String
    End Structure

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Attaches to the already running Excel instance rather than starting one. It also runs from
    ''' the mode toggles with Nothing arguments, so it refreshes the file, sheet and selection
    ''' fields for whichever panel is showing.
    ''' </summary>
    Private Sub MainForm_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            Dim xlsApp As Object = GetObject(, "Excel.Application")
            '
            Dim SelCel As Object = xlsApp.Selection
            '
            XlsFil.Text = xlsApp.ActiveWorkbook.FullName
            XlsSht.Text = xlsApp.ActiveWorkbook.ActiveSheet.Name
            '
            If SngBtn.Checked = True Then
                ' Single mode needs exactly one cell. For a larger selection the fields show "."
                ' and SngMak is disabled, so a link can't be made to a range.
                If SelCel.Rows.Count > 1 Or SelCel.Columns.Count > 1 Then
                    SngRow.Text = "."
                    SngCol.Text = "."
                    SngTxt.Text = "."
                    SngMak.Enabled = False
                Else
                    SngRow.Text = SelCel.Row
                    SngCol.Text = SelCel.Column
                    SngTxt.Text = SelCel.Text
                    SngMak.Enabled = True
                End If
            Else
                MulRow.Text = SelCel.Rows.Count
                MulCol.Text = SelCel.Columns.Count
            End If
            '
            If xlsApp.ActiveWorkbook.Saved = False Then
                ' A workbook that has never been saved has a FullName with no folder, such as a
                ' bare book name, so the absence of a backslash is taken as unsaved. The file path
                ' is later stored in xdata and passed to File.GetLastWriteTime.
                If InStr(XlsFil.Text, "\") = 0 Then
                    MsgBox("Your Excel file does not appear to be saved.  Switch" & vbCrLf _
                           & "to Excel and save to a valid file/path/name.", MsgBoxStyle.Exclamation)
                End If
            End If
            '
            xlsApp = Nothing
        Catch ex As Exception
            ' Any failure, such as Excel not running or no active workbook, is only echoed to the
            ' command line. The form stays open with whatever values it already had.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Excel Does Not Appear To Be Ready", True)
        End Try
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the matching-rule index and the new/existing choice ("1" = new, "2" = existing),
        ' which MainForm_Load reads back with defaults 0 and "1".
        SupExtRegistry.RegPutValue("XL2CAD", "AnnoLink", "MulRul", MulRul.SelectedIndex)
        If SngNew.Checked = True Then
            SupExtRegistry.RegPutValue("XL2CAD", "AnnoLink", "LinkAdd", "1")
        Else
            SupExtRegistry.RegPutValue("XL2CAD", "AnnoLink", "LinkAdd", "2")
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        '
        '   Make The Dialog Match Current TrueColor Theme
        '
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then SupExtControls.SetDark(Me)
        '
        MulRul.SelectedIndex = SupExtRegistry.RegGetValue("XL2CAD", "AnnoLink", "MulRul", 0)
        '
        If SupExtRegistry.RegGetValue("XL2CAD", "AnnoLink", "LinkAdd", "1") = "1" Then
            SngNew.Checked = True
        Else
            SngExi.Checked = True
        End If

        ' When this changes the state, it raises SngBtn_CheckedChanged, which shows the single
        ' panel and reads Excel during Load.
        SngBtn.Checked = True
    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible = True Then
            Dim FrmNow As Boolean = False
            For Each CurAry As Screen In Screen.AllScreens
                ' The form counts as visible only if its whole rectangle lies inside one screen's
                ' working area. A form saved partly off-screen or across two monitors is centred
                ' on its parent instead.
                If CurAry.WorkingArea.Contains(New System.Drawing.Rectangle(Me.Left, Me.Top,
                                                                            Me.Width, Me.Height)) Then
                    FrmNow = True
                    Exit For
                End If
            Next
            If FrmNow = False Then Me.CenterToParent()
        End If
    End Sub

    Private Sub MulMak_Click(sender As Object, e As EventArgs) Handles MulMak.Click
        Dim MulRecLst As New List(Of String)

        ' With an empty OidLst, nothing touches Excel or the drawing, and only the message below
        ' is shown.
        If OidLst.Count > 0 Then
            Try
                '
                Dim tmpStr As String = ""
                '
                Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim CurEnt As Entity
                    Dim TxtEnt As DBText
                    Dim MtxEnt As MText
                    '
                    Dim TotCnt As Integer = 0
                    '
                    For Each CurOid As ObjectId In OidLst
                        ' Only TEXT and MTEXT reach here because of the selection filter in
                        ' MulSel_Click. DBText supplies TextString and MText supplies its plain
                        ' Text.
                        CurEnt = CurOid.GetObject(OpenMode.ForRead)
                        '
                        If TypeOf CurEnt Is DBText Then
                            TxtEnt = CurEnt
                            tmpStr = TxtEnt.TextString
                        ElseIf TypeOf CurEnt Is MText Then
                            MtxEnt = CurEnt
                            tmpStr = MtxEnt.Text
                        End If
                        ' Each record is "length¦text¦index", with the length zero-padded to five
                        ' digits so string order follows length. For example, "00007¦Level 2¦0"
                        ' sorts above "00003¦L-2¦1".
                        MulRecLst.Add(Format(tmpStr.Length, "00000") & "¦" &
                                      tmpStr & "¦" & TotCnt.ToString)
                        '
                        TotCnt += 1
                    Next
                    AcTrans.Commit()
                End Using
                '
                '   Sort The Array
                '
                MulRecLst.Sort()
                ' After the ascending sort, reversing puts the longest texts first. Longer
                ' annotations therefore claim their cells before shorter ones that could also
                ' match them under Contains, StartsWith or EndsWith.
                MulRecLst.Reverse()
                '
                Dim xlsApp As Object = GetObject(, "Excel.Application")
                Dim SelCel As Object = xlsApp.Selection
                Dim Fr1Row As Integer = SelCel.Row
                Dim Fr1Col As Integer = SelCel.Column
                ' The search covers only the current Excel selection. Offsets from its top-left
                ' cell (Fr1Row, Fr1Col) address each cell.
                Dim TotRow As Integer = SelCel.Rows.Count
                Dim TotCol As Integer = SelCel.Columns.Count
                '
                '   Loop Through All The Matches
                '
                Dim UsdCel As New List(Of String)
                Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    For Each CurLst As String In MulRecLst
                        Dim LstSpl As List(Of String) = New List(Of String)(CurLst.Split("¦"c))
                        Dim tmpTxt As String = LstSpl.Item(1)
                        ' Field 2 is the entity's position in OidLst, recovered from the sort
                        ' record after sorting changed the order.
                        Dim tmpOid As ObjectId = OidLst.Item(CInt(LstSpl.Item(2)))
                        '
                        '   Edit The Cells In Excel That Match
                        '
                        Dim CelTxt As String = ""
                        Dim CelRow As Integer, CelCol As Integer
                        Dim FndFlg As Boolean = False
                        '
                        For CntRow As Integer = 0 To TotRow - 1
                            For CntCol As Integer = 0 To TotCol - 1
                                CelTxt = xlsApp.Cells(Fr1Row + CntRow, Fr1Col + CntCol).Text
                                '
                                Dim WasFnd As Boolean = False
                                '
                                Select Case MulRul.Text
                                    Case "FullMatch"
                                        WasFnd = (CelTxt.ToUpper = tmpTxt.ToUpper)
                                    Case "Contains"
                                        WasFnd = (CelTxt.ToUpper.Contains(tmpTxt.ToUpper))
                                    Case "StartsWith"
                                        WasFnd = (CelTxt.ToUpper.StartsWith(tmpTxt.ToUpper))
                                    Case "EndsWith"
                                        WasFnd = (CelTxt.ToUpper.EndsWith(tmpTxt.ToUpper))
                                End Select
                                '
                                If WasFnd = True AndAlso Not UsdCel.Contains(CntRow.ToString & "," & CntCol.ToString) Then
                                    CelRow = CntRow
                                    CelCol = CntCol
                                    FndFlg = True
                                    UsdCel.Add(CntRow.ToString & "," & CntCol.ToString)
                                    ' This only leaves the column loop; the FndFlg test below then
                                    ' leaves the row loop.
                                    Exit For
                                End If
                            Next
                            If FndFlg = True Then Exit For
                        Next
                        '
                        If FndFlg = True Then
                            '
                            '   Create Name
                            '
                            Dim tmpNam As String = "XLTOOL_" & SupExtDateTime.DateTimeKey(Nothing)
                            '
                            Dim tmpEnt As Entity = tmpOid.GetObject(OpenMode.ForWrite)
                            '
                            xlsApp.Cells(Fr1Row + CelRow, Fr1Col + CelCol).Name = tmpNam
                            '
                            If TypeOf tmpEnt Is DBText Then
                                Dim TmpTxt1 As DBText = tmpEnt
                                ' The annotation takes the cell's displayed text (Range.Text), so
                                ' number formatting carries over exactly as shown in Excel.
                                TmpTxt1.TextString = CelTxt
                            ElseIf TypeOf tmpEnt Is MText Then
                                Dim TmpTxt2 As MText = tmpEnt
                                SupExtEntity.SetText(TmpTxt2, CelTxt)
                            End If
                            '
                            '   Set The Link Xdata On This Annotation
                            '
                            Dim xdVal(0 To 5) As Short
                            Dim xdStr(0 To 5) As String
                            '
                            xdVal(0) = 1001 : xdStr(0) = "DSTP_XLIMPORT"
                            xdVal(1) = 1000 : xdStr(1) = "3.0"
                            xdVal(2) = 1000 : xdStr(2) = XlsFil.Text
                            xdVal(3) = 1000 : xdStr(3) = XlsSht.Text
                            xdVal(4) = 1000 : xdStr(4) = tmpNam
                            xdVal(5) = 1000 : xdStr(5) = System.IO.File.GetLastWriteTime(XlsFil.Text).ToString
                            '
                            '   Assign The XData In This Block
                            '
                            SupExtEntity.XdataSet(tmpEnt, xdVal, xdStr)
                            '
                        End If
                    Next
                    ' Entity edits are kept only when the whole loop finishes. An exception before
                    ' this skips Commit, so drawing changes roll back while cell names already
                    ' added in Excel remain.
                    AcTrans.Commit()
                End Using
                '
                xlsApp = Nothing
            Catch ex As Exception
                ' Excel errors and drawing errors are both reported here, after which the redraw
                ' still runs.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
            End Try
            '
            SupExtEditor.Redraw(SupExtEditor.ActEdt, Nothing, 1)
        Else
            MsgBox("No Objects Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub MulSel_Click(sender As Object, e As EventArgs) Handles MulSel.Click
        ' Cleared first so that a cancelled selection leaves the count at zero rather than keeping
        ' the previous set.
        OidLst.Clear()
        '
        '   Assign Selection Criteria
        '
        Dim SelFilLst As New List(Of TypedValue)
        ' DxfCode.Start filters on entity type, and the comma-separated value accepts either TEXT
        ' or MTEXT.
        SelFilLst.Add(New TypedValue(DxfCode.Start, "TEXT,MTEXT"))
        '
        Dim SelFil As New SelectionFilter(SelFilLst.ToArray)
        '
        Dim SelRes As PromptSelectionResult =
            SupExtEditor.ActEdt.GetSelection(SelFil)
        '
        If SelRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(SelRes.Value.GetObjectIds)
        End If
        '
        MulCnt.Text = "(" & OidLst.Count.ToString & ") Objects Selected"
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "SecAnnoLink")
    End Sub

    Private Sub SngMak_Click(sender As Object, e As EventArgs) Handles SngMak.Click
        ' The dialog is hidden so the user can pick in the drawing, and it is shown again on every
        ' exit path below.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim TxtOid As ObjectId = ObjectId.Null
        If SngNew.Checked = True Then
            '
            '   Need To Create A New Text Entity
            '
            Dim InsPnt As Point3d
            Dim tmpPPO As New PromptPointOptions(vbCrLf & "DS> Pick Insertion Point:")
            Dim tmpPPR As PromptPointResult =
                SupExtEditor.ActEdt.GetPoint(tmpPPO)
            If tmpPPR.Status = PromptStatus.OK Then
                InsPnt = tmpPPR.Value
                '
                '   Make A New Single Line MText
                '
                Using AcTrans As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                    ' Creates MText at the picked point with width 0 and a top-left attachment,
                    ' holding the text read from the single selected cell. If the pick is
                    ' cancelled, TxtOid stays Null and no link is made.
                    TxtOid = SupExtBlockRec.AddMtext(SupExtEditor.ActSpc, InsPnt, 0, AttachmentPoint.TopLeft,
                                                     SngTxt.Text)
                    AcTrans.Commit()
                End Using
            End If
        Else
            '
            'Need Existing Selected Entity
            '
            Dim tmpNtd As New PromptNestedEntityOptions(
                vbCrLf & "Select Annotation Object:")
            ' A nested pick lets the user choose text inside a block, including an attribute of a
            ' block reference.
            Dim tmpRes As PromptEntityResult =
                SupExtEditor.ActEdt.GetNestedEntity(tmpNtd)
            If tmpRes.Status = PromptStatus.OK Then
                Dim SelOid As ObjectId = tmpRes.ObjectId
                '
                Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim tmpEnt As Entity = SelOid.GetObject(OpenMode.ForWrite)
                    '
                    '   If Inside A Dynamic Block Watch For Attribute!
                    '
                    If TypeOf tmpEnt Is AttributeReference Then
                        '
                        '   Found Attribute Get Parent Dynamic Block Insert
                        '
                        Dim tmpAtr As AttributeReference = tmpEnt
                        tmpAtr.TextString = SngTxt.Text
                        ' For an attribute, the text goes on the attribute but the link xdata is
                        ' placed on the parent block insert.
                        TxtOid = SupExtAttributeRef.ParentInsert(tmpAtr, OpenMode.ForRead).ObjectId
                    ElseIf TypeOf tmpEnt Is DBText Then
                        Dim tmpDbt As DBText = tmpEnt
                        tmpDbt.TextString = SngTxt.Text
                        TxtOid = SelOid
                    ElseIf TypeOf tmpEnt Is MText Then
                        Dim tmpMtx As MText = tmpEnt
                        SupExtEntity.SetText(tmpMtx, SngTxt.Text)
                        ' Any other entity type leaves TxtOid Null, so the link steps are skipped
                        ' and the dialog simply reappears.
                        TxtOid = SelOid
                    End If
                    '
                    AcTrans.Commit()
                End Using
            End If
        End If
        '
        If TxtOid.IsValid Then
            '
            '   Create Name
            '
            Dim tmpNam As String = "XLTOOL_" & SupExtDateTime.DateTimeKey(Nothing)
            '
            Dim xlsApp As Object = Nothing
            '
            Try
                ' Names.Add uses Excel's current selection at this moment, which may differ from
                ' the cell read when the dialog was last activated.
                xlsApp = GetObject(, "Excel.Application")
                ' The name is attached to whatever is selected in Excel at this moment. If adding
                ' it fails, no xdata is written and the dialog is shown again.
                xlsApp.Names.Add(tmpNam, xlsApp.Selection)
            Catch ex As Exception
                xlsApp = Nothing
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
                SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
                Exit Sub
            End Try
            '
            xlsApp = Nothing
            '
            '   Set The Link Xdata On This Annotation
            '
            Dim xdVal(0 To 5) As Short
            Dim xdStr(0 To 5) As String
            '
            xdVal(0) = 1001 : xdStr(0) = "DSTP_XLIMPORT"
            xdVal(1) = 1000 : xdStr(1) = "3.0"
            xdVal(2) = 1000 : xdStr(2) = XlsFil.Text
            xdVal(3) = 1000 : xdStr(3) = XlsSht.Text
            xdVal(4) = 1000 : xdStr(4) = tmpNam
            ' Same xdata layout as in MulMak_Click: application name, "3.0", workbook path, sheet,
            ' cell name, and the file's last write time. It is written in a separate transaction
            ' after the Excel name exists.
            xdVal(5) = 1000 : xdStr(5) = System.IO.File.GetLastWriteTime(XlsFil.Text).ToString
            '
            '   Assign The Xdata To The Chosen Annotation
            '
            Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim tmpEnt As Entity = TxtOid.GetObject(OpenMode.ForWrite)
                '
                SupExtEntity.XdataSet(tmpEnt, xdVal, xdStr)
                '
                AcTrans.Commit()
            End Using
            '
            SupExtEditor.Redraw(SupExtEditor.ActEdt, Nothing, 1)
        End If
        '
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    Private Sub SngBtn_CheckedChanged(sender As Object, e As EventArgs) Handles SngBtn.CheckedChanged
        If SngBtn.Checked = True Then
            ' The two buttons are kept mutually exclusive in code. Each handler unchecks the
            ' other, and only the one turning on swaps the panels and refreshes from Excel.
            MulBtn.Checked = False
            '
            MulFrm.Visible = False
            SngFrm.Visible = True
            SngFrm.Dock = DockStyle.Fill
            '
            MainForm_Activated(Nothing, Nothing)
        End If
    End Sub

    Private Sub MulBtn_CheckedChanged(sender As Object, e As EventArgs) Handles MulBtn.CheckedChanged
        If MulBtn.Checked = True Then
            SngBtn.Checked = False
            '
            SngFrm.Visible = False
            MulFrm.Visible = True
            MulFrm.Dock = DockStyle.Fill
            '
            MainForm_Activated(Nothing, Nothing)
        End If
    End Sub
End Class
