' Reads the current Excel selection into a grid of cell texts and inserts one block reference per
' data row into the drawing, taking each insert parameter from a typed value or from a spreadsheet
' column. The load handler captures the drawing's block and layer names, the shown handler and the
' refresh link call DisplayInfo to read Excel and fill the parameter boxes, and Accept_Click walks
' the grid. Row 0 of WrkArr is always treated as column headers, and a box chooses a column when
' its text is exactly "[" & header & "]".
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Public Class SecBlokPlace
  Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
    Dim WrkCol, WrkRow As Integer
    Dim WrkDblPosX, WrkDblPosY, WrkDblPosZ, WrkDblRot, WrkSclNum As Double
    Dim WrkBlkNam As String
    Dim WrkBlkCol As Integer
    Dim WrkBlkLay As String
    Dim WrkAttLst As List(Of String)
    Dim WrkAttDct As Dictionary(Of String, String)
    Dim WrkBlkPos As Point3d
    'PROCESS SELECT
    ' - get parameter settings from selected block
    ' - loop through spreadheet rows
    '   - place block with parameters or ByLayer
    If WrkArr IsNot Nothing AndAlso WrkArr.GetUpperBound(0) > 0 Then 'Data (beyond headers) has been found in spreadsheet
      Dim UB0, UB1 As Integer                        'upper bound for data array
      UB1 = UBound(WrkArr, 1)
      UB0 = UBound(WrkArr, 2)
      Using tx As Transaction = ActDbs.TransactionManager.StartTransaction
        ' Row 0 holds headers, so placement starts at row 1.
        For WrkRow = 1 To UBound(WrkArr, 1)
          ' All values are reset from the boxes on each row, so a value read from one row's cell
          ' never carries into the next row.
          WrkBlkNam = BlkNam.Text                                   'write to buffer
          WrkDblPosX = SupExtStrings.ToDouble(BlkHor.Text)          'write to buffer
          WrkDblPosY = SupExtStrings.ToDouble(BlkVer.Text)          'write to buffer
          WrkDblPosZ = SupExtStrings.ToDouble(BlkElv.Text)          'write to buffer
          WrkSclNum = SupExtStrings.ToDouble(BlkScl.Text)           'write to buffer
          WrkDblRot = SupGenDouble.ToRadians(SupExtStrings.ToDouble(BlkRot.Text))
          WrkBlkLay = BlkLay.Text                                   'write to buffer
          ' A typed colour (name or index) is converted as a column's colour is.
          WrkBlkCol = SupExtColorAcd.String2Index(BlkCol.Text)     'write to buffer
          ' The header match is case-sensitive and exact; if no header matches, WrkBlkNam keeps
          ' the bracketed box text.
          If BlkNam.Text.StartsWith("[") Then                   'need to look for block name in spreadsheet
            For WrkCol = 0 To UB0
              If "[" & WrkArr(0, WrkCol) & "]" = BlkNam.Text Then
                WrkBlkNam = WrkArr(WrkRow, WrkCol)
                Exit For
              End If
            Next
          End If
          ' An empty block-name cell skips the row.
          If WrkBlkNam <> "" Then                               'need verify block name was actually found in spreadsheet
            Dim WrkBlkRec As Teigha.DatabaseServices.BlockTableRecord
            Dim WrkIns As Teigha.DatabaseServices.BlockReference
            ' Only names present in BlkLst, captured when the form loaded, are inserted; other
            ' rows are passed over without a message.
            If BlkLst.Contains(WrkBlkNam) Then
              If BlkHor.Text.StartsWith("[") Then                   'need to look for horizontal positioning value in spreadsheet
                For WrkCol = 0 To UB0
                  If "[" & WrkArr(0, WrkCol) & "]" = BlkHor.Text Then
                    ' An empty X cell leaves the value computed from BlkHor.Text at the top of the
                    ' row; Y and Z below do the same.
                    If WrkArr(WrkRow, WrkCol) = "" Then Exit For
                    WrkDblPosX = SupExtStrings.ToDouble(WrkArr(WrkRow, WrkCol))
                    Exit For
                  End If
                Next
              End If
              If BlkVer.Text.StartsWith("[") Then                   'need to look for vertical positioning value in spreadsheet
                For WrkCol = 0 To UB0
                  If "[" & WrkArr(0, WrkCol) & "]" = BlkVer.Text Then
                    If WrkArr(WrkRow, WrkCol) = "" Then Exit For
                    WrkDblPosY = SupExtStrings.ToDouble(WrkArr(WrkRow, WrkCol))
                    Exit For
                  End If
                Next
              End If
              If BlkElv.Text.StartsWith("[") Then                   'need to look for elevation positioning value in spreadsheet
                For WrkCol = 0 To UB0
                  If "[" & WrkArr(0, WrkCol) & "]" = BlkElv.Text Then
                    If WrkArr(WrkRow, WrkCol) = "" Then Exit For
                    WrkDblPosZ = SupExtStrings.ToDouble(WrkArr(WrkRow, WrkCol))
                    Exit For
                  End If
                Next
              End If
              If BlkScl.Text.StartsWith("[") Then                   'need to look for scale value in spreadsheet
                For WrkCol = 0 To UB0
                  If "[" & WrkArr(0, WrkCol) & "]" = BlkScl.Text Then
                    WrkSclNum = SupExtStrings.ToDouble(WrkArr(WrkRow, WrkCol))
                    Exit For
                  End If
                Next
              End If
              If BlkRot.Text.StartsWith("[") Then                   'need to look for rotation value in spreadsheet
                For WrkCol = 0 To UB0
                  If "[" & WrkArr(0, WrkCol) & "]" = BlkRot.Text Then
                    ' Cells hold degrees; they are converted to radians like the typed value.
                    WrkDblRot = SupGenDouble.ToRadians(SupExtStrings.ToDouble(WrkArr(WrkRow, WrkCol)))
                    Exit For
                  End If
                Next
              End If
              If BlkLay.Text.StartsWith("[") Then                   'need to look for layer name in spreadsheet
                For WrkCol = 0 To UB0
                  If "[" & WrkArr(0, WrkCol) & "]" = BlkLay.Text Then
                    WrkBlkLay = WrkArr(WrkRow, WrkCol)
                    Exit For
                  End If
                Next
              End If
              If BlkCol.Text.StartsWith("[") Then                   'need to look for color in spreadsheet
                For WrkCol = 0 To UB0
                  If "[" & WrkArr(0, WrkCol) & "]" = BlkCol.Text Then
                    WrkBlkCol = SupExtColorAcd.String2Index(WrkArr(WrkRow, WrkCol))
                    Exit For
                  End If
                Next
              End If
              ' Attribute tags are matched to headers case-insensitively, and only the first
              ' matching column is used. Tags with no matching column are left out of the
              ' dictionary.
              WrkAttLst = SupExtDatabase.BlockAttrTags(ActDbs, WrkBlkNam)
              WrkAttDct = New Dictionary(Of String, String)
              For Each WrkAttNam As String In WrkAttLst
                For WrkCol = 0 To UB0  'loop through colmns
                  If WrkArr(0, WrkCol).ToUpper = WrkAttNam.ToUpper Then
                    Dim WrkAttVal As String = WrkArr(WrkRow, WrkCol)
                    WrkAttDct.Add(WrkAttNam, WrkAttVal)
                    Exit For
                  End If
                Next
              Next WrkAttNam
              WrkBlkPos = New Point3d(WrkDblPosX, WrkDblPosY, WrkDblPosZ)
              ' The block record is opened for write inside the transaction started above the row
              ' loop.
              WrkBlkRec = SupExtDatabase.BlockRecByName(ActDbs, WrkBlkNam, OpenMode.ForWrite)
              ' Colour and layer are set on the returned reference after the insert, within the
              ' same transaction.
              WrkIns = SupExtBlockRec.AddInsert(ActSpc, WrkBlkRec, WrkBlkPos, WrkSclNum, WrkDblRot, WrkAttDct)
              WrkIns.ColorIndex = WrkBlkCol
              WrkIns.Layer = WrkBlkLay
            End If
          End If
        Next
        ' One commit covers every row; an exception before this point disposes the uncommitted
        ' transaction, so none of this click's inserts are kept.
        tx.Commit()
      End Using
      Me.Close()
    End If
  End Sub

  Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub
  ''' <summary>
  ''' Attaches to a running Excel, copies the selected cells' texts into WrkArr and rebuilds every
  ''' parameter box, auto-choosing columns from header words.
  ''' </summary>
  Private Sub DisplayInfo()
    'get reference to active spreadsheet
    Try
      Me.Cursor = Cursors.WaitCursor
      ' GetObject with no path returns the running Excel instance and throws when none is running,
      ' which lands in the Catch below.
      Dim WrkXl As Object = GetObject(, "Excel.Application")
      ' Val reads the leading number of the version text, so "16.0" gives 16; anything below 9 is
      ' rejected.
      If Int(Val(WrkXl.Version)) >= 9 Then
        Dim WrkBk As Object = WrkXl.ActiveSheet
        Dim WrkSel As Object = WrkXl.Selection
        Me.SprFil.Text = WrkXl.ActiveWorkbook.FullName
        Me.SprSht.Text = WrkXl.ActiveWorkbook.ActiveSheet.Name
        Me.SprRow.Text = WrkSel.Rows.Count
        Me.SprCol.Text = WrkSel.Columns.Count
        Call SupGenSystem.DoEvents()
        ' These are the full-sheet sizes of the two worksheet grid limits, compared as text.
        ' Jumping to JmpEnd leaves WrkArr as it was before this call.
        If (Me.SprRow.Text = "65536" And Me.SprCol.Text = "256") Or (Me.SprRow.Text = "1048576" And Me.SprCol.Text = "16384") Then 'entire sheet is selected
          MsgBox("Notice: Entire sheet is selected!  Select only the portion" & vbCrLf & _
                 "of the sheet containing data you wish to process," & vbCrLf & _
                 "then choose the checkmark button to try again.")
          GoTo JmpEnd
        Else
          Dim WrkRow As Integer = WrkSel.Rows.Count
          Dim WrkCol As Integer = WrkSel.Columns.Count
          ' The array is zero-based while Excel's selection indexing is one-based, hence the +1
          ' offsets below.
          ReDim WrkArr(WrkRow - 1, WrkCol - 1)
          Dim R, C As Integer
          Dim oCr As Object
          For R = 0 To WrkRow - 1
            For C = 0 To WrkCol - 1
              oCr = WrkSel(R + 1, C + 1)
              WrkArr(R, C) = oCr.Text
            Next
          Next
        End If
        WrkXl = Nothing
        Me.Cursor = Cursors.Default
        Call SupGenSystem.DoEvents()
      Else
        MsgBox("Microsoft Excel Version is not supported" & vbCrLf & _
               "This application requires Excel 2000 or higher.", MsgBoxStyle.Critical)
      End If
    Catch ex As Exception
      MsgBox("Microsoft Excel file does not appear to be running." & vbCrLf & _
             "Launch Excel and open a spreadsheet file.  Then" & vbCrLf & _
             "return to AutoCAD and choose the 'Check' button" & vbCrLf & _
             "in the upper left corner of the dialog.", MsgBoxStyle.Exclamation)
    End Try
