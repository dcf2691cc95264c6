' Reads the cells selected in a running Excel workbook and creates or updates one drawing layer
' per selected row, setting its on, freeze, lock, color, linetype, lineweight, plot style,
' transparency, plot and description properties. The conditional compilation picks the BricsCAD or
' the AutoCAD API. DisplayInfo runs when the form is shown and when RefLnk is clicked, and copies
' the selection into WrkArr, whose first row holds the column headers. It then offers each header
' as a "[Header]" item in all eleven property controls. Accept_Click then resolves each control
' per row, either as a literal value or as the cell under the matching header, and applies every
' row inside one transaction.
#If BRX_APP Then
Imports Bricscad.ApplicationServices
Imports Polyedit = Bricscad.EditorInput
Imports Bricscad.PlottingServices
Imports Bricscad.Runtime
Imports Bricscad.Windows
Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Plottering
#Else
Imports Autodesk.AutoCAD.ApplicationServices
Imports ACET = Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
#End If

Public Class SecLayerImport
    ''' <summary>
    ''' Grid of cell texts indexed (row, column), with row 0 holding the headers and rows 1 onward
    ''' holding one layer each. It stays Nothing until DisplayInfo reads a valid selection, and a
    ''' rejected selection leaves the previous contents in place.
    ''' </summary>
    Private WrkArr As String(,)
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        'Validation and Process.....
        Dim ColCnt As Integer
        Dim RowCnt As Integer
        Dim strTmp As String = ""
        If WrkArr Is Nothing Then Exit Sub
        ' RowCnt and ColCnt count the header row too, so the data loop below starts at row 1.
        RowCnt = UBound(WrkArr) + 1
        ColCnt = UBound(WrkArr, 2) + 1
        ' A selection of only a header row makes no changes and leaves the form open.
        If UBound(WrkArr) > 0 Then
            ProgressInit(ActEdt(), "Processing:", RowCnt)
            Try
            ' All rows share this one transaction. If an exception escapes, such as a bad RGB byte
            ' or transparency value, the Using block disposes it uncommitted, so no row is
            ' applied, and Me.Close is skipped.
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim acLyrTbl As LayerTable = ActDbs.LayerTableId.GetObject(OpenMode.ForWrite)
                For i = 1 To RowCnt - 1
                    ' Each property is resolved the same way. Text starting with "[" is matched
                    ' against "[" & header & "]", and the cell of the current row under the first
                    ' matching header is used. Any other text is a literal applied to every row.
                    ' When no header matches, the bracketed text itself becomes the layer name.
                    strTmp = LayNam.Text
                    If LayNam.Text.StartsWith("[") Then
                        For j As Short = 0 To ColCnt - 1
                            If "[" & WrkArr(0, j) & "]" = LayNam.Text Then
                                strTmp = WrkArr(i, j)
                                Exit For
                            End If
                        Next
                    End If
                    ' Rows failing this check get no layer and no property changes, but still
                    ' advance the progress bar.
                    If IsValid(strTmp) Then
                        Dim acLyrTblRec As LayerTableRecord
                        Dim NewLayer As ObjectId
                        NewLayer = LayerAdd(ActDbs, strTmp, -1)
                        ' The returned id is opened for write, and every later property in this
                        ' row is set on that record.
                        acLyrTblRec = NewLayer.GetObject(OpenMode.ForWrite)
                        ' String.Equals is ordinal and case-sensitive, so a record whose name
                        ' differs only in letter case is also renamed. The rename goes in two
                        ' steps, passing through a DateTimeKey value.
                        If Not acLyrTblRec.Name.Equals(strTmp) Then
                            acLyrTblRec.Name = DateTimeKey(Nothing)
                            acLyrTblRec.Name = strTmp
                        End If

                        ' Only the literal text is uppercased; a column value is compared as
                        ' written. A cell reading "on" therefore turns the layer off, because only
                        ' exactly "Y" or "ON" leaves it on.
                        strTmp = LayOnn.Text.ToUpper
                        If LayOnn.Text.StartsWith("[") Then
                            For j = 0 To ColCnt - 1
                                If "[" & WrkArr(0, j) & "]" = LayOnn.Text Then
                                    strTmp = WrkArr(i, j)
                                    Exit For
                                End If
                            Next
                        End If
                        acLyrTblRec.IsOff = IIf(strTmp = "Y" Or strTmp = "ON", False, True)

                        strTmp = LayFrz.Text
                        If LayFrz.Text.StartsWith("[") Then
                            For j = 0 To ColCnt - 1
                                If "[" & WrkArr(0, j) & "]" = LayFrz.Text Then
                                    strTmp = WrkArr(i, j)
                                    Exit For
                                End If
                            Next
                        End If
                        ' Any exception from freezing is swallowed, so this row still gets its
                        ' remaining properties and the transaction is not aborted.
                        Try
                            acLyrTblRec.IsFrozen = IIf(strTmp = "Y" Or strTmp = "F", True, False)
                        Catch ex As System.Exception

                        End Try

                        strTmp = LayLok.Text
                        If LayLok.Text.StartsWith("[") Then
                            For j = 0 To ColCnt - 1
                                If "[" & WrkArr(0, j) & "]" = LayLok.Text Then
                                    strTmp = WrkArr(i, j)
                                    Exit For
                                End If
                            Next
                        End If
                        ' Only exactly "Y" or "L" locks the layer; any other value, including an
                        ' empty cell, unlocks it.
                        acLyrTblRec.IsLocked = IIf(strTmp = "Y" Or strTmp = "L", True, False)

                        ' In column mode an empty cell does not end the search, so a later
                        ' duplicate header with a value can supply the color. With no usable cell,
                        ' or no matching header, strTmp stays empty.
                        If LayCol.Text.StartsWith("[") Then
                            strTmp = ""
                            For j = 0 To ColCnt - 1
                                If "[" & WrkArr(0, j) & "]" = LayCol.Text Then
                                    If WrkArr(i, j) <> "" Then
                                        strTmp = WrkArr(i, j)
                                        Exit For
                                    End If
                                End If
                            Next
                        Else
                            strTmp = LayCol.Text
                        End If
                        If IsValid(strTmp) Then
                            ' Without a comma the value is a color name or an ACI number. Names
                            ' map to indexes 1 to 7, and numeric text is converted by
                            ' SupExtStrings.ToInteger. Unrecognized non-numeric text leaves intTmp
                            ' at 0, so index 0 is applied.
                            If Not strTmp.Contains(",") Then
                                Dim intTmp As Integer = 0
                                Select Case strTmp.ToUpper
                                    Case "RED"
                                        intTmp = 1
                                    Case "YELLOW"
                                        intTmp = 2
                                    Case "GREEN"
                                        intTmp = 3
                                    Case "CYAN"
                                        intTmp = 4
                                    Case "BLUE"
                                        intTmp = 5
                                    Case "MAGENTA"
                                        intTmp = 6
                                    Case "WHITE"
                                        intTmp = 7
                                    Case Else
                                        If IsNumeric(strTmp) Then
                                            intTmp = SupExtStrings.ToInteger(strTmp)
                                        End If
                                End Select
                                acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, intTmp)
                            Else
                                ' Comma text is read as red,green,blue. For example, "255,128,0"
                                ' gives RGB(255,128,0). Any count other than three parts leaves
                                ' the color unchanged, and a part that is not a whole number from
                                ' 0 to 255 makes CType throw.
                                Dim ColLst As List(Of String) = New List(Of String)(strTmp.Split(CType(",", Char())))
                                Dim bytRed As Byte
                                Dim bytGrn As Byte
                                Dim bytBlu As Byte
                                If ColLst.Count = 3 Then
                                    bytRed = CType(ColLst.Item(0), Byte)
                                    bytGrn = CType(ColLst.Item(1), Byte)
                                    bytBlu = CType(ColLst.Item(2), Byte)
                                    acLyrTblRec.Color = Color.FromRgb(bytRed, bytGrn, bytBlu)
                                End If
                            End If
                        End If

                        strTmp = LayLtp.Text
                        ' An empty cell exits the search without replacing strTmp, so the
                        ' bracketed header text itself is passed to LtypeAdd.
                        If LayLtp.Text.StartsWith("[") Then
                            For j = 0 To ColCnt - 1
                                If "[" & WrkArr(0, j) & "]" = LayLtp.Text Then
                                    If WrkArr(i, j) <> "" Then strTmp = WrkArr(i, j) Else Exit For
                                    Exit For
                                End If
                            Next
                        End If
                        ' Whatever LtypeAdd returns for the resolved text becomes the layer's
                        ' linetype.
                        acLyrTblRec.LinetypeObjectId = LtypeAdd(ActDbs, strTmp)

                        strTmp = LayLwt.Text
                        ' As with linetype, an empty cell leaves the bracketed header text for
                        ' WeightIndex to convert.
                        If LayLwt.Text.StartsWith("[") Then
                            For j = 0 To ColCnt - 1
                                If "[" & WrkArr(0, j) & "]" = LayLwt.Text Then
                                    If WrkArr(i, j) <> "" Then strTmp = WrkArr(i, j) Else Exit For
                                    Exit For
                                End If
                            Next
                        End If
                        acLyrTblRec.LineWeight = WeightIndex(strTmp)

                        strTmp = LayPst.Text
                        ' In column mode strTmp starts as the bracketed header text. An empty cell
                        ' keeps the search going, so a later duplicate header can supply the name.
                        If LayPst.Text.StartsWith("[") Then
                            For j = 0 To ColCnt - 1
                                If "[" & WrkArr(0, j) & "]" = LayPst.Text Then
                                    If WrkArr(i, j) <> "" Then
                                        strTmp = WrkArr(i, j)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If IsValid(strTmp) Then
                            ' Plot style names are assigned only in a named plot style drawing
                            ' (PlotStyleMode False). Names absent from the dictionary are silently
                            ' ignored.
                            If Not ActDbs.PlotStyleMode Then
                                Dim acPltStlDctn As DictionaryWithDefaultDictionary = ActDbs.PlotStyleNameDictionaryId.GetObject(OpenMode.ForRead)
                                If acPltStlDctn.Contains(strTmp) Then
                                    acLyrTblRec.PlotStyleNameId = acPltStlDctn.GetAt(strTmp)
                                End If
                            End If
                        End If

                        ' A blank literal means 0 percent. In column mode an empty or invalid cell
                        ' also becomes "0", so that row is made opaque.
                        strTmp = IIf(IsValid(LayTrn.Text), LayTrn.Text, "0")
                        If LayTrn.Text.StartsWith("[") Then
                            For j = 0 To ColCnt - 1
                                If "[" & WrkArr(0, j) & "]" = LayTrn.Text Then
                                    If IsValid(WrkArr(i, j)) Then
                                        strTmp = WrkArr(i, j)
                                    Else
                                        strTmp = "0"
                                    End If
                                    Exit For
                                End If
                            Next
                        End If
                        If IsValid(strTmp) Then
                            Dim bytAlp As Byte
                            ' The value is a percentage converted to an alpha byte as (1 - p/100)
                            ' * 255, rounded to even. For example, 0 gives 255 (opaque), 50 gives
                            ' 127.5, rounded to 128, and 100 gives 0. Values outside 0 to 100,
                            ' such as 101, which gives -3, make CByte throw and abort the import.
                            bytAlp = CByte(Math.Round((1 - (ToSingle(strTmp) / 100)) * 255))
                            acLyrTblRec.Transparency = New Transparency(bytAlp)
                        End If

                        ' A literal in LayPlt has no effect, so every layer is plottable unless a
                        ' column is chosen.
                        strTmp = "Y"
                        If LayPlt.Text.StartsWith("[") Then
                            For j = 0 To ColCnt - 1
                                If "[" & WrkArr(0, j) & "]" = LayPlt.Text Then
                                    strTmp = WrkArr(i, j)
                                    Exit For
                                End If
                            Next
                        End If
                        ' In column mode, "Y", "P" or an empty cell makes the layer plottable; any
                        ' other value turns plotting off.
                        acLyrTblRec.IsPlottable = IIf(strTmp = "Y" Or strTmp = "P" Or strTmp = "", True, False)

                        ' When a bracketed header matches no column, the description is left as it
                        ' was. Literal text, even empty, overwrites every row's description.
                        If LayDes.Text.StartsWith("[") Then
                            For j = 0 To ColCnt - 1
                                If "[" & WrkArr(0, j) & "]" = LayDes.Text Then
                                    If WrkArr(i, j) <> "" Then
                                        acLyrTblRec.Description = WrkArr(i, j)
                                    Else
                                        acLyrTblRec.Description = ""
                                    End If
                                    Exit For
                                End If
                            Next
                        Else
                            acLyrTblRec.Description = LayDes.Text
                        End If
                    End If
                    ProgressBump(ActEdt)
                Next
                ' The single commit happens only after every row has been processed.
                ActTrn.Commit()
            End Using
            Finally
                ProgressStop(ActEdt)
            End Try
            ' The form closes only after a successful commit.
            Me.Close()
        End If
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me)
        ' KeyPreview lets the form's KeyDown see Escape before the focused control does.
        Me.KeyPreview = True
    End Sub
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The workbook is read only once the form is visible, so its message boxes appear over the
        ' dialog.
        DisplayInfo()
    End Sub
    ''' <summary>
    ''' If no single screen's working area fully contains the form, the form is recentred on its
    ''' parent. This covers a form that straddles two monitors or lies outside them all.
    ''' </summary>
    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Not Me.Visible Then Exit Sub
        Dim OnScreen As Boolean = False
        For Each Scr As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
            If Scr.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then OnScreen = True : Exit For
        Next
        If Not OnScreen Then Me.CenterToParent()
    End Sub
    Private Sub RefLnk_Click(sender As Object, e As EventArgs) Handles RefLnk.Click
        DisplayInfo()
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, "SecLayerImport")
    End Sub
    ''' <summary>
    ''' Excel is reached through late binding on the running instance, and nothing is read unless an
    ''' EXCEL process exists. A whole-sheet selection or a single cell is rejected with a message.
    ''' Only an accepted selection replaces WrkArr, and the control lists below are rebuilt from
    ''' whatever WrkArr holds.
    ''' </summary>
    Private Sub DisplayInfo()
        If Process.GetProcessesByName("EXCEL").Length > 0 Then
            Cursor = Cursors.WaitCursor : DoEvents()
            Dim objEx As Object, objSh As Object, objSl As Object
            objEx = GetObject(, "Excel.Application")
            If objEx.ActiveWorkbook Is Nothing Then
                MsgBox("No Microsoft Excel workbook is open." & vbCrLf &
                       "Open a spreadsheet file, then choose the checkmark button to try again.", vbExclamation)
            ElseIf Int(Val(objEx.Version)) >= 9 Then
                objSh = objEx.ActiveSheet
                objSl = objEx.Selection
                ProcFile.Text = objEx.ActiveWorkbook.FullName
                ProcSheet.Text = objEx.ActiveWorkbook.ActiveSheet.Name
                TotRows.Text = objSl.Rows.Count
                TotCols.Text = objSl.Columns.Count
                ' Compares against the whole-sheet size of the active sheet's grid.
                If TotRows.Text = CStr(objSh.Rows.Count) And TotCols.Text = CStr(objSh.Columns.Count) Then
                    MsgBox("Notice: Entire sheet is selected!  Select only the portion" & vbCrLf &
                           "of the sheet containing data you wish to process," & vbCrLf &
                           "then choose the checkmark button to try again.")
                Else
                    If TotRows.Text = "1" And TotCols.Text = "1" Then
                        MsgBox("Notice: Only one cell is selected!  Select all of the rows" & vbCrLf &
                               "of the sheet containing data you wish to process," & vbCrLf &
                               "then choose the checkmark button to try again.")
                    Else
                        Dim rngSel As Object, vntCel As Object, i As Integer, j As Integer, RowCnt As Integer, ColCnt As Integer
                        RowCnt = objSl.Rows.Count
                        ColCnt = objSl.Columns.Count
                        ' The grid takes the selection's exact size, and its first selected row is
                        ' treated as the header row.
                        ReDim WrkArr(RowCnt - 1, ColCnt - 1)
                        ProgressInit(ActEdt(), "Evaluating:", RowCnt)
                        For i = 0 To RowCnt - 1
                            For j = 0 To ColCnt - 1
                                rngSel = objSl
                                ' Indexing a Range is 1-based and relative to the selection's
                                ' top-left cell, hence the +1 offsets.
                                vntCel = rngSel(i + 1, j + 1)
                                ' The cell's Text is its displayed, formatted string, so values
                                ' such as percentages arrive as shown in the sheet.
                                WrkArr(i, j) = vntCel.Text
                            Next
                            ProgressBump(ActEdt)
                        Next
                        ProgressStop(ActEdt)
                        objEx = Nothing
                    End If
                End If
            Else
                MsgBox("Microsoft Excel Version is not supported" & vbCrLf & "This application requires Excel 2000 or higher.", vbCritical)
            End If
            Cursor = Cursors.Default : DoEvents()
        Else
            MsgBox("Microsoft Excel file does not appear to be running." & vbCrLf &
                   "Launch Excel and open a spreadsheet file.  Then" & vbCrLf &
                   "return to AutoCAD and choose the 'Check' button" & vbCrLf &
                   "in the upper left corner of the dialog.", vbExclamation)
        End If
        If Not WrkArr Is Nothing Then
            LayNam.Items.Clear()
            LayOnn.Items.Clear()
            LayFrz.Items.Clear()
            LayLok.Items.Clear()
            LayCol.Items.Clear()
            LayLtp.Items.Clear()
            LayLwt.Items.Clear()
            LayPst.Items.Clear()
            LayTrn.Items.Clear()
            LayPlt.Items.Clear()
            LayDes.Items.Clear()

            Dim colLst As List(Of String)
            colLst = New List(Of String)
            ' Header names come only from row 0 of the grid.
            For k As Integer = 0 To UBound(WrkArr, 2)
                colLst.Add(WrkArr(0, k))
            Next
            If Not colLst Is Nothing Then
                For Each itmStr As String In colLst
                    LayNam.Items.Add("[" & itmStr & "]")
                    ' Every header is offered in every list. A control is preselected when the
                    ' header matches its keyword, and a later matching header overrides an earlier
                    ' one. For example, "Linetype" contains "TYPE". The "ON" test skips headers
                    ' starting with DESC so that "Description" is not picked for on/off. Plot
                    ' needs an exact "PLOT", so "PlotStyle" is not picked for it.
                    If itmStr.ToUpper.Contains("NAME") Then LayNam.Text = "[" & itmStr & "]"
                    LayOnn.Items.Add("[" & itmStr & "]")
                    If itmStr.ToUpper.Contains("ON") AndAlso Not itmStr.ToUpper.StartsWith("DESC") Then LayOnn.Text = "[" & itmStr & "]"
                    LayFrz.Items.Add("[" & itmStr & "]")
                    If itmStr.ToUpper.Contains("FREEZE") Then LayFrz.Text = "[" & itmStr & "]"
                    LayLok.Items.Add("[" & itmStr & "]")
                    If itmStr.ToUpper.Contains("LOCK") Then LayLok.Text = "[" & itmStr & "]"
                    LayCol.Items.Add("[" & itmStr & "]")
                    If itmStr.ToUpper.Contains("COLOR") Then LayCol.Text = "[" & itmStr & "]"
                    LayLtp.Items.Add("[" & itmStr & "]")
                    If itmStr.ToUpper.Contains("TYPE") Then LayLtp.Text = "[" & itmStr & "]"
                    LayLwt.Items.Add("[" & itmStr & "]")
                    If itmStr.ToUpper.Contains("WEIGHT") Then LayLwt.Text = "[" & itmStr & "]"
                    LayPst.Items.Add("[" & itmStr & "]")
                    If itmStr.ToUpper.Contains("PLOTSTYLE") Then LayPst.Text = "[" & itmStr & "]"
                    LayTrn.Items.Add("[" & itmStr & "]")
                    If itmStr.ToUpper.StartsWith("TRANS") Then LayTrn.Text = "[" & itmStr & "]"
                    LayPlt.Items.Add("[" & itmStr & "]")
                    If itmStr.ToUpper = "PLOT" Then LayPlt.Text = "[" & itmStr & "]"
                    LayDes.Items.Add("[" & itmStr & "]")
                    If itmStr.ToUpper.Contains("DESC") Then LayDes.Text = "[" & itmStr & "]"
                Next
            End If
            ' When no header matched, these literal defaults apply to every row. Layers are then
            ' turned on, get the Continuous linetype and the Default lineweight.
            LayOnn.Text = IIf(LayOnn.Text = "", "ON", LayOnn.Text)
            LayLtp.Text = IIf(LayLtp.Text = "", "Continuous", LayLtp.Text)
            LayLwt.Text = IIf(LayLwt.Text = "", "Default", LayLwt.Text)
        End If
    End Sub
End Class
