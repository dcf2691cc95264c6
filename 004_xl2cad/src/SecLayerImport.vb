' Reads the selected range from a running Excel instance into a grid of strings whose first row
' holds column headers, then creates or updates one AutoCAD layer for each remaining row.
' DisplayInfo fills WrkArr and loads every property combo box with "[header]" entries,
' preselecting one entry by keyword. For each row, Accept_Click then resolves each combo either as
' literal text or as the cell under the bracketed header. WrkArr is the only state shared between
' the two, so Accept does nothing until a read has succeeded, and a later refresh replaces it. All
' layer changes from one Accept go through a single transaction that is committed after the last
' row.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Win32

Partial Public Class SecLayerImport
    ''' <summary>
    ''' Cells copied from the Excel selection as displayed text, indexed (row, column) from 0. Row 0
    ''' is the header row that bracketed combo entries are matched against; rows 1 and up each
    ''' describe a layer. Stays Nothing until a read succeeds.
    ''' </summary>
    Dim WrkArr(,) As String

    ' Class that implements the form
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub


    ''' <summary>
    ''' Walks rows 1 to iMax-1, so a selection of a header plus N rows yields N layers. For each
    ''' property, combo text such as "[Color]" is matched against row 0 and replaced by that row's
    ''' cell; any other text is used as a literal for every row.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If WrkArr Is Nothing Then Exit Sub
        Dim str As String = ""
        Dim iMax As Integer = UBound(WrkArr) + 1
        Dim kMax As Integer = UBound(WrkArr, 2) + 1
        ' Needs at least one data row beyond the headers; with only a header row nothing is
        ' written and the form stays open.
        If UBound(WrkArr) > 0 Then
            ActEdt.ProgressInit("Processing:", iMax)
            ' One transaction covers every row; if any step throws before Commit, disposing it
            ' discards all the layer changes from this run.
            Using Curent As Transaction = ActDbs.TransactionManager.StartTransaction()

                Dim LtbId As ObjectId = ActDbs.LayerTableId
                Dim Ltb As LayerTable = LtbId.GetObject(OpenMode.ForWrite)

                For i As Integer = 1 To iMax - 1
                    'process the (name or the name override)
                    Dim LayerNameString As String = LayNam.Text
                    ' If no header matches the bracketed text, the bracketed text itself stays as
                    ' the layer name.
                    If LayNam.Text.StartsWith("[") Then
                        For k As Short = 0 To kMax - 1
                            If "[" & WrkArr(0, k) & "]" = LayNam.Text Then
                                LayerNameString = WrkArr(i, k)
                                Exit For
                            End If
                        Next
                    End If

                    ' Rows whose name fails IsValid are skipped, but they still advance the
                    ' progress bar below.
                    If LayerNameString.IsValid Then

                        Dim LtrId As ObjectId = ActDbs.LayerAdd(LayerNameString, -1)
                        Dim LtbRcd As LayerTableRecord = LtrId.GetObject(OpenMode.ForWrite)
                        ' String.Equals is case-sensitive, so this also runs when the names differ
                        ' only in case, e.g. an existing "walls" for a requested "Walls"; the
                        ' record passes through an interim DateTimeKey name before taking the
                        ' exact requested spelling.
                        If LtbRcd.Name.Equals(LayerNameString) = False _
                        Then
                            LtbRcd.Name = DateTimeKey(Nothing)
                            LtbRcd.Name = LayerNameString
                        End If

                        ' Only the literal text is uppercased; cell values are compared as they
                        ' stand, so a cell holding "on" turns the layer off.
                        str = LayOnn.Text.ToUpper
                        If LayOnn.Text.StartsWith("[") Then
                            For k As Integer = 0 To kMax - 1
                                If "[" & WrkArr(0, k) & "]" = LayOnn.Text Then
                                    str = WrkArr(i, k)
                                    Exit For
                                End If
                            Next
                        End If
                        ' Only "Y" or "ON" leave the layer on; any other value, including an empty
                        ' cell, turns it off.
                        LtbRcd.IsOff = IIf(str = "Y" Or str = "ON", False, True)

                        str = LayFrz.Text
                        If LayFrz.Text.StartsWith("[") Then
                            For k As Integer = 0 To kMax - 1
                                If "[" & WrkArr(0, k) & "]" = LayFrz.Text Then
                                    str = WrkArr(i, k)
                                    Exit For
                                End If
                            Next
                        End If
                        ' Setting IsFrozen can throw; the error is swallowed so the row carries on
                        ' with its freeze state unchanged. "Y" or "F" freezes the layer; anything
                        ' else thaws it.
                        Try
                            LtbRcd.IsFrozen = IIf(str = "Y" Or str = "F", True, False)
                        Catch ex As System.Exception
                            'do nothing
                        End Try
                        str = LayLok.Text
                        If LayLok.Text.StartsWith("[") Then
                            For k As Integer = 0 To kMax - 1
                                If "[" & WrkArr(0, k) & "]" = LayLok.Text Then
                                    str = WrkArr(i, k)
                                    Exit For
                                End If
                            Next
                        End If
                        ' "Y" or "L" locks the layer; anything else, including an empty cell,
                        ' unlocks it.
                        LtbRcd.IsLocked = IIf(str = "Y" Or str = "L", True, False)

                        str = ""
                        ' An empty cell does not end the search, so str stays empty for a blank
                        ' cell and the color step below is skipped, leaving the layer's color as
                        ' it is.
                        If LayCol.Text.StartsWith("[") Then
                            For k As Integer = 0 To kMax - 1
                                If "[" & WrkArr(0, k) & "]" = LayCol.Text Then
                                    If WrkArr(i, k) <> "" Then
                                        str = WrkArr(i, k)
                                        Exit For
                                    End If
                                End If
                            Next
                        Else : str = LayCol.Text
                        End If

                        ' Handle entry of color name or AutoCAD color index.
                        ' It also handles true color specification. 
                        If str.IsValid Then

                            If Not str.Contains(",") Then
                                'its not raw rgb -
                                Dim ColorIndex As Integer = 0
                                ' Color names map to ACI 1 to 7, e.g. "blue" gives 5; numeric text
                                ' such as "30" is used directly as the index, and any other text
                                ' leaves ColorIndex at 0.
                                Select Case str.ToUpper
                                    Case "RED" : ColorIndex = 1
                                    Case "YELLOW" : ColorIndex = 2
                                    Case "GREEN" : ColorIndex = 3
                                    Case "CYAN" : ColorIndex = 4
                                    Case "BLUE" : ColorIndex = 5
                                    Case "MAGENTA" : ColorIndex = 6
                                    Case "WHITE" : ColorIndex = 7
                                    Case Else
                                        ' If the value is numeric, assume the user knows the color index.
                                        If IsNumeric(str) Then ColorIndex = str.ToInteger
                                End Select
                                LtbRcd.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, CType(ColorIndex, Short))

                            Else
                                ' Text with commas is read as red,green,blue, e.g. "255,128,0";
                                ' each part converts implicitly to Byte, and a list with other
                                ' than three parts leaves the color unchanged.
                                Dim RgbValGuess As New List(Of String)(str.Split(","c))
                                If RgbValGuess.Count = 3 Then
                                    Dim RedVal As Byte = RgbValGuess(0)
                                    Dim GreVal As Byte = RgbValGuess(1)
                                    Dim BluVal As Byte = RgbValGuess(2)
                                    LtbRcd.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(RedVal, GreVal, BluVal)
                                End If
                            End If
                        End If

                        str = LayLtp.Text
                        ' An empty cell ends the search and keeps str as the combo text itself,
                        ' not a cell value; the same holds for lineweight below.
                        If LayLtp.Text.StartsWith("[") Then
                            For k As Integer = 0 To kMax - 1
                                If "[" & WrkArr(0, k) & "]" = LayLtp.Text Then
                                    If WrkArr(i, k) = "" Then Exit For
                                    str = WrkArr(i, k) : Exit For
                                End If
                            Next
                        End If
                        LtbRcd.LinetypeObjectId = ActDbs.LtypeAdd(str)

                        str = LayLwt.Text
                        If LayLwt.Text.StartsWith("[") Then
                            For k As Integer = 0 To kMax - 1
                                If "[" & WrkArr(0, k) & "]" = LayLwt.Text Then
                                    If WrkArr(i, k) = "" Then Exit For
                                    str = WrkArr(i, k) : Exit For
                                End If
                            Next


                        End If

                        ' The result WeightIndex gives for the text, such as the "Default" set by
                        ' DisplayInfo, is cast directly to the LineWeight enum.
                        LtbRcd.LineWeight = CType(WeightIndex(str), LineWeight)

                        str = LayPst.Text
                        If LayPst.Text.StartsWith("[") Then
                            For k As Integer = 0 To kMax - 1
                                If "[" & WrkArr(0, k) & "]" = LayPst.Text Then
                                    If WrkArr(i, k) <> "" Then
                                        str = WrkArr(i, k)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        ' A plot style is attached only when the database's PlotStyleMode is False
                        ' and its plot style name dictionary already holds the name; unknown names
                        ' are ignored, not created.
                        If str.IsValid Then
                            If ActDbs.PlotStyleMode = False Then
                                Dim PlsId As ObjectId = ActDbs.PlotStyleNameDictionaryId
                                Dim PlsDic As DictionaryWithDefaultDictionary = PlsId.GetObject(OpenMode.ForRead)
                                If PlsDic.Contains(str) Then
                                    LtbRcd.PlotStyleNameId = PlsDic.GetAt(str)
                                End If
                            End If
                        End If

                        ' An empty literal becomes "0", and an empty mapped cell is also forced to
                        ' "0".
                        str = IIf(LayTrn.Text.IsValid, LayTrn.Text, "0")
                        If LayTrn.Text.StartsWith("[") Then
                            For k As Integer = 0 To kMax - 1
                                If "[" & WrkArr(0, k) & "]" = LayTrn.Text Then
                                    If WrkArr(i, k).IsValid = True Then
                                        str = WrkArr(i, k)
                                        Exit For
                                    Else : str = "0" : Exit For
                                    End If
                                End If
                            Next
                        End If

                        If str.IsValid Then
                            ' Turns a transparency percentage into an alpha byte: 0 gives 255, 100
                            ' gives 0, and 50 gives (1-0.5)*255 = 127.5, which CByte rounds to
                            ' 128.
                            Dim val As Byte = CByte((1.0 - str.ToSingle / 100.0F) * 255)
                            LtbRcd.Transparency = New Autodesk.AutoCAD.Colors.Transparency(val)

                        End If

                        ' Only a mapped column changes plot status; a literal typed into LayPlt is
                        ' ignored, and str stays "Y".
                        str = "Y"
                        If LayPlt.Text.StartsWith("[") Then
                            For k As Integer = 0 To kMax - 1
                                If "[" & WrkArr(0, k) & "]" = LayPlt.Text Then
                                    str = WrkArr(i, k)
                                    Exit For
                                End If
                            Next
                        End If
                        ' "Y", "P" or an empty cell keep the layer plottable; any other value
                        ' makes it non-plottable.
                        LtbRcd.IsPlottable = IIf(str = "Y" Or str = "P" Or str = "", True, False)

                        ' A mapped empty cell clears the description, and a literal is applied to
                        ' every row.
                        If LayDes.Text.StartsWith("[") Then
                            For k As Integer = 0 To kMax - 1
                                If "[" & WrkArr(0, k) & "]" = LayDes.Text Then
                                    If WrkArr(i, k) <> "" Then
                                        LtbRcd.Description = WrkArr(i, k)
                                        Exit For
                                    Else
                                        LtbRcd.Description = ""
                                        Exit For
                                    End If
                                End If
                            Next
                        Else : LtbRcd.Description = LayDes.Text
                        End If

                    End If
                    ' Called once per data row, so it runs iMax-1 times against the iMax count
                    ' passed to ProgressInit.
                    ActEdt.ProgressBump()
                Next
                Curent.Commit()
            End Using
            ActEdt.ProgressStop()
            ' The form closes only after the commit succeeds.
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reaches Escape even when a child control has focus, because Load sets KeyPreview.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If ActEdt.DarkTheme = True Then
            SetDark(Me)

        End If

        Me.KeyPreview = True
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Reads Excel as soon as the form is first displayed.
        DisplayInfo()
    End Sub

    ''' <summary>
    ''' If the form's full rectangle fits inside no screen's working area, for instance a position
    ''' that falls off every monitor, the form is re-centred on its parent.
    ''' </summary>
    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible = True Then
            Dim foundSafeScreen As Boolean = False
            For Each screen As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
                If screen.WorkingArea.Contains(New System.Drawing.Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
                    foundSafeScreen = True
                    Exit For
                End If
            Next
            If foundSafeScreen = False Then
                Me.CenterToParent()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-reads the current Excel selection, replacing WrkArr and rebuilding every combo list.
    ''' </summary>
    Private Sub RefLnk_Click(sender As Object, e As EventArgs) Handles RefLnk.Click
        DisplayInfo()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ActEdt.ShowHelp("SecLayerImport")
    End Sub

    ''' <summary>
    ''' Requires a running EXCEL process, attaches to it through late-bound GetObject, and validates
    ''' the selection before copying it. A selection of the whole sheet or of a single cell is
    ''' rejected with a message and leaves WrkArr as it was. The combo lists are rebuilt afterwards
    ''' even when this call fails, as long as an earlier read filled WrkArr.
    ''' </summary>
    Private Sub DisplayInfo()
        If Process.GetProcessesByName("EXCEL").Length > 0 Then
            'Handle running version or launch
            Cursor = Cursors.WaitCursor
            DoEvents()
            'Connect to an instance of the Excel application
            Dim APP2 As Object : APP2 = GetObject(, "Excel.Application")
            'Make sure a workbook is open
            If APP2.ActiveWorkbook Is Nothing Then
                MsgBox("No Microsoft Excel workbook is open." _
                         & vbCrLf & "Open a spreadsheet file, then choose the checkmark button to try again.", vbExclamation)
            'Make sure we are communicating with XL 2000 or above
            ElseIf Int(Val(APP2.Version)) >= 9 Then
                'Get a reference to the active worksheet
                Dim Prp2 As Object : Prp2 = APP2.ActiveSheet
                'Find the selected range
                Dim Sel2 As Object : Sel2 = APP2.Selection
                'Update form display
                ProcFile.Text = APP2.ActiveWorkbook.FullName
                ProcSheet.Text = APP2.ActiveWorkbook.ActiveSheet.Name
                TotRows.Text = Sel2.Rows.Count
                TotCols.Text = Sel2.Columns.Count
                'Check to see if entire sheet is selected
                If TotRows.Text = CStr(Prp2.Rows.Count) And TotCols.Text = CStr(Prp2.Columns.Count) Then
                    'Tell user to select only the data
                    MsgBox("Notice: Entire sheet is selected!  Select only the portion" _
                                & vbCrLf & "of the sheet containing data you wish to process," _
                                & vbCrLf & "then choose the checkmark button to try again.")
                    'Alert user they only selected one cell
                ElseIf TotRows.Text = "1" And TotCols.Text = "1" Then
                    MsgBox("Notice: Only one cell is selected!  Select all of the rows" _
                                & vbCrLf & "of the sheet containing data you wish to process," _
                                & vbCrLf & "then choose the checkmark button to try again.")
                Else
                    Dim iMax As Integer = Sel2.Rows.Count
                    Dim kMax As Integer = Sel2.Columns.Count

                    ' Sized to the selection, so the first selected row lands in row 0, which
                    ' Accept treats as headers.
                    ReDim WrkArr(iMax - 1, kMax - 1)

                    'Display progress
                    ActEdt.ProgressInit("Evaluating:", iMax)

                    For i As Integer = 0 To iMax - 1
                        For k As Integer = 0 To kMax - 1
                            ' Excel ranges index from 1, hence the +1 offsets; .Text takes each
                            ' cell's displayed text, so formatted numbers arrive exactly as shown.
                            Dim c As Object = Sel2(i + 1, k + 1)
                            WrkArr(i, k) = c.Text
                        Next
                        ActEdt.ProgressBump()
                    Next
                    ActEdt.ProgressStop()
                    'release excel resources
                    APP2 = Nothing

                End If
            Else
                MsgBox("Microsoft Excel Version is not supported" _
                         & vbCrLf & "This application requires Excel 2000 or higher.", vbCritical)
            End If
            Cursor = Cursors.Default 'added restore default cursor
            DoEvents()
        Else
            MsgBox("Microsoft Excel file does not appear to be running." _
                     & vbCrLf & "Launch Excel and open a spreadsheet file.  Then" _
                     & vbCrLf & "return to AutoCAD and choose the 'Check' button" _
                     & vbCrLf & "in the upper left corner of the dialog.", _
                     vbExclamation)
        End If

        ' Rebuilds the lists from whatever WrkArr holds, including data from an earlier successful
        ' read.
        If WrkArr IsNot Nothing = True Then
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

            Dim StrLst As New List(Of String)
            ' Only row 0 feeds the lists, and every header is offered in every combo as
            ' "[header]".
            For jAsq As Integer = 0 To UBound(WrkArr, 2)
                StrLst.Add(WrkArr(0, jAsq))
            Next
            If StrLst IsNot Nothing Then
                For Each oStr As String In StrLst
                    LayNam.Items.Add("[" & oStr & "]")
                    ' Headers are matched by upper-case keyword, and a later match overwrites an
                    ' earlier one, so the rightmost matching column ends up preselected.
                    If oStr.ToUpper.Contains("NAME") = True Then
                        LayNam.Text = "[" & oStr & "]"
                    End If
                    LayOnn.Items.Add("[" & oStr & "]")
                    ' Headers beginning with DESC are excluded here because "DESCRIPTION" also
                    ' contains "ON".
                    If oStr.ToUpper.Contains("ON") = True AndAlso oStr.ToUpper.StartsWith("DESC") = False Then
                        LayOnn.Text = "[" & oStr & "]"
                    End If
                    LayFrz.Items.Add("[" & oStr & "]")
                    If oStr.ToUpper.Contains("FREEZE") = True Then
                        LayFrz.Text = "[" & oStr & "]"
                    End If
                    LayLok.Items.Add("[" & oStr & "]")
                    If oStr.ToUpper.Contains("LOCK") = True Then
                        LayLok.Text = "[" & oStr & "]"
                    End If
                    LayCol.Items.Add("[" & oStr & "]")
                    If oStr.ToUpper.Contains("COLOR") = True Then
                        LayCol.Text = "[" & oStr & "]"
                    End If
                    LayLtp.Items.Add("[" & oStr & "]")
                    ' Any header containing TYPE matches, e.g. "LINETYPE".
                    If oStr.ToUpper.Contains("TYPE") = True Then
                        LayLtp.Text = "[" & oStr & "]"
                    End If
                    LayLwt.Items.Add("[" & oStr & "]")
                    If oStr.ToUpper.Contains("WEIGHT") = True Then
                        LayLwt.Text = "[" & oStr & "]"
                    End If
                    LayPst.Items.Add("[" & oStr & "]")
                    If oStr.ToUpper.Contains("PLOTSTYLE") = True Then
                        LayPst.Text = "[" & oStr & "]"
                    End If
                    LayTrn.Items.Add("[" & oStr & "]")
                    ' Transparency needs TRANS as a prefix.
                    If oStr.ToUpper.StartsWith("TRANS") = True Then
                        LayTrn.Text = "[" & oStr & "]"
                    End If
                    LayPlt.Items.Add("[" & oStr & "]")
                    ' PLOT must be the whole header, so a "PLOTSTYLE" column does not also claim
                    ' the plot combo.
                    If oStr.ToUpper = "PLOT" Then
                        LayPlt.Text = "[" & oStr & "]"
                    End If
                    LayDes.Items.Add("[" & oStr & "]")
                    If oStr.ToUpper.Contains("DESC") = True Then
                        LayDes.Text = "[" & oStr & "]"
                    End If
                Next
            End If
            ' Combos left without a match fall back to literal defaults applied to every row: ON,
            ' the Continuous linetype and the Default lineweight.
            LayOnn.Text = IIf(LayOnn.Text = "", "ON", LayOnn.Text)
            LayLtp.Text = IIf(LayLtp.Text = "", "Continuous", LayLtp.Text)
            LayLwt.Text = IIf(LayLwt.Text = "", "Default", LayLwt.Text)

        End If

    End Sub

End Class
