' Exports block references from a list of drawing files into the Excel workbook already open, with
' one worksheet per block name. Drawing paths reach the source list from file pickers, a folder
' scan or a text list, and the list can be saved back to text. A block scan fills a checklist with
' named block definitions from the listed drawings, which can limit the export when the
' restriction box is ticked. Accept reads each drawing into a side database and writes one row per
' reference. Row placement follows Excel's current selection on each sheet, which is moved down
' after every row, so that selection state carries across drawings within a run.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports BrxDb = Teigha.DatabaseServices
Imports BrxGe = Teigha.Geometry
Imports BrxEd = Teigha.EditorInput

Public Class SecBlokScan

    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click

        ' With an empty source list nothing happens, and the cursor is left as it is.
        If SrcLst.Items.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor
            DoEvents()

            ' Any exception ends the whole run at the first failure, including when no Excel
            ' instance or workbook is available, and its message is shown. The cursor is still
            ' reset afterwards.
            Try

                Dim objItm As String
                Dim sbnmlst As New List(Of String)
                Dim arysbc As Integer
                ' Omitting the path makes GetObject attach to a running instance. Because the
                ' result is a late-bound Object, every Excel member below is resolved only at run
                ' time.
                Dim objExc As Object = GetObject(, "Excel.Application")
                arysbc = objExc.ActiveWorkbook.Sheets.Count

                ' Excel's Sheets collection is 1-based. Sheet names are gathered once here, and
                ' names of sheets created during the run are appended later, so each block name
                ' gets a header row only the first time it appears.
                For j = 1 To arysbc
                    sbnmlst.Add(objExc.ActiveWorkbook.Sheets(j).Name)
                Next

                For Each objItm In SrcLst.Items
                    ' A drawing whose version number is above the maximum is not opened; it is
                    ' reported in the editor and the loop moves on.
                    If SupExtEditor.DwgVersInt(objItm) <= SupExtEditor.DwgVersMax Then

                        ' The database is made without a document and is disposed after each
                        ' drawing, so only one drawing is held in memory at a time.
                        Using dbFile As New BrxDb.Database(False, True)
                        Using tmpTra As BrxDb.Transaction = dbFile.TransactionManager.StartTransaction
                            dbFile.ReadDwgFile(objItm, IO.FileShare.ReadWrite, True, "")

                            Dim blkTbl As BrxDb.BlockTable
                            blkTbl = dbFile.BlockTableId.GetObject(BrxDb.OpenMode.ForRead)
                            For Each tmpId As BrxDb.ObjectId In blkTbl
                                Dim tmpBTR As BrxDb.BlockTableRecord = tmpTra.GetObject(tmpId, BrxDb.OpenMode.ForRead)
                                ' Only layout records, meaning model space and each paper space
                                ' layout, are walked, so references nested inside other block
                                ' definitions are not exported.
                                If tmpBTR.IsLayout Then
                                    For Each objId As BrxDb.ObjectId In tmpBTR
                                        Dim dbObj As BrxDb.Entity = tmpTra.GetObject(objId, BrxDb.OpenMode.ForRead)
                                        If TypeOf (dbObj) Is BrxDb.BlockReference Then
                                            Dim blkObj As BrxDb.BlockReference = dbObj
                                            Dim tmpBT As BrxDb.BlockTableRecord = tmpTra.GetObject(blkObj.BlockTableRecord, BrxDb.OpenMode.ForRead)
                                            ' Names starting with "*" are anonymous blocks such as
                                            ' dimensions and hatches, and ADCADD_ZZ is left out in
                                            ' any letter case.
                                            If Not tmpBT.Name.StartsWith("*") AndAlso tmpBT.Name.ToUpper <> "ADCADD_ZZ" Then
                                                ' Or does not short-circuit, which makes no
                                                ' difference here: with the restriction off every
                                                ' name passes, and with it on a name passes only if
                                                ' it is checked in the block list.
                                                If Not BlkRes.Checked Or ResLst.CheckedItems.Contains(tmpBT.Name) Then

                                                    Dim dwgObj As Object = Nothing
                                                    Dim blkNam As String = tmpBT.Name

                                                    If Not sbnmlst.Contains(blkNam) Then
                                                        ' Excel makes the added sheet active. A block name
                                                        ' that Excel will not accept as a sheet name raises
                                                        ' an error, and that error ends the run.
                                                        dwgObj = objExc.ActiveWorkbook.WorkSheets.Add
                                                        dwgObj.Name = blkNam
                                                        dwgObj.Cells(1, 1).Value = "Handle"
                                                        dwgObj.Cells(1, 2).Value = "Block Name"
                                                        dwgObj.Cells(1, 3).Value = "X-Value"
                                                        dwgObj.Cells(1, 4).Value = "Y-Value"
                                                        dwgObj.Cells(1, 5).Value = "Z-Value"

                                                        ' Attribute tag columns begin after the five fixed
                                                        ' columns and follow definition order. For tags A
                                                        ' and B, A goes in column 6, B in 7, *DWGNAME* in 8
                                                        ' and *DWGPATH* in 9.
                                                        Dim dwgAtb As Integer = 6
                                                        If tmpBT.HasAttributeDefinitions() Then
                                                            For Each atbid As BrxDb.ObjectId In tmpBT
                                                                Dim atbObj As BrxDb.Entity = tmpTra.GetObject(atbid, BrxDb.OpenMode.ForRead)

                                                                If TypeOf atbObj Is BrxDb.AttributeDefinition Then
                                                                    Dim attAct As BrxDb.AttributeDefinition = atbObj
                                                                    dwgObj.Cells(1, dwgAtb).Value = attAct.Tag
                                                                    dwgAtb = dwgAtb + 1
                                                                End If
                                                            Next
                                                        End If

                                                        dwgObj.Cells(1, dwgAtb).Value = "*DWGNAME*"
                                                        dwgAtb = dwgAtb + 1
                                                        dwgObj.Cells(1, dwgAtb).Value = "*DWGPATH*"

                                                        ' On a fresh sheet the selection sits on row 1, so
                                                        ' this makes row 2 the first data row under the
                                                        ' header.
                                                        dwgObj.Cells(objExc.Selection.Row + 1, 1).Activate()

                                                        sbnmlst.Add(blkNam)
                                                    Else
                                                        ' The sheet was either created earlier in this run
                                                        ' or already existed in the workbook. Activating it
                                                        ' restores that sheet's own selection, so writing
                                                        ' resumes at whichever row is selected there.
                                                        dwgObj = objExc.ActiveWorkbook.WorkSheets(blkNam)
                                                        dwgObj.Activate()
                                                    End If

                                                    Dim tmpRow As Integer
                                                    ' The row comes from Excel's selection rather than a
                                                    ' counter, which keeps rows in sequence per sheet
                                                    ' even when references to different blocks are
                                                    ' interleaved.
                                                    tmpRow = objExc.Selection.Row
                                                    dwgObj.Cells(tmpRow, 1).Value = blkObj.Handle.Value.ToString
                                                    ' The handle's numeric value goes in the cell and
                                                    ' its hex form in a cell comment. AddComment raises
                                                    ' an error if the cell already carries a comment.
                                                    dwgObj.Cells(tmpRow, 1).AddComment(Hex(blkObj.Handle.Value))
                                                    dwgObj.Cells(tmpRow, 2).Value = blkNam
                                                    ' The block name cell's comment holds the full path
                                                    ' of the source drawing.
                                                    dwgObj.Cells(tmpRow, 2).AddComment(objItm)
                                                    dwgObj.Cells(tmpRow, 3).Value = blkObj.Position.X.ToString
                                                    dwgObj.Cells(tmpRow, 4).Value = blkObj.Position.Y.ToString
                                                    dwgObj.Cells(tmpRow, 5).Value = blkObj.Position.Z.ToString

                                                    ' Each attribute reference goes to the first header
                                                    ' column from 6 to 255 whose tag matches without
                                                    ' regard to case. Tags with no header are dropped,
                                                    ' which happens when a later drawing's same-named
                                                    ' block has extra tags. Two references sharing a tag
                                                    ' both land in one column, and the last one wins.
                                                    If blkObj.AttributeCollection.Count > 0 Then
                                                        For Each atbid As BrxDb.ObjectId In blkObj.AttributeCollection
                                                            Dim attDef As BrxDb.AttributeReference = tmpTra.GetObject(atbid, BrxDb.OpenMode.ForRead)
                                                            For atbCnt = 6 To 255
                                                                If UCase(dwgObj.Cells(1, atbCnt).Value) = attDef.Tag.ToUpper Then
                                                                    ' Text format keeps values such as "007" from being
                                                                    ' turned into numbers.
                                                                    dwgObj.Cells(tmpRow, atbCnt).NumberFormat = "@"
                                                                    dwgObj.Cells(tmpRow, atbCnt).Value = attDef.TextString
                                                                    Exit For
                                                                End If
                                                            Next
                                                        Next
                                                    End If

                                                    ' The marker columns are found by searching the
                                                    ' header, since their position depends on the tag
                                                    ' count. In the four-tag example the name goes in
                                                    ' column 8, then the path in column 9 ends the loop.
                                                    ' The leading apostrophe keeps the file name as
                                                    ' text.
                                                    For tmpCol = 5 To 255
                                                        Select Case UCase(dwgObj.Cells(1, tmpCol).Value)
                                                            Case "*DWGNAME*"
                                                                dwgObj.Cells(tmpRow, tmpCol).Value = "'" + System.IO.Path.GetFileName(objItm)
                                                            Case "*DWGPATH*"
                                                                dwgObj.Cells(tmpRow, tmpCol).Value = System.IO.Path.GetDirectoryName(objItm)
                                                                Exit For
                                                        End Select
                                                    Next

                                                    ' The active cell moves one row down so the next
                                                    ' reference on this sheet lands below this one.
                                                    dwgObj.Cells(objExc.Selection.Row + 1, 1).Activate()
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            Next

                        End Using
                        End Using
                    Else
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "[" & System.IO.Path.GetFileName(objItm) & "] Incompatible Drawing!", True)
                    End If
                Next


            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try

            ' Reached whether the run finished or stopped on an error.
            Me.Cursor = Cursors.Default
            DoEvents()
        End If


    End Sub

    Private Sub AddClear_Click(sender As System.Object, e As System.EventArgs) Handles AddClr.Click
        ' Only the source list is cleared; the block checklist keeps its entries and checks.
        SrcLst.Items.Clear()
    End Sub


    Private Sub AddTxtList_Click(sender As System.Object, e As System.EventArgs) Handles AddLst.Click

        Dim tmpOpn As New OpenFileDialog

        tmpOpn.Title = "Select Data Source"
        tmpOpn.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
        tmpOpn.RestoreDirectory = True

        If tmpOpn.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Each line becomes one entry, read in the system default ANSI code page. Contains
            ' compares exact strings, so repeats are skipped, but paths differing only in letter
            ' case are both added. A blank line becomes one empty entry.
            Using tmpStrim As StreamReader = New StreamReader(tmpOpn.FileName, System.Text.Encoding.Default)

                While tmpStrim.Peek >= 0
                    Dim tmpVal As String = tmpStrim.ReadLine

                    If Not SrcLst.Items.Contains(tmpVal) Then
                        SrcLst.Items.Add(tmpVal)
                    End If
                End While

                tmpStrim.Close()
            End Using
        End If

    End Sub


    Private Sub AddSavList_Click(sender As System.Object, e As System.EventArgs) Handles AddSav.Click

        Dim tmpOpn As New SaveFileDialog

        tmpOpn.Title = "Create Data File"
        tmpOpn.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
        tmpOpn.RestoreDirectory = True

        If tmpOpn.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The file is overwritten with the same encoding and one path per line, so it can be
            ' loaded back through the text list button.
            Using outfile As StreamWriter = New StreamWriter(tmpOpn.FileName, False, System.Text.Encoding.Default)
                For i As Integer = 0 To SrcLst.Items.Count - 1
                    outfile.WriteLine(SrcLst.Items(i))
                Next
                outfile.Close()
            End Using
        End If

    End Sub

    Private Sub AddFiles_Click(sender As System.Object, e As System.EventArgs) Handles AddFil.Click
        Using tmpOpn As New System.Windows.Forms.OpenFileDialog
            tmpOpn.Filter = "CAD Drawing Files (*.dwg)|*.dwg"
            tmpOpn.Title = "Select Drawing File(s)"
            tmpOpn.Multiselect = True

            If tmpOpn.ShowDialog() = Windows.Forms.DialogResult.OK Then
                For Each fileName As String In tmpOpn.FileNames
                    ' Files already listed under the same exact path string are not added again.
                    If Not SrcLst.Items.Contains(fileName) Then
                        SrcLst.Items.Add(fileName)
                    End If
                Next
            End If
        End Using

    End Sub

    Private Sub AddFolder_Click(sender As System.Object, e As System.EventArgs) Handles AddFol.Click

        Dim dlgRtn As System.Windows.Forms.DialogResult, tmpPth As String
        Dim tmpLst As String(), tmpSch As System.IO.SearchOption

        Dim tmpDlg As New FolderBrowserDialog
        tmpDlg.Description = "Select Folder to Scan"
        tmpDlg.ShowNewFolderButton = False
        dlgRtn = tmpDlg.ShowDialog

        If dlgRtn = DialogResult.OK Then
            tmpPth = tmpDlg.SelectedPath

            ' The include-subfolders box decides whether the search recurses.
            If Not IncSub.Checked Then
                tmpSch = IO.SearchOption.TopDirectoryOnly
            Else
                tmpSch = IO.SearchOption.AllDirectories
            End If

            ' With a three-letter extension in the pattern, GetFiles also matches longer
            ' extensions that begin with those letters.
            tmpLst = IO.Directory.GetFiles(tmpPth, "*.dwg", tmpSch)

            For Each arcNam As String In tmpLst
                If Not SrcLst.Items.Contains(arcNam) Then
                    SrcLst.Items.Add(arcNam)
                End If
            Next
        End If

    End Sub

    Private Sub BlkRes_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles BlkRes.CheckedChanged

        ' The checklist, its scan button and the select and clear buttons are usable only while
        ' the restriction box is ticked.
        If BlkRes.Checked Then
            BlkScn.Enabled = True
            ResLst.Enabled = True
            SelAll.Enabled = True
            ClrAll.Enabled = True
        Else
            BlkScn.Enabled = False
            ResLst.Enabled = False
            SelAll.Enabled = False
            ClrAll.Enabled = False
        End If

    End Sub

    Private Sub BlkScn_Click(sender As System.Object, e As System.EventArgs) Handles BlkScn.Click

        If SrcLst.Items.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor
            ' The checklist is rebuilt from scratch, so any earlier checks are lost.
            ResLst.Items.Clear()

            Dim objItm As String
            For Each objItm In SrcLst.Items
                If SupExtEditor.DwgVersInt(objItm) <= SupExtEditor.DwgVersMax Then
                    Using dbFile As New BrxDb.Database(False, True)

                        Using tmpTra As BrxDb.Transaction = dbFile.TransactionManager.StartTransaction
                            dbFile.ReadDwgFile(objItm, FileShare.ReadWrite, True, "")

                            Dim blkTbl As BrxDb.BlockTable
                            blkTbl = dbFile.BlockTableId.GetObject(BrxDb.OpenMode.ForRead)

                            For Each objId As BrxDb.ObjectId In blkTbl
                                Dim blkTbr As BrxDb.BlockTableRecord = tmpTra.GetObject(objId, BrxDb.OpenMode.ForRead)

                                ' Layout records, blocks from external references or overlays, and
                                ' anonymous "*" names are left out. Each remaining name is listed
                                ' once, even when several drawings define it.
                                If Not blkTbr.IsLayout Then
                                    If Not blkTbr.IsFromExternalReference Then
                                        If Not blkTbr.IsFromOverlayReference Then
                                            If Not blkTbr.Name.StartsWith("*") Then
                                                If Not ResLst.Items.Contains(blkTbr.Name) Then
                                                    ResLst.Items.Add(blkTbr.Name)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                        End Using

                    End Using

                Else
                    ' Drawings with a version number above the maximum are reported here just as
                    ' they are during export.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "[" & System.IO.Path.GetFileName(objItm) & "] Incompatible Drawing!", True)
                End If
            Next

            Me.Cursor = Cursors.Default
        End If

    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub MainForm_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' This works from any control only because Load turns on KeyPreview.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        ' The dark palette is applied only when the editor reports a dark theme.
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            SupExtControls.SetDark(Me)
        End If

        ' Called directly so the enabled state of the restriction controls matches the checkbox's
        ' initial value before the form is shown.
        BlkRes_CheckedChanged(Nothing, Nothing)
        Me.KeyPreview = True

    End Sub

    Private Sub ClrAll_Click(sender As System.Object, e As System.EventArgs) Handles ClrAll.Click

        For i = 0 To ResLst.Items.Count - 1
            ResLst.SetItemChecked(i, False)
        Next

    End Sub

    Private Sub DoProcess()

    End Sub

    Private Sub Help_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click

        ' The help topic is chosen by the key "SecBlockScan".
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "SecBlockScan")

    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As System.EventArgs) Handles MyBase.VisibleChanged
        ' If the saved bounds do not lie wholly inside a single screen's working area, the form is
        ' centred on its parent. That includes a form straddling two monitors or left on a screen
        ' that has been removed.
        If Me.Visible Then
            Dim canPos As Boolean = False

            For Each s As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
                Dim workingArea As Rectangle = s.WorkingArea
                Dim formRect As New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)

                If workingArea.Contains(formRect) Then
                    canPos = True
                    Exit For
                End If
            Next

            If canPos = False Then
                Me.CenterToParent()
            End If

        End If
    End Sub

    Private Sub ResLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ResLst.SelectedIndexChanged

        ' The caption shows the total and checked counts and is refreshed each time the
        ' checklist's selected index changes.
        BlkFrm.Text = "(" + ResLst.Items.Count.ToString + ") Blocks, (" + ResLst.CheckedItems.Count.ToString + ") Selected"

    End Sub

    Private Sub SelAll_Click(sender As System.Object, e As System.EventArgs) Handles SelAll.Click

        ' Every entry is checked; when the restriction is on, the export then includes every
        ' scanned block name.
        For i = 0 To ResLst.Items.Count - 1
            ResLst.SetItemChecked(i, True)
        Next

    End Sub
End Class
