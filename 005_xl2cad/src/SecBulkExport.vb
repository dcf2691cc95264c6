' Collects drawing paths into a grid and, for each one, writes the attribute values of block
' inserts to an Excel workbook beside the drawing. Every way of adding rows (file picker, folder
' scan, text list, drag-drop) goes through Add2Grid, which keeps only .dwg paths and drops
' case-insensitive duplicates. Column 0 holds the path and column 1 receives the outcome message.
' Accept_Click walks the rows in order, skips files that fail the pre-checks, reads each file into
' a side database, writes one worksheet per named block definition and closes the form when done.
' The list can be saved as plain text, one path per line, and loaded back.
Imports System.IO

Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ClosedXML.Excel
Imports Teigha.Runtime

Public Class SecBulkExport

    Dim IsInit As Boolean = True

    Const DemMin As Integer = 2
    Const DemMax As Integer = 9

    ''' <summary>
    ''' Runs the export row by row. A blank message in column 1 means the workbook was written;
    ''' otherwise it holds the skip reason or the error text. DoEvents after selecting each row
    ''' keeps the grid scrolled to the current file while the loop runs.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If PrcGrd.Rows.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor : DoEvents() : ProgressInit(ActEdt, "Processing:", PrcGrd.Rows.Count)
            ' The rows must stay as they are while DoEvents runs, and the dialog closes at the end.
            Accept.Enabled = False : AddClr.Enabled = False
            For D As Integer = 0 To PrcGrd.Rows.Count - 1
                '
                Dim Msg As String = ""
                PrcGrd.Rows(D).Selected = True
                PrcGrd.FirstDisplayedScrollingRowIndex = D
                DoEvents()
                '
                Dim Fle As String = PrcGrd.Rows(D).Cells(0).Value
                ' The checks run in order and the first one that fails sets the message, which
                ' also suppresses the export. A .dwl file with the drawing's name is treated as a
                ' lock.
                If Not File.Exists(Fle) Then
                    Msg = "Skipped, Drawing File Missing!"
                ElseIf File.Exists(Path.ChangeExtension(Fle, ".dwl")) Then
                    Msg = "Skipped, Drawing Lock AddFlg!"
                ElseIf (File.GetAttributes(Fle) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    Msg = "Skipped, Drawing is Read Only!"
                ElseIf DwgVersInt(Fle) > DwgVersMax() Then
                    Msg = "Skipped, Drawing Version Higher!"
                End If
                '
                Try
                If Msg.Length = 0 Then
                    Dim CntAll As Integer = 0
                    Dim CntBlk As Integer = 0
                    Dim CntAtt As Integer = 0
                    TopFrm.Text = "Processing (" & Fle & ")"
                    ' The workbook path comes from FileNameAppended with the " (Attrib)" suffix
                    ' and the .xlsx extension, so it sits in the drawing's folder.
                    Dim XlsNam As String = Path.ChangeExtension(FileNameAppended(Fle, " (Attrib)", ""), ".xlsx")
                    ' The database is created without default content so that ReadDwgFile can fill
                    ' it. Both Using blocks dispose of the database and workbook even when an
                    ' exception jumps to the Catch.
                    Using Db As New Database(False, False)
                        Using Wkb As Object = New XLWorkbook
                            Db.ReadDwgFile(Fle, System.IO.FileShare.ReadWrite, False, Nothing)
                            Using Trn As Transaction = Db.TransactionManager.StartTransaction
                                Dim Btb As BlockTable = Trn.GetObject(Db.BlockTableId, OpenMode.ForRead)
                                For Each Btr As ObjectId In Btb
                                    Dim Rec As BlockTableRecord = Trn.GetObject(Btr, OpenMode.ForRead)
                                    ' Layout records (model and paper space) and names starting
                                    ' with "*" are skipped. Each remaining definition gets its own
                                    ' sheet named after the block.
                                    If Not Rec.IsLayout Then
                                        If Not Rec.Name.StartsWith("*") Then
                                            Dim Wks = Wkb.Worksheets.Add(Rec.Name)
                                            Dim Bid As ObjectIdCollection
                                            ' Only direct inserts are returned, so references
                                            ' reached only through nesting inside other blocks
                                            ' produce no rows.
                                            Bid = Rec.GetBlockReferenceIds(True, False)
                                            ' Row 1 is the header: X, Y and Z in columns 1 to 3,
                                            ' then one column per tag from TagList starting at
                                            ' column 4. CntBlk tracks the sheet row and CntAtt the
                                            ' column.
                                            Dim Col As List(Of String) = TagList(Rec)
                                            CntBlk = 1
                                            Wks.Cell(CntBlk, 1).Value = "XCOORD"
                                            Wks.Cell(CntBlk, 2).Value = "YCOORD"
                                            Wks.Cell(CntBlk, 3).Value = "ZCOORD"
                                            CntAtt = 4
                                            For Each Att As String In Col
                                                Wks.Cell(CntBlk, CntAtt).Value = Att
                                                CntAtt += 1
                                            Next
                                            CntBlk += 1
                                            ' For example, if Col is {"NO","DESC"} and the first
                                            ' insert sits at (10,20,0) with only NO=5, row 2
                                            ' becomes 10, 20, 0, "5", "". The next qualifying
                                            ' insert then goes to row 3.
                                            For Each Oid As ObjectId In Bid
                                                Dim Bre As BlockReference = Oid.GetObject(OpenMode.ForWrite)
                                                CntAtt = 4
                                                Dim Dic As Dictionary(Of String, String) = GetAttributes(Bre)
                                                ' Only inserts that carry attributes get a row.
                                                If Bre.AttributeCollection.Count > 0 Then
                                                    Wks.Cell(CntBlk, 1).Value = Bre.Position.X
                                                    Wks.Cell(CntBlk, 2).Value = Bre.Position.Y
                                                    Wks.Cell(CntBlk, 3).Value = Bre.Position.Z
                                                    For Each Att As String In Col
                                                        Dim Val As String = ""
                                                        ' Tags on the insert that are not in Col are
                                                        ' ignored, and tags in Col that the insert lacks are
                                                        ' written as empty strings, so every column lines up
                                                        ' with its header.
                                                        If Dic.ContainsKey(Att) Then
                                                            Val = Dic(Att)
                                                        End If
                                                        Wks.Cell(CntBlk, CntAtt).Value = Val
                                                        CntAtt += 1
                                                    Next
                                                    CntBlk += 1
                                                End If
                                            Next
                                            ' Column widths are fitted only after all rows are
                                            ' written, so the widest value counts.
                                            Wks.Columns.AdjustToContents()
                                        End If
                                    End If
                                Next
                                Trn.Commit()
                            End Using
                            ' BackupFile runs on the target path before SaveAs writes the new
                            ' workbook there.
                            BackupFile(XlsNam, False)
                            Wkb.SaveAs(XlsNam)
                        End Using
                    End Using
                End If
                Catch Ex As System.Exception
                    Msg = "Error, " & Ex.Message
                End Try
                '
                PrcGrd.Rows(D).Cells(1).Value = Msg
                ProgressBump(ActEdt)
            Next
            Me.Cursor = Cursors.Default : DoEvents() : ProgressStop(ActEdt) : Me.Close()
        Else
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Also clears any results shown in column 1, because the rows themselves are removed.
    ''' </summary>
    Private Sub AddClear_Click(sender As Object, e As EventArgs) Handles AddClr.Click
        PrcGrd.Rows.Clear() : DoEvents()
    End Sub
    ''' <summary>
    ''' After the chosen files are added, the grid is re-sorted by path. Setting CurrentCell to
    ''' Nothing removes the selection highlight.
    ''' </summary>
    Private Sub AddFiles_Click(sender As Object, e As EventArgs) Handles AddFil.Click
        Using FD As New OpenFileDialog
            FD.Filter = "CAD Drawing Files (*.dwg)|*.dwg"
            FD.Title = "Select Drawing Files"
            FD.Multiselect = True
            If FD.ShowDialog = Windows.Forms.DialogResult.OK Then
                For Each Fle As String In FD.FileNames
                    Add2Grid(Fle)
                Next
                PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                PrcGrd.CurrentCell = Nothing
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Top-level .dwg files are always taken. With IncSub checked, each direct subfolder whose
    ''' attributes match an allowed set is searched through its whole subtree.
    ''' </summary>
    Private Sub AddFolder_Click(sender As Object, e As EventArgs) Handles AddFol.Click
        Dim BF As FolderBrowserDialog = New FolderBrowserDialog()
        Dim RES As System.Windows.Forms.DialogResult
        BF.Description = "Select Folder to Scan"
        BF.ShowNewFolderButton = False
        RES = BF.ShowDialog()
        If (RES = Windows.Forms.DialogResult.OK) Then
            Dim BFS = BF.SelectedPath
            Dim FLS() As String = Nothing
            ''
            If IncSub.Checked = False Then
                FLS = IO.Directory.GetFiles(BFS, "*.dwg", SearchOption.TopDirectoryOnly)
            Else
                Me.Cursor = Cursors.WaitCursor : DoEvents()
                Dim Dir As New DirectoryInfo(BFS)
                FLS = IO.Directory.GetFiles(BFS, "*.dwg", SearchOption.TopDirectoryOnly)
                ' The values are FileAttributes sums compared as exact numbers: Directory (16),
                ' plus ReadOnly (17), plus Archive (48), plus NotContentIndexed (8208), plus
                ' NotContentIndexed and Hidden (8210), plus NotContentIndexed and Archive (8240).
                ' A subfolder with any other combination is skipped along with everything under
                ' it. Folders below an accepted one are not checked at all.
                Dim IsA As New List(Of Integer)(New Integer() {16, 17, 48, CInt(8192 + 16 _
                            ), CInt(8192 + 16 + 2), CInt(8192 + 16 + 32)})
                For Each Fol As DirectoryInfo In Dir.GetDirectories
                    If IsA.Contains(Fol.Attributes) Then
                        Dim Resu() As String = IO.Directory.GetFiles(Fol.FullName, "*.dwg", SearchOption.AllDirectories)
                        Dim Resl As List(Of String) = New List(Of String)()
                        ' FLS already holds the top-level files. Each accepted subfolder's results
                        ' are appended by rebuilding the array.
                        If FLS IsNot Nothing Then
                            Resl.AddRange(FLS)
                        End If
                        Resl.AddRange(Resu)
                        FLS = Resl.ToArray()
                    End If
                Next
                Me.Cursor = Cursors.Default : DoEvents()
            End If
            If FLS IsNot Nothing Then
                For Each Fle As String In FLS
                    Add2Grid(Fle)
                Next
            End If
            PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
            PrcGrd.CurrentCell = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Loads a list in the format SaveList writes. Lines that pass IsValid still go through
    ''' Add2Grid, so non-.dwg lines are dropped.
    ''' </summary>
    Private Sub AddList_Click(sender As Object, e As EventArgs) Handles AddLst.Click
        Dim BFD As New OpenFileDialog
        BFD.Title = "Select Data Source"
        BFD.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
        BFD.RestoreDirectory = True
        If BFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                Me.Cursor = Cursors.WaitCursor : PrcGrd.SuspendLayout()
                Using Rdr As New StreamReader(BFD.FileName)
                    Do While Rdr.Peek() >= 0
                        Dim Rln = Rdr.ReadLine()
                        If Rln.IsValid Then
                            Add2Grid(Rln)
                        End If
                    Loop
                    Rdr.Close()
                End Using
            Catch
                MsgBox("Error Reading File!", MsgBoxStyle.Exclamation)
            Finally
                PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                PrcGrd.ResumeLayout() : Me.Cursor = Cursors.Default : DoEvents()
            End Try
            PrcGrd.CurrentCell = Nothing
        End If
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, "SecBulkExport")
    End Sub

    Private Sub MainForm_FormClosing(sender As Object,
        e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' This works from any control because KeyPreview is turned on at load.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me)
        ' IsInit becomes False only once the theme has been applied at load.
        Me.KeyPreview = True : IsInit = False
    End Sub

    Private Sub PrcGrd_DragDrop(sender As Object, e As DragEventArgs) Handles PrcGrd.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Dropped folders are ignored, because their paths have no .dwg extension.
            Dim Fls() As String = e.Data.GetData(DataFormats.FileDrop)
            For D As Integer = 0 To Fls.Length - 1
                Add2Grid(Fls(D))
            Next
            PrcGrd.AutoResizeColumns()
            PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        End If
    End Sub
    Private Sub PrcGrd_DragOver(sender As Object, e As DragEventArgs) Handles PrcGrd.DragOver
        ' Without this effect the drop is refused and DragDrop never fires.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' Writes only the path column, one path per line, in grid order.
    ''' </summary>
    Private Sub SaveList_Click(sender As Object, e As EventArgs) Handles SavLst.Click
        Dim BFD As New SaveFileDialog
        BFD.Title = "Create Data File"
        BFD.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
        BFD.RestoreDirectory = True
        If BFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                Using Wrt As New StreamWriter(BFD.FileName)
                    For D As Integer = 0 To PrcGrd.Rows.Count - 1
                        Wrt.WriteLine(PrcGrd.Rows(D).Cells(0).Value)
                    Next
                    Wrt.Close()
                End Using
            Catch
                MsgBox("Error Creating File!", MsgBoxStyle.Exclamation)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Both the extension check and the duplicate check ignore case, so "c:\a\x.DWG" is refused
    ''' when "C:\A\X.dwg" is already listed. Each add scans every existing row.
    ''' </summary>
    Private Sub Add2Grid(AddNam As String)
        If Path.GetExtension(AddNam).ToUpper = ".DWG" Then
            Dim AddFlg As Boolean = True
            If PrcGrd.Rows.Count > 0 Then
                For I = 0 To PrcGrd.Rows.Count - 1
                    If UCase(AddNam) = UCase(PrcGrd.Rows(I).Cells(0).Value) Then
                        AddFlg = False : Exit For
                    End If
                Next
            End If
            If AddFlg Then PrcGrd.Rows.Add(AddNam)
        End If
    End Sub

End Class