' The version-failure and Catch paths also fall through to here, so the boxes are rebuilt in every
' case.
JmpEnd:
    Me.Cursor = Cursors.Default
    ' Clearing first keeps repeated refreshes from duplicating items.
    Me.BlkNam.Items.Clear()
    Me.BlkHor.Items.Clear()
    Me.BlkVer.Items.Clear()
    Me.BlkElv.Items.Clear()
    Me.BlkScl.Items.Clear()
    Me.BlkRot.Items.Clear()
    Me.BlkLay.Items.Clear()
    Me.BlkCol.Items.Clear()
    Me.BlkNam.Items.AddRange(BlkLst.ToArray)
    Me.BlkNam.SelectedIndex = 0
    Me.BlkLay.Items.AddRange(LayLst.ToArray)
    Me.BlkLay.SelectedIndex = 0
    Me.BlkCol.Text = "BYLAYER"
    If WrkArr Is Nothing Then
    Else
      Dim WrkLst As New List(Of String)
      Dim WrkCol As Integer
      ' Only the header row feeds the box lists.
      For WrkCol = 0 To UBound(WrkArr, 2)
        WrkLst.Add(WrkArr(0, WrkCol))
      Next
      If Not WrkLst Is Nothing Then
        For Each WrkIte As String In WrkLst
          Me.BlkNam.Items.Add("[" & WrkIte & "]")
          Me.BlkHor.Items.Add("[" & WrkIte & "]")
          ' Later matching headers overwrite earlier ones, so with headers XCOORD then EASTING the
          ' box ends as "[EASTING]"; the same last-match rule holds for each box below.
          If WrkIte.ToUpper.StartsWith("XCO") Or WrkIte.ToUpper.Contains("EAST") Then Me.BlkHor.Text = "[" & WrkIte & "]"
          Me.BlkVer.Items.Add("[" & WrkIte & "]")
          If WrkIte.ToUpper.StartsWith("YCO") Or WrkIte.ToUpper.Contains("NORTH") Then Me.BlkVer.Text = "[" & WrkIte & "]"
          Me.BlkElv.Items.Add("[" & WrkIte & "]")
          If WrkIte.ToUpper.StartsWith("ZCO") Or WrkIte.ToUpper.Contains("ELEV") Then Me.BlkElv.Text = "[" & WrkIte & "]"
          Me.BlkScl.Items.Add("[" & WrkIte & "]")
          If WrkIte.ToUpper.Contains("SCALE") Then Me.BlkScl.Text = "[" & WrkIte & "]"
          Me.BlkRot.Items.Add("[" & WrkIte & "]")
          If WrkIte.ToUpper.Contains("ROTAT") Then Me.BlkRot.Text = "[" & WrkIte & "]"
          Me.BlkLay.Items.Add("[" & WrkIte & "]")
          If WrkIte.ToUpper.Contains("LAYER") Then Me.BlkLay.Text = "[" & WrkIte & "]"
          Me.BlkCol.Items.Add("[" & WrkIte & "]")
          If WrkIte.ToUpper.Contains("COLOR") Then Me.BlkCol.Text = "[" & WrkIte & "]"
        Next
      End If
    End If
  End Sub

  Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Keys.Escape Then Me.Close()
  End Sub

  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Block and layer names are read once here; blocks defined later appear only after the form is
    ' reopened.
    If DarkTheme(ActEdt) Then SetDark(Me)
    Using tx As Transaction = ActDbs.TransactionManager.StartTransaction
      BlkLst = SupExtDatabase.BlockList(ActDbs, False, False)
      LayLst = SupExtDatabase.LayerList(ActDbs, False)
    End Using
    If BlkLst.Count = 0 Then
      MsgBox("No Blocks Found!")
      Me.Close()
    End If
    ' KeyPreview lets the form's KeyDown see Escape even while a child control has focus.
    Me.KeyPreview = True
  End Sub
  ''' <summary>
  ''' Stays Nothing until DisplayInfo reads a selection; row 0 is headers.
  ''' </summary>
  Private WrkArr(,) As String
  Private BlkLst As New List(Of String)
  Private LayLst As New List(Of String)

  Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
    Call DisplayInfo()
  End Sub

  Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
    If Me.Visible Then
      Dim WrkOnSrc As Boolean = False
      For Each src As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
        ' Rectangle.Contains needs the whole form inside one screen's working area, so a form
        ' straddling two screens is also recentred.
        If src.WorkingArea.Contains(New System.Drawing.Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
          WrkOnSrc = True
          Exit For
        End If
      Next
      If Not WrkOnSrc Then Call Me.CenterToParent
    End If
  End Sub

  Private Sub RefLnk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefLnk.Click
    Call DisplayInfo()
  End Sub

  Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    Call ShowHelp(ActEdt, "SecBlockPlace")
  End Sub
End Class
