' Collects drawing paths in a grid and, on Accept, writes the attribute values of each drawing's
' block references to an Excel workbook built from that drawing's path. Paths come from a file
' picker, a folder scan, a text list or a drag-drop, and every one passes through Add2Grid, which
' keeps only .dwg paths and drops case-insensitive duplicates. The grid is the shared state:
' column 0 holds the path and column 1 receives a status text. Accept walks the rows in order,
' checks each file, reads it into a separate database, writes one worksheet per named block
' definition, records an empty status or a skip reason, and then closes the form. SaveList writes
' the paths one per line, in the format AddList reads back.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.IO

Public Class SecBulkExport

#Region " "

    ''' <summary>
    ''' Starts True and is set to False at the end of Load.
    ''' </summary>
    Dim IsInit As Boolean = True
    Private Const DemMin As Integer = 2
    Private Const DemMax As Integer = 9

#End Region

#Region " Start "

#End Region

#Region " Buttons "

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        Dim DrwNam As String
        Dim ErrInf As String

        If PrcGrd.Rows.Count > 0 Then

            Me.Cursor = Cursors.WaitCursor
            DoEvents()
            ' The progress helper is called here with the row count, then once per row by
            ' ProgressBump and once after the loop by ProgressStop, so every row must reach the
            ' bump call, skipped or not.
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing:", PrcGrd.Rows.Count)
            ' The rows must stay as they are while DoEvents runs, and the form closes at the end.
            Accept.Enabled = False : AddClr.Enabled = False

            For RowPtr As Integer = 0 To PrcGrd.Rows.Count - 1

                DrwNam = ""
                ErrInf = ""

                ' Selecting and scrolling to the row, then calling DoEvents, lets the grid show
                ' which drawing is being worked on before the long read starts.
                PrcGrd.Rows(RowPtr).Selected = True
                PrcGrd.FirstDisplayedScrollingRowIndex = RowPtr
                DoEvents()
                DrwNam = PrcGrd.Rows(RowPtr).Cells(0).Value

                ' The checks run in this order and the first one that fails sets the reason, so a
                ' missing file is never tested for a lock or for read-only status.
                If File.Exists(DrwNam) = False Then
                    ErrInf = "Skipped, Drawing File Missing!"
                ElseIf File.Exists(Path.ChangeExtension(DrwNam, ".dwl")) = True Then
                    ErrInf = "Skipped, Drawing Lock Found!"
                ElseIf (File.GetAttributes(DrwNam) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    ErrInf = "Skipped, Drawing is Read Only!"
                ElseIf SupExtEditor.DwgVersInt(DrwNam) > SupExtEditor.DwgVersMax Then
                    ErrInf = "Skipped, Drawing Version Higher!"
                End If

                If ErrInf.Length = 0 Then

                    Dim RowInd As Integer = 0
                    Dim ColInd As Integer = 0

                    TopFrm.Text = "Processing (" & DrwNam & ")"

                    '------CAD READ 

                    Dim ExcNam As String = Path.ChangeExtension(SupGenSystem.FileNameAppended(DrwNam, " (Attrib)", ""), ".xlsx")
                    ' The workbook path is the result of FileNameAppended with " (Attrib)", with
                    ' its extension replaced by .xlsx. Any exception from reading, building or
                    ' saving is caught below, so one bad drawing only gets a status message and
                    ' the loop moves on to the next row.
                    Try
                    ' The drawing is read into an empty database of its own through ReadDwgFile
                    ' rather than opened as a document, and the Using blocks dispose of the
                    ' database and the workbook even when an exception is thrown.
                    Using AcaDwg As New Database(False, False)
                        Using ExcWbk As Object = New ClosedXML.Excel.XLWorkbook
                            AcaDwg.ReadDwgFile(DrwNam, IO.FileShare.ReadWrite, False, Nothing)
                            Using AcaTrn As Transaction = AcaDwg.TransactionManager.StartTransaction

                                'LOOK AT THE BLOCK TABLE
                                Dim AcaBlkTbl As BlockTable = AcaTrn.GetObject(AcaDwg.BlockTableId, OpenMode.ForRead)

                                For Each BtrId As ObjectId In AcaBlkTbl
                                    Dim AcaBlkTblRec As BlockTableRecord = AcaTrn.GetObject(BtrId, OpenMode.ForRead)
                                    ' Layout records and names starting with "*" are left out, so
                                    ' each remaining block definition gets one worksheet named
                                    ' after it. A sheet gets its header row even when the block
                                    ' has no references.
                                    If AcaBlkTblRec.IsLayout = False AndAlso AcaBlkTblRec.Name.StartsWith("*") = False Then
                                        Dim ExcSht As Object = ExcWbk.Worksheets.Add(AcaBlkTblRec.Name)

                                        'BTR CODE HERE
                                        Dim CadRefIds As ObjectIdCollection = AcaBlkTblRec.GetBlockReferenceIds(True, False)
                                        ' The tag list fixes the column layout. Columns 1 to 3
                                        ' hold the coordinates, and with tags A and B, A goes in
                                        ' column 4 and B in column 5, for the header and for every
                                        ' data row alike.
                                        Dim XcaAtrLst As List(Of String) = SupExtBlockRec.TagList(AcaBlkTblRec)
                                        RowInd = 1

                                        'ADD EXCEL HEADERS
                                        ExcSht.Cell(RowInd, 1).Value = "XCOORD"
                                        ExcSht.Cell(RowInd, 2).Value = "YCOORD"
                                        ExcSht.Cell(RowInd, 3).Value = "ZCOORD"

                                        ColInd = 4
                                        For Each AtrTag As String In XcaAtrLst
                                            ExcSht.Cell(RowInd, ColInd).Value = AtrTag
                                            ColInd += 1
                                        Next
                                        RowInd += 1

                                        'GET ATTRIBUTES
                                        For Each BrfId As ObjectId In CadRefIds
                                            ' ColInd is reset to 4 for each reference so that
                                            ' every row's attribute values line up under the
                                            ' header tags.
                                            Dim BlkRef As BlockReference = BrfId.GetObject(OpenMode.ForWrite)
                                            ColInd = 4

                                            Dim DctAtr As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(BlkRef)

                                            ' Only a reference that has attributes gets a row.
                                            If BlkRef.AttributeCollection.Count > 0 Then
                                                ExcSht.Cell(RowInd, 1).Value = BlkRef.Position.X
                                                ExcSht.Cell(RowInd, 2).Value = BlkRef.Position.Y
                                                ExcSht.Cell(RowInd, 3).Value = BlkRef.Position.Z
                                                For Each AtrTag As String In XcaAtrLst
                                                    Dim AtrVal As String = ""
                                                    ' A tag the reference does not carry is written as
                                                    ' an empty cell, which keeps the columns that follow
                                                    ' in place.
                                                    If DctAtr.ContainsKey(AtrTag) Then AtrVal = DctAtr(AtrTag)
                                                    ExcSht.Cell(RowInd, ColInd).Value = AtrVal
                                                    ColInd += 1
                                                Next
                                                RowInd += 1
                                            End If

                                        Next
                                        ExcSht.Columns().AdjustToContents()
                                    End If
                                Next

                                ' The transaction is committed once every block definition has
                                ' been visited, and the workbook is only saved after that.
                                AcaTrn.Commit()
                            End Using
                            ' BackupFile is called with the workbook path before SaveAs writes to
                            ' that same path.
                            SupGenSystem.BackupFile(ExcNam, False)
                            ExcWbk.SaveAs(ExcNam)
                        End Using
                    End Using
                    Catch ex As Exception
                        ' The exception message becomes the status text, so the reason shows up in
                        ' column 1 of that row.
                        ErrInf = "Skipped, " & ex.Message
                    End Try

                End If

                ' An empty status means the export finished; any text starting with "Skipped"
                ' means no workbook was written for that drawing.
                PrcGrd.Rows(RowPtr).Cells(1).Value = ErrInf

                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

            Next

            Me.Cursor = Cursors.Default
            DoEvents()
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

            ' The form closes as soon as the last row is done, so the status column can only be
            ' watched while the run is in progress.
            Me.Close()

        Else
            MsgBox("Nothing to Do!", vbExclamation, Me.Text)
        End If

    End Sub

    Private Sub AddClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddClr.Click
        ' Clears every path and status so that a new list can be built.
        PrcGrd.Rows.Clear()
        DoEvents()
    End Sub

    Private Sub AddFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFil.Click
        Using ofd As New OpenFileDialog
            With ofd
                ' Even with this filter, each chosen name still goes through Add2Grid, which
                ' repeats the extension and duplicate checks.
                .Filter = "CAD Drawing Files (*.dwg)|*.dwg"  'CAD ONLY
                .Title = "Select Drawing Files"
                .Multiselect = True
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    For Each ItmNam As String In .FileNames
                        Add2Grid(ItmNam)
                    Next
                    ' The grid is sorted by path after every addition, and clearing CurrentCell
                    ' removes the highlight from the first cell.
                    PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                    PrcGrd.CurrentCell = Nothing
                End If
            End With
        End Using
    End Sub

    Private Sub AddFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFol.Click
        Dim DrwDir As String '----SPECIFIES FROM FILE LISTING

        With New FolderBrowserDialog
            .Description = "Select Folder to Scan"
            .ShowNewFolderButton = False
            If .ShowDialog = Windows.Forms.DialogResult.OK Then

                DrwDir = .SelectedPath
                Dim DirFls() As String = Nothing

                ' When IncSub is unchecked, only drawings directly inside the chosen folder are
                ' listed.
                If IncSub.Checked = False Then
                    DirFls = Directory.GetFiles(DrwDir, "*.dwg", SearchOption.TopDirectoryOnly)
                Else

                    Me.Cursor = Cursors.WaitCursor
                    DoEvents()

                    DirFls = Directory.GetFiles(DrwDir, "*.dwg", SearchOption.TopDirectoryOnly)
                    Dim SrcRot As New DirectoryInfo(DrwDir)
                    ' A child folder is scanned only when its whole attribute value exactly equals
                    ' one of these numbers. The match is on the full value, not on single flags,
                    ' so any other combination leaves that folder out.
                    Dim SysLst As New List(Of Integer)({16, 17, 48, 8208, 8210, 8240})
                    For Each ChdDir As DirectoryInfo In SrcRot.GetDirectories()
                        If SysLst.Contains(ChdDir.Attributes) Then
                            ' Inside an accepted child folder every nested level is searched, and
                            ' the attribute test is not applied again below the first level.
                            Dim AddFls() As String = Directory.GetFiles(ChdDir.FullName, "*.dwg", SearchOption.AllDirectories)
                            Dim LstLst As New List(Of String)
                            If DirFls IsNot Nothing Then LstLst.AddRange(DirFls)
                            LstLst.AddRange(AddFls)
                            ' The matches from each accepted child are appended to the top-level
                            ' files, so the array keeps growing folder by folder.
                            DirFls = LstLst.ToArray
                        End If
                    Next

                    Me.Cursor = Cursors.Default
                    DoEvents()

                End If

                For Each FilNam As String In DirFls
                    Add2Grid(FilNam)
                Next

                PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                PrcGrd.CurrentCell = Nothing

            End If
        End With

    End Sub

    Private Sub AddList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddLst.Click

        'FILE PICKER
        With New OpenFileDialog
            .Title = "Select Data Source"
            .Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
            .RestoreDirectory = True
            If .ShowDialog = DialogResult.OK Then

                'READ FILE INTO LIST
                Try

                    Me.Cursor = Cursors.WaitCursor
                    PrcGrd.SuspendLayout()

                    ' Each line is taken as a path, and lines that fail SupExtStrings.IsValid are
                    ' ignored before Add2Grid applies its own filtering.
                    Using wrtLin As New StreamReader(.FileName)
                        Do While wrtLin.Peek >= 0
                            Dim FilNam As String = wrtLin.ReadLine
                            If SupExtStrings.IsValid(FilNam) Then Add2Grid(FilNam)
                        Loop
                        wrtLin.Close()
                    End Using

                Catch

                    MsgBox("Error Reading File!", MsgBoxStyle.Exclamation)

                Finally

                    ' This block runs even after a read error, so the lines added before the
                    ' failure stay in the grid, sorted, and the grid's layout is resumed.
                    PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                    PrcGrd.ResumeLayout()
                    Me.Cursor = Cursors.Default
                    DoEvents()

                End Try

                PrcGrd.CurrentCell = Nothing

            End If
        End With

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' Closes the form without processing any rows.
        Me.Close()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "SecBulkExport")
    End Sub


    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

#End Region

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' This key handler fires for the whole form only because Load sets KeyPreview.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The dark colors are applied only when DarkTheme reports one for the active editor.
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then SupExtControls.SetDark(Me)
        Me.KeyPreview = True
        IsInit = False

    End Sub

    Private Sub PrcGrd_DragDrop(sender As Object, e As DragEventArgs) Handles PrcGrd.DragDrop

        If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then

            ' Extract the data from the DataObject-Container into a string list
            Dim FileList() As String = e.Data.GetData(DataFormats.FileDrop)
            ' Every dropped item goes through Add2Grid, so dropped folders and non-drawing files
            ' are silently ignored.
            For PosCnt As Integer = 0 To FileList.Length - 1
                Add2Grid(FileList(PosCnt))
            Next
            PrcGrd.AutoResizeColumns()
            PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

        End If


    End Sub

    Private Sub PrcGrd_DragOver(sender As Object, e As DragEventArgs) Handles PrcGrd.DragOver

        ' The Copy effect is set only for file drops, so any other dragged data leaves the effect
        ' unchanged and the drop is not offered.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy

    End Sub

    Private Sub SaveList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SavLst.Click

        'FILE PICKER
        With New SaveFileDialog
            .Title = "Create Data File"
            .Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
            .RestoreDirectory = True
            If .ShowDialog = DialogResult.OK Then

                'WRITE LIST INTO FILE
                Try
                    Using wrtLin As New IO.StreamWriter(.FileName)
                        For ItmPtr As Integer = 0 To PrcGrd.Rows.Count - 1
                            ' One path per line, with no status column, which matches what AddList
                            ' reads back.
                            wrtLin.WriteLine(PrcGrd.Rows(ItmPtr).Cells(0).Value)
                        Next
                        wrtLin.Close()
                    End Using
                Catch
                    MsgBox("Error Creating File!", MsgBoxStyle.Exclamation)
                End Try

            End If
        End With
    End Sub

#Region " Support "

    ''' <summary>
    ''' Adds a path unless its extension is not .dwg, compared without regard to case, or the same
    ''' path is already listed.
    ''' </summary>
    Private Sub Add2Grid(AddNam As String)
        If Path.GetExtension(AddNam).ToUpper = ".DWG" Then
            'FILTER OUT NON CAD FILES
            Dim AddFlg As Boolean = True
            If PrcGrd.Rows.Count > 0 Then
                For RowPtr As Integer = 0 To PrcGrd.Rows.Count - 1
                    ' The duplicate check is a case-insensitive scan of every row, so C:\A.DWG and
                    ' c:\a.dwg count as the same file. The cost grows with the grid size on each
                    ' addition.
                    If UCase(AddNam) = UCase(PrcGrd.Rows(RowPtr).Cells(0).Value) Then
                        AddFlg = False
                        Exit For
                    End If
                Next
            End If
            If AddFlg Then PrcGrd.Rows.Add(AddNam)
        End If   'FILTER OUT NON CAD FILES
    End Sub

#End Region

End Class
