' Links cells in the running Excel instance to text entities in the active drawing, writing each
' cell's displayed text into an entity. Each link gets a new workbook name on the cell and
' application xdata on the entity: workbook path, sheet, that name and the workbook's last-write
' time. Every time the form is activated it re-reads the active workbook, sheet and selection.
' Single mode either creates an MText at a picked point or overwrites a picked text, mtext or
' attribute. Multi mode matches the drawing texts gathered by MulSel against the Excel selection,
' using the chosen rule. The registry keeps the rule and the new/existing choice between sessions.
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices

Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.Geometry
Imports Teigha.DatabaseServices

Public Class SecAnnoLinkMake

    ''' <summary>
    ''' Object ids of the TEXT/MTEXT entities from the last MulSel pick. MulMak refers to them by
    ''' position through its sort keys, so the list must not change between building and using those
    ''' keys. Each pick replaces the list, and a cancelled pick leaves it empty.
    ''' </summary>
    Dim OidLst          As New List(Of ObjectId)
    Private Structure MulRec

        Dim WasUse      As Boolean
        Dim ObjHnd      As Long
        Dim CelRow      As Integer
        Dim CelCol      As Integer
        Dim StrLen      As Integer
        Dim StrVal      As String

    End Structure

    ''' <summary>
    ''' Closing goes through MainForm_FormClosing, so settings are saved on Cancel as well.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
        '
        '   *****************************
        '   * CANCEL BUTTON - CLOSE FORM *
        '   *****************************
        '
        Close()

    End Sub

    ''' <summary>
    ''' Runs on every focus gain and is also called with Nothing arguments by both mode toggles. All
    ''' Excel access is late-bound COM, so any failure lands in the single Catch.
    ''' </summary>
    Private Sub MainForm_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        '
        '   ********************************
        '   * ACTIVE FORMS: EXCEL SELECTION *
        '   ********************************
        '
        Try

            ' GetObject with no path attaches to an Excel instance that is already running. When
            ' none is running it throws, and only the echo below happens.
            Dim AppXls As Object = GetObject(, "Excel.Application")

            Dim CurSel As Object = AppXls.Selection

            XlsFil.Text = AppXls.ActiveWorkbook.FullName
            XlsSht.Text = AppXls.ActiveWorkbook.ActiveSheet.Name

            If SngBtn.Checked = True Then
                '
                '   *************************************
                '   * SINGLE UPDATE: GET CURRENT SELECT *
                '   *************************************
                '
                If CurSel.Rows.Count > 1 Or CurSel.Columns.Count > 1 Then

                    ' A selection of more than one cell cannot be linked in single mode, so the
                    ' fields show placeholders and SngMak is disabled.
                    SngRow.Text = "."
                    SngCol.Text = "."

                    SngTxt.Text = "."
                    SngMak.Enabled = False

                Else

                    ' Row and Column are the sheet's 1-based indexes. Text is the cell's
                    ' displayed, formatted value, and that exact string later goes into the
                    ' drawing.
                    SngRow.Text = CurSel.Row
                    SngCol.Text = CurSel.Column
                    SngTxt.Text = CurSel.Text
                    SngMak.Enabled = True

                End If
            Else
                '
                '   ***********************************
                '   * MULTIPLE UPDATE; GET SIZE ONLY. *
                '   ***********************************
                '
                MulRow.Text = CurSel.Rows.Count

                ' Only the size is shown here. MulMak re-reads the selection when it is clicked,
                ' so whatever is selected in Excel at that moment is what gets matched.
                MulCol.Text = CurSel.Columns.Count

            End If
            '
            '   ********************************
            '   * WARN IF EXCEL FILE NOT SAVED *
            '   ********************************
            '
            If AppXls.ActiveWorkbook.Saved = False Then
                ' An unsaved new workbook's FullName is only the book name, with no directory separator. A
                ' saved file with pending edits has a path and gets no warning.
                If InStr(XlsFil.Text, IO.Path.DirectorySeparatorChar) = 0 Then

                    MsgBox("Your Excel file does not appear to be saved.  Switch" & vbCrLf & _
                           "to Excel and save to a valid file/path/name.",
                           vbExclamation)

                End If
            End If

            AppXls = Nothing

        Catch ex As System.Exception
            ' On failure the fields keep whatever values they held before.
            EchoString(ActEdt, "DS> Excel Does Not Appear To Be Ready", True)
        End Try

    End Sub

    ''' <summary>
    ''' LinkAdd "1" means create new and "2" means use existing. MainForm_Load reads the value back
    ''' with the same meaning.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        '
        '   ***********************
        '   * SAVE REG VALUES     *
        '   ***********************
        '
        RegPutValue("XL2CAD", "AnnoLink", "MulRul", MulRul.SelectedIndex)

        If SngNew.Checked = True Then
            RegPutValue("XL2CAD", "AnnoLink", "LinkAdd", "1")
        Else
            RegPutValue("XL2CAD", "AnnoLink", "LinkAdd", "2")
        End If

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        '
        '   ********************************
        '   * LOAD DIALOG                  *
        '   ********************************
        '
        If DarkTheme(ActEdt) Then SetDark(Me)
        '
        '   *********************************
        '   * GET REG VALUES OR SET DEFAULTS    *
        '   *********************************
        '
        MulRul.SelectedIndex = RegGetValue("XL2CAD", "AnnoLink", "MulRul", 0)

        ' The default "1" selects create-new on first use.
        Dim LnkAdd As String = RegGetValue("XL2CAD", "AnnoLink", "LinkAdd", "1")

        If LnkAdd = "1" Then
            SngNew.Checked = True
        Else
            SngExi.Checked = True
        End If

        ' When this changes the state, SngBtn_CheckedChanged shows the single panel and refreshes
        ' the fields from Excel.
        SngBtn.Checked = True

    End Sub

    Private Sub MainForm_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        '
        '   ******************************************
        '   * BUG: MOVE TO CENTER OF CURRENT MONITOR *
        '   ******************************************
        '
        ' * FORM LOADS TO PRIMARY SCREEN, NOT CURRENT
        '   SCREEN AS THE EDITOR WINDOW.  THEREFORE
        '   CHECK IF LOADED MONITOR IS ON CURRENT
        '   MONITOR, AND IF NOT, THEN CHANGE ITS
        '   SCREEN.
        '
        If Visible = True Then

            ' A form counts as on-screen only when its whole rectangle fits in one screen's
            ' working area. A form straddling two monitors is therefore also recentred on its
            ' parent.
            Dim IsOnScr As Boolean = False
            For Each Scr As Screen In Screen.AllScreens
                If Scr.WorkingArea.Contains(New Rectangle(Left, Top, Width, Height)) Then
                    IsOnScr = True
                    Exit For
                End If
            Next

            If IsOnScr = False Then CenterToParent()

        End If

    End Sub

    ''' <summary>
    ''' Needs OidLst from MulSel and a rectangular Excel selection. Texts are matched longest first,
    ''' and each cell can be claimed by only one text per click.
    ''' </summary>
    Private Sub MulMak_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MulMak.Click
        '
        '   **********************
        '   * CREATE LINK - MULTI *
        '   **********************
        '
        If OidLst.Count > 0 Then
            '
            '   *********************************
            '   * GET LIST OF CAD STRING VALUES *
            '   *********************************
            '
            Try

                Dim CadStr      As String = ""
                Dim SrtLst      As New List(Of String)

                ' The first transaction only reads the selected entities to build the sort keys.
                Using Tra As Transaction = ActDbs.TransactionManager.StartTransaction

                    ' Position of the entity in OidLst. It travels inside the sort key so the
                    ' entity can still be found after sorting.
                    Dim CurIdx  As Integer = 0

                    For Each CurOid In OidLst

                        Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForRead)

                        If TypeOf CurEnt Is DBText Then
                            Dim CurTxt As DBText = CurEnt
                            CadStr = CurTxt.TextString
                        ElseIf TypeOf CurEnt Is MText Then
                            Dim CurTxt As MText = CurEnt
                            CadStr = CurTxt.Text
                        End If

                        ' The key is the length padded to five digits, the text, and the list
                        ' position, joined by "¦". For example, "AB" at position 3 becomes
                        ' "00002¦AB¦3". The padding makes string order follow length order for
                        ' texts shorter than 100000 characters.
                        SrtLst.Add(Format(CadStr.Length, "00000") & _
                                    "¦" & _
                                    CadStr & _
                                    "¦" & CurIdx.ToString)

                        CurIdx += 1

                    Next

                    Tra.Commit()
                End Using
                '
                '   *****************************
                '   * SORT LIST BY STRING LEGTH *
                '   *****************************
                '
                SrtLst.Sort()
                ' The ascending sort followed by a reverse puts the longest texts first. Example:
                ' with Contains, "PUMP" and "PUMP 12" both match a cell reading "PUMP 12". "PUMP
                ' 12" goes first and claims that cell, and "PUMP" must then find another one.
                SrtLst.Reverse()
                '
                '   **********************************
                '   * GET EXCEL AND ITS CUR SELECT   *
                '   **********************************
                '
                Dim AppXls      As Object = GetObject(, "Excel.Application")
                Dim CurSel      As Object = AppXls.Selection

                ' Sheet coordinates of the selection's top-left cell. The loops below address
                ' cells by adding zero-based offsets to these.
                Dim CelRow      As Integer = CurSel.Row
                Dim CelCol      As Integer = CurSel.Column
                Dim RowCnt      As Integer = CurSel.Rows.Count
                Dim ColCnt      As Integer = CurSel.Columns.Count
                '
                '   *******************************************
                '   * LOOP THROUGH LIST AND UPDATE EACH CELL. *
                '   *******************************************
                '
                ' Cells claimed in this run, so a shorter text cannot take a longer text's cell.
                Dim UsdCel As New List(Of String)
                Using Tra As Transaction = ActDbs.TransactionManager.StartTransaction

                    For Each CurStr As String In SrtLst

                        ' After the split, element 1 holds the text and element 2 holds the OidLst
                        ' position.
                        Dim SpcLst = New List(Of String)(CurStr.Split("¦"c))

                        Dim WrdDat As String = SpcLst(1)
                        Dim WrdOid As ObjectId = OidLst(CInt(SpcLst(2)))

                        Dim CelVal As String = ""
                        Dim FndFnd As Boolean = False

                        Dim CelIdx As Integer
                        Dim ColIdx As Integer

                        ' Scan is row by row from the selection's top-left cell, and the first
                        ' unclaimed cell that satisfies the rule wins. The Exit For below only
                        ' leaves the column loop, so the FndFnd check is what stops the row loop.
                        For RowIdx = 0 To RowCnt - 1

                            For CurCol = 0 To ColCnt - 1

                                ' Cells(row, col).Text is the displayed value, as in
                                ' MainForm_Activated. That text is what the entity receives on a
                                ' match.
                                CelVal = AppXls.Cells(CelRow + RowIdx, CelCol + CurCol).Text

                                Dim RulFnd As Boolean = False

                                ' All four rules compare upper-cased strings, so matching ignores
                                ' case. A rule text that fits none of the cases leaves RulFnd
                                ' False, so nothing is linked.
                                Select Case MulRul.Text
                                    Case "FullMatch"
                                        RulFnd = (CelVal.ToUpper = WrdDat.ToUpper)
                                    Case "Contains"
                                        RulFnd = (CelVal.ToUpper.Contains(WrdDat.ToUpper))
                                    Case "StartsWith"
                                        RulFnd = (CelVal.ToUpper.StartsWith(WrdDat.ToUpper))
                                    Case "EndsWith"
                                        RulFnd = (CelVal.ToUpper.EndsWith(WrdDat.ToUpper))
                                End Select

                                ' Claimed cells are keyed by their offsets within the selection,
                                ' for example "0,2" for the third column of the first row.
                                If RulFnd = True AndAlso Not UsdCel.Contains(RowIdx.ToString & "," & CurCol.ToString) Then
                                    '
                                    '   *********************************************
                                    '   * IF MATCH, SAVE WHERE AND SET FIND TO TRUE *
                                    '   *********************************************
                                    CelIdx = RowIdx
                                    ColIdx = CurCol
                                    FndFnd = True
                                    UsdCel.Add(RowIdx.ToString & "," & CurCol.ToString)
                                    Exit For

                                End If

                            Next

                            If FndFnd = True Then Exit For

                        Next

                        If FndFnd = True Then
                            '
                            '   **************************************************
                            '   * IF FOUND, UPDATE CELL NAME AND NAME TEXT ENTITY *
                            '   * AND ADD XDATA SO LATER WE CAN PULL EXCEL VALUES *
                            '   **************************************************
                            Dim DrfNam As String = "XLTOOL_" & DateTimeKey(Nothing)
                            Dim CadEnt As Entity = WrdOid _
                                                                    .GetObject(OpenMode.ForWrite)

                            ' Range.Name creates a workbook name that refers to this one cell.
                            AppXls.Cells(CelRow + CelIdx, CelCol + ColIdx).Name = DrfNam

                            If TypeOf CadEnt Is DBText Then
                                Dim CadTxt As DBText = CadEnt
                                ' The entity takes the whole cell text, not just the matched part.
                                ' A Contains match of "PUMP" in a cell reading "PUMP 12" turns the
                                ' entity into "PUMP 12".
                                CadTxt.TextString = CelVal
                            ElseIf TypeOf CadEnt Is MText Then
                                Dim MulTxt As MText = CadEnt
                                Dim MulEnt As Entity = MulTxt
                                ' MText is updated through SetText on an Entity reference. The
                                ' following assignment takes back whatever SetText leaves in
                                ' MulEnt.
                                SetText(MulEnt, CelVal)
                                MulTxt = MulEnt
                            End If

                            ' The arrays are parallel: ResBuf holds the group code and ResVal the
                            ' value at the same index. Code 1001 registers the application name,
                            ' and each 1000 entry is a string: the version "3.0", the workbook
                            ' path, the sheet, the range name and the workbook's last-write time.
                            ' The layout is identical to the one SngMak writes.
                            Dim ResBuf As Short()   = New Short(5) {}
                            Dim ResVal As String()  = New String(5) {}

                            ResBuf(0) = 1001
                            ResVal(0) = "DSTP_XLIMPORT"

                            ResBuf(1) = 1000
                            ResVal(1) = "3.0"

                            ResBuf(2) = 1000
                            ResVal(2) = XlsFil.Text

                            ResBuf(3) = 1000
                            ResVal(3) = XlsSht.Text

                            ResBuf(4) = 1000
                            ResVal(4) = DrfNam

                            ResBuf(5) = 1000
                            ' For a path that does not exist, File.GetLastWriteTime returns a
                            ' fixed placeholder time instead of throwing. An unsaved workbook
                            ' therefore still gets a value here.
                            ResVal(5) = _
                                    IO.File.GetLastWriteTime(XlsFil.Text).ToString

                            XdataSet(CadEnt, ResBuf, ResVal)

                        End If

                    Next

                    Tra.Commit()
                End Using

                AppXls = Nothing

            Catch ex As System.Exception
                ' An error stops the remaining texts. An open transaction is then disposed without
                ' Commit, so its drawing edits roll back, but workbook names already added in
                ' Excel stay.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, Text)
            End Try

            ' The redraw runs whether the loop finished or failed.
            Redraw(ActEdt, Nothing, 1)

        Else

            MsgBox("No Objects Selected", MsgBoxStyle.Exclamation, Text)

        End If

    End Sub

    ''' <summary>
    ''' Each click replaces the previous pick. Only TEXT and MTEXT pass the DXF start filter.
    ''' </summary>
    Private Sub MulSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MulSel.Click
        '
        '   *******************************************************************
        '   * MULTI SELECT - FILTER SELECTION BY MTEXT OR TEXT ENTITIES ONLY. *
        '   *******************************************************************
        '
        OidLst.Clear()

        Dim FltLst As New List(Of TypedValue)
        FltLst.Add(New TypedValue(DxfCode.Start, "TEXT,MTEXT"))
        Dim Sfilter As New SelectionFilter(FltLst.ToArray)
        Dim sResult As PromptSelectionResult = ActEdt.GetSelection(Sfilter)

        If sResult.Status = PromptStatus.OK Then
            ' On a cancelled pick the list stays empty after the Clear, and the label shows "(0)
            ' Objects Selected".
            OidLst = New List(Of ObjectId)(sResult.Value.GetObjectIds)
        End If

        MulCnt.Text = "(" & OidLst.Count.ToString & ") Objects Selected"

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
        '
        '   *************
        '   * SHOW HELP *
        '   *************
        '
        ShowHelp(ActEdt, "SecAnnoLink")

    End Sub

    ''' <summary>
    ''' Hides the form while the user picks, then stamps the chosen entity and names the current
    ''' Excel selection. Every path ends by showing the form again.
    ''' </summary>
    Private Sub SngMak_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SngMak.Click
        '
        '   *********************
        '   * CREATE LINK buton *
        '   *********************
        '
        FormHide(ActEdt, Me, False)

        ' TxtOid is the entity that receives the xdata. AttOid is set only when an attribute was
        ' picked, and then receives a second copy of the xdata.
        Dim TxtOid  As ObjectId = ObjectId.Null
        Dim AttOid  As ObjectId = ObjectId.Null

        If SngNew.Checked = True Then
            '
            '   ********************************************
            '   * FOR 'CREATE NEW', FIRST GET PT. LOCATION *
            '   * AND THEN CREATE MTEXT WITH STRINGVALUE.  *
            '   ********************************************
            '
            Dim TxtOpt      As New PromptPointOptions(vbCrLf &
                                                      "DS> Pick Insertion Point:")
            Dim TxtRes      As PromptPointResult = ActEdt.GetPoint(TxtOpt)

            If TxtRes.Status = PromptStatus.OK Then

                Dim InsPnt      As Point3d  = TxtRes.Value
                Dim CurDbs      As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

                Using Tra As Transaction = CurDbs.TransactionManager.StartTransaction

                    ' The new MText goes into ActSpc with a top-left attachment. Its text is the
                    ' cell text captured when the form was last activated.
                    Dim MtxOid As ObjectId = _
                            AddMtext(ActSpc, TxtRes.Value, 0,
                                     AttachmentPoint.TopLeft,
                                     SngTxt.Text)

                    TxtOid = MtxOid

                    Tra.Commit()
                End Using

            End If

        Else
            '
            '   ********************************************************
            '   * FOR 'USE EXISTING', SELECT A NESTED ANNOTATION       *
            '   * OBJECT AND UPDATE ITS TEXT.                          *
            '   ********************************************************
            '
            Dim TxtOpt      As New PromptNestedEntityOptions(vbCrLf &
                                                             "Select Annotation Object:")
            ' A nested pick is required so that an attribute or text inside a block reference can
            ' be chosen. Any other entity type leaves TxtOid Null, so nothing is linked.
            Dim TxtRes      As PromptEntityResult = ActEdt.GetNestedEntity(TxtOpt)

            If TxtRes.Status = PromptStatus.OK Then

                Dim CurOid As ObjectId = TxtRes.ObjectId

                Using Tra As Transaction = ActDbs.TransactionManager.StartTransaction

                    Dim CadEnt As Entity = CurOid.GetObject(OpenMode.ForWrite)

                    ' For an attribute, the text goes on the attribute and the link xdata goes on
                    ' it (the update reads it there) and on its parent block reference (the
                    ' update's selection finds the block by it).
                    If TypeOf CadEnt Is AttributeReference Then
                        Dim AttRef As AttributeReference = CadEnt
                        AttRef.TextString = SngTxt.Text
                        AttOid = CurOid
                        Dim InsREf As BlockReference = ParentInsert(AttRef, OpenMode.ForRead)
                        TxtOid = InsREf.ObjectId
                    ElseIf TypeOf CadEnt Is DBText Then
                        Dim TxtObj As DBText = CadEnt
                        TxtObj.TextString = SngTxt.Text
                        TxtOid = CurOid
                    ElseIf TypeOf CadEnt Is MText Then
                        Dim MulTxt As MText = CadEnt
                        Dim MulEnt As Entity = MulTxt
                        SetText(MulEnt, SngTxt.Text)
                        MulTxt = MulEnt
                        TxtOid = CurOid
                    End If

                    Tra.Commit()
                End Using
            End If
        End If
        '
        '   ****************************************
        '   * IF VALID TEXT ENTITY SELECTED OR     *
        '   * CREATED, THEN PROCEED WITH FORM.     *
        '   * UPDATE ENTITY WITH DRFNAM XDATA.     *
        '   ****************************************
        '
        If TxtOid.IsValid Then

            Dim DrwNam  As String
            Dim AppXls  As Object

            ' The name is built the same way as in MulMak, and the same string is written into the
            ' xdata below.
            DrwNam = "XLTOOL_" & DateTimeKey(Nothing)

            Try
                ' The name is added to the selection Excel has at this moment. That may differ
                ' from the cell shown when the form was activated.
                AppXls = GetObject(, "Excel.Application")
                ' If adding the name fails, no link xdata is written and the dialog is shown again.
                AppXls.Names.Add(DrwNam, AppXls.Selection)
            Catch ex As System.Exception
                AppXls = Nothing
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, Text)
                FormShow(ActEdt, Me, False)
                Exit Sub
            End Try

            AppXls = Nothing

            '
            '   ********************************************
            '   * ADD/UPDATE IMPORTED EXCEL FILE AND SHEET *
            '   * INFORMATION TO THE CAD XREC.             *
            '   ********************************************
            '
            Dim ResBuf As Short()   = New Short(5) {}
            Dim ResVal As String()  = New String(5) {}

            ResBuf(0) = 1001
            ResVal(0) = "DSTP_XLIMPORT"

            ResBuf(1) = 1000
            ResVal(1) = "3.0"

            ResBuf(2) = 1000
            ResVal(2) = XlsFil.Text

            ResBuf(3) = 1000
            ResVal(3) = XlsSht.Text

            ResBuf(4) = 1000
            ResVal(4) = DrwNam

            ResBuf(5) = 1000
            ' Same layout as in MulMak, including the placeholder time when the path does not
            ' exist.
            ResVal(5) = IO.File.GetLastWriteTime(XlsFil.Text).ToString

            Using Tra As Transaction = ActDbs.TransactionManager.StartTransaction

                Dim CadEnt As Entity = TxtOid.GetObject(OpenMode.ForWrite)
                XdataSet(CadEnt, ResBuf, ResVal)
                If AttOid.IsValid Then XdataSet(AttOid.GetObject(OpenMode.ForWrite), ResBuf, ResVal)

                Tra.Commit()
            End Using

            Redraw(ActEdt, Nothing, 1)

        End If

        ' Reached on success and on every cancelled pick. The failure path above shows the form
        ' itself and exits before this line.
        FormShow(ActEdt, Me, False)

    End Sub

    ''' <summary>
    ''' The two mode buttons are kept mutually exclusive by hand. Unchecking MulBtn fires its
    ''' handler, but its If skips the body.
    ''' </summary>
    Private Sub SngBtn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SngBtn.CheckedChanged
        '
        '   ***************************************
        '   * SWITCH BETWEEN SINGLE AND MULTI MODES *
        '   ***************************************
        '
        If SngBtn.Checked = True Then

            MulBtn.Checked = False

            MulFrm.Visible = False
            SngFrm.Visible = True

            SngFrm.Dock = DockStyle.Fill

            ' Refreshes the fields for the newly shown mode: the cell text in single mode, the
            ' size in multi mode.
            MainForm_Activated(Nothing, Nothing)

        End If

    End Sub

    Private Sub MulBtn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MulBtn.CheckedChanged
        '
        '   ***************************************
        '   * SWITCH BETWEEN SINGLE AND MULTI MODES *
        '   ***************************************
        '
        If MulBtn.Checked = True Then

            SngBtn.Checked = False

            SngFrm.Visible = False
            MulFrm.Visible = True

            MulFrm.Dock = DockStyle.Fill

            ' Same refresh as SngBtn_CheckedChanged, but fills the multi-mode size fields.
            MainForm_Activated(Nothing, Nothing)

        End If

    End Sub

End Class
