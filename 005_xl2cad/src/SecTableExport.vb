' Batch-exports the tables in chosen drawing files to Excel workbooks, one workbook per drawing
' and one sheet per table. The grid PrcGrd is the shared state: its first column holds the drawing
' paths, filled by the file, folder, list and drag-drop handlers through Add2Grid, and its second
' column receives a result message per row. Accept_Click walks the rows in order, checks each
' file, reads it into a side database, collects every table entity and writes the cell text with
' ClosedXML, then closes the form. SaveList and AddList write and read the path list as plain
' text, one path per line.
Imports Teigha.DatabaseServices
Imports Teigha.Runtime

''' <summary>
''' Dialog that gathers drawing paths into PrcGrd and runs the table export over them.
''' </summary>
Public Class SecTableExport
#Region "Variables..."
    ''' <summary>
    ''' Set to False at the end of MainForm_Load.
    ''' </summary>
    Private IsInit As Boolean = True
    Private Const DemMin As Int32 = 2
    Private Const DemMax As Int32 = 9
#End Region

#Region "Accept Button Click..."
    ''' <summary>
    ''' Processes every grid row in order, and a failure in one row never stops the others: skips
    ''' become a "Skipped" message and exceptions become a "Failed" message in column 1.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        'make sure we have something to do
        If PrcGrd.Rows.Count > 0 Then
            'set wait cursor
            Cursor = Cursors.WaitCursor
            ' Lets the wait cursor paint before the long loop starts.
            Call SupGenSystem.DoEvents()
            'set processing bar
            Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", PrcGrd.Rows.Count)
            ' The rows must stay as they are while DoEvents runs, and the dialog closes at the end.
            Accept.Enabled = False : AddClr.Enabled = False

            ' Idx is also the progress step, so the bar advances once per row whether the row is
            ' exported, skipped or failed.
            For Idx As Int32 = 0 To PrcGrd.Rows.Count - 1
                'initialize
                Dim NewRes As String = ""
                'highlight current row in grid
                PrcGrd.Rows(Idx).Selected = True
                ' Scrolls the current row to the top so the user can follow progress.
                PrcGrd.FirstDisplayedScrollingRowIndex = Idx
                Call SupGenSystem.DoEvents()
                'get path
                Dim DwgPth As String = CStr(PrcGrd.Rows(Idx).Cells(0).Value)
                'validity checks
                If Not IO.File.Exists(DwgPth) Then
                    ' The checks run in order and the first that fails sets NewRes; any non-empty
                    ' NewRes makes the export block below be skipped.
                    NewRes = "Skipped, Drawing File Missing!"
                ElseIf IO.File.Exists(IO.Path.ChangeExtension(DwgPth, "dwl")) Then
                    ' The lock file sits beside the drawing with the same name, e.g. C:\Jobs\A.dwg
                    ' is skipped while C:\Jobs\A.dwl exists.
                    NewRes = "Skipped, Drawing Lock Found!"
                ElseIf (IO.File.GetAttributes(DwgPth) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                    NewRes = "Skipped, Drawing is Read Only!"
                ElseIf SupExtEditor.DwgVersInt(DwgPth) > SupExtEditor.DwgVersMax() Then
                    ' Compares the drawing's version number from DwgVersInt with DwgVersMax and
                    ' skips drawings whose version is greater.
                    NewRes = "Skipped, Drawing Version Higher!"
                End If

                'run export
                If NewRes.Length = 0 Then
                    Dim BlkCnt As Int32 = 0
                    Dim LayCnt As Int32 = 0
                    Dim EntCnt As Int32 = 0

                    'update groupbox text
                    TopFrm.Text = "Processing (" & DwgPth & ")"
                    'establish database
                    Try
                    ' The drawing is read into a side database created without a default drawing,
                    ' so ReadDwgFile fills it and End Using disposes it; it is never opened as an
                    ' editor document. Any exception from here on, including a failed read, lands
                    ' in the Catch below.
                    Using SecDwg As New Database(False, False)
                        'build list of tables to convert
                        Dim CvtLst As New List(Of ObjectId)
                        'read drawing
                        Call SecDwg.ReadDwgFile(DwgPth, IO.FileShare.ReadWrite, False, vbNullString)
                        'start transaction
                        Using SecTrx As Transaction = SecDwg.TransactionManager.StartTransaction
                            'open blocktable
                            Dim SecBlk As BlockTable = DirectCast(SecTrx.GetObject(SecDwg.BlockTableId, OpenMode.ForRead), BlockTable)
                            'loop thru blocks
                            For Each BlkId As ObjectId In SecBlk
                                'open block
                                Dim SecBlkRcd As BlockTableRecord = DirectCast(SecTrx.GetObject(BlkId, OpenMode.ForRead), BlockTableRecord)
                                'loop thru block records
                                For Each EntId As ObjectId In SecBlkRcd
                                    'open entity
                                    Dim ChkEnt As Entity = DirectCast(SecTrx.GetObject(EntId, OpenMode.ForRead), Entity)
                                    'if its a table then add to list
                                    If ChkEnt.GetType.Name = "Table" Then
                                        ' Matching is by the runtime class name only, and the scan
                                        ' covers every block table record, so tables in model
                                        ' space, in layouts and inside block definitions are all
                                        ' collected before any workbook is created.
                                        Call CvtLst.Add(EntId)
                                    End If
                                Next
                            Next
                            'proceed?
                            If CvtLst.Count > 0 Then
                                'build excel file name
                                Dim NewNam As String = System.IO.Path.ChangeExtension(SupGenSystem.FileNameAppended(DwgPth, " (Tables)", ""), ".xlsx")
                                'create excel object
                                Using SecXls As Object = New ClosedXML.Excel.XLWorkbook
                                    'export tables to excel
                                    For Each TblId In CvtLst
                                        'get handle as excel sheet name
                                        Dim NewHnd As String = TblId.Handle.Value.ToString
                                        'get table object
                                        Dim NewTbl As Table = DirectCast(TblId.GetObject(OpenMode.ForRead), Table)
                                        'add new excel page
                                        Dim SecSht As Object = SecXls.Worksheets.Add(NewHnd)
                                        'loop thru cells
                                        For RowNdx As Int32 = 0 To NewTbl.Rows.Count - 1
                                            ' Sheet names are the table handle in decimal, e.g.
                                            ' handle hex 2A gives sheet "42", so each table in one
                                            ' drawing gets its own sheet. Each cell's plain text
                                            ' goes to the same position shifted by one, e.g. table
                                            ' cell (0,2) lands in sheet row 1, column 3; SecSht is
                                            ' typed Object, so Cell and Value are resolved late at
                                            ' runtime.
                                            For ColNdx As Int32 = 0 To NewTbl.Columns.Count - 1
                                                'new contents of cell
                                                Dim CelTxt As String = NewTbl.Cells(RowNdx, ColNdx).GetTextString(FormatOption.FormatOptionNone)
                                                'offset by 1 for base 0 verses base 1 excel sheet
                                                SecSht.Cell(RowNdx + 1, ColNdx + 1).Value = CelTxt
                                            Next
                                        Next
                                        'adjust widths
                                        SecSht.Columns.AdjustToContents()
                                        'save excel file
                                        SupGenSystem.BackupFile(NewNam, False)
                                        ' Saving happens inside the table loop, so the workbook
                                        ' file is written once per table and each write holds all
                                        ' sheets added so far; with three tables the third write
                                        ' holds all three. BackupFile is called on the same path
                                        ' before every write.
                                        SecXls.SaveAs(NewNam)
                                    Next
                                End Using
                                'update results
                                NewRes = "Added (" & CvtLst.Count & ") Sheets"
                            Else
                                'no tables
                                NewRes = "Skipped, Drawing Contains No Tables!"
                            End If
                            'commit transaction
                            SecTrx.Commit()
                        End Using
                    End Using
                    Catch ex As System.Exception
                        ' Only the message text is kept; the loop then continues with the next
                        ' row.
                        NewRes = "Failed, " & ex.Message
                    End Try
                End If

                'update results
                PrcGrd.Rows(Idx).Cells(1).Value = NewRes
                'increment progress
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
            Next

            'stop process bar
            Cursor = Cursors.Default
            ' DoEvents lets the default cursor paint before the progress bar is stopped.
            Call SupGenSystem.DoEvents()
            Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
            ' The form closes once every row has been processed, so the grid's result column is
            ' visible only while the run is in progress.
            Me.Close()
        Else
            'nothing to do error
            Call MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub
#End Region

#Region "Add Clear Click..."
    ''' <summary>
    ''' Empties the path list; no file on disk is touched.
    ''' </summary>
    Private Sub AddClear_Click(sender As Object, e As EventArgs) Handles AddClr.Click
        PrcGrd.Rows.Clear()
        Call SupGenSystem.DoEvents()
    End Sub
#End Region

#Region "Add Files Click..."
    ''' <summary>
    ''' Adds the picked drawings through Add2Grid, so paths already in the grid are not added twice.
    ''' </summary>
    Private Sub AddFiles_Click(sender As Object, e As EventArgs) Handles AddFil.Click
        Using NewDlg As New OpenFileDialog
            NewDlg.Filter = "CAD Drawing Files (*.dwg)|*.dwg"
            NewDlg.Title = "Select Drawing Files"
            NewDlg.Multiselect = True
            If NewDlg.ShowDialog() = DialogResult.OK Then
                For Each FilNam In NewDlg.FileNames
                    Call Add2Grid(FilNam)
                Next
                'resort
                PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                ' Clears the current cell so no row stays highlighted after the sort.
                PrcGrd.CurrentCell = Nothing
            End If
        End Using
    End Sub
#End Region

#Region "Add Folder Click..."
    ''' <summary>
    ''' Adds the drawings directly in the chosen folder, and with IncSub checked also those under
    ''' accepted subfolders.
    ''' </summary>
    Private Sub AddFolder_Click(sender As Object, e As EventArgs) Handles AddFol.Click
        'get folder path
        Dim NewDlg As New FolderBrowserDialog
        With NewDlg
            .Description = "Select Folder to Scan"
            .ShowNewFolderButton = False
        End With
        Dim NewRes As DialogResult = NewDlg.ShowDialog
        If NewRes = DialogResult.OK Then
            Dim DirPth As String = NewDlg.SelectedPath
            Dim FilSet() As String = Nothing
            'include subfolders
            If Not IncSub.Checked Then
                'look in one folder
                FilSet = IO.Directory.GetFiles(Path:=DirPth, searchPattern:="*.dwg", searchOption:=IO.SearchOption.TopDirectoryOnly)
            Else
                'set wait cursor
                Cursor = Cursors.WaitCursor
                ' With subfolders included, each direct subfolder is accepted only when its
                ' attribute value equals one of the listed combinations exactly; e.g. Directory
                ' plus Hidden (16 + 2 = 18) is not listed, so that folder and everything below it
                ' are skipped. Inside an accepted subfolder, AllDirectories takes every nested
                ' folder with no further attribute check.
                Call SupGenSystem.DoEvents()
                'create directory Info object
                Dim TarDir As New IO.DirectoryInfo(DirPth)
                'list of allowed folder attribute sets
                Dim AtrSet As New List(Of Int32)({
                                                 IO.FileAttributes.Directory _
                                                 , IO.FileAttributes.Directory + IO.FileAttributes.ReadOnly _
                                                 , IO.FileAttributes.Directory + IO.FileAttributes.Archive _
                                                 , IO.FileAttributes.Directory + IO.FileAttributes.NotContentIndexed _
                                                 , IO.FileAttributes.Directory + IO.FileAttributes.NotContentIndexed + IO.FileAttributes.Hidden _
                                                 , IO.FileAttributes.Directory + IO.FileAttributes.NotContentIndexed + IO.FileAttributes.Archive _
                                                  })
                'start with drawings in the chosen folder itself
                FilSet = IO.Directory.GetFiles(DirPth, "*.dwg", IO.SearchOption.TopDirectoryOnly)
                'loop thru sub directories
                For Each TegDir As IO.DirectoryInfo In TarDir.GetDirectories
                    'continue if dir matches allowed attributes
                    If AtrSet.Contains(TegDir.Attributes) Then
                        'get dwg files
                        Dim TmpLst() As String = IO.Directory.GetFiles(TegDir.FullName, "*.dwg", IO.SearchOption.AllDirectories)
                        'add files to main list
                        Dim TmpGrp As New List(Of String)
                        ' FilSet starts with the drawings directly in the chosen folder, and each
                        ' accepted subfolder adds its drawings to it.
                        If FilSet IsNot Nothing Then
                            TmpGrp.AddRange(FilSet)
                        End If
                        TmpGrp.AddRange(TmpLst)
                        ' The array is rebuilt for each accepted subfolder, keeping the earlier
                        ' paths first and appending the new ones.
                        FilSet = TmpGrp.ToArray
                    End If
                Next

                'clear wait cursor
                Cursor = Cursors.Default
                Call SupGenSystem.DoEvents()
            End If

            'add files to grid
            If FilSet IsNot Nothing Then
                ' Duplicates and non-DWG names are filtered by Add2Grid, so overlapping entries
                ' here are harmless.
                For Each FilPth In FilSet
                    Call Add2Grid(FilPth)
                Next
            End If

            'resort
            PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
            PrcGrd.CurrentCell = Nothing
        End If
    End Sub
#End Region

#Region "Add List Click..."
    ''' <summary>
    ''' Reads a text file written by SaveList or by hand, adding one path per line; lines rejected
    ''' by IsValid are ignored.
    ''' </summary>
    Private Sub AddList_Click(sender As Object, e As EventArgs) Handles AddLst.Click
        Dim FilDlg As New OpenFileDialog
        With FilDlg
            .Title = "Select Data Source"
            .Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
            .RestoreDirectory = True
        End With
        If FilDlg.ShowDialog = DialogResult.OK Then
            Try
                'set wait cursor
                Cursor = Cursors.WaitCursor
                ' Layout is suspended while rows are added and resumed in the Finally block, so it
                ' resumes even when reading fails.
                PrcGrd.SuspendLayout()
                Using SR As New IO.StreamReader(FilDlg.FileName)
                    While SR.Peek >= 0
                        Dim strread As String = SR.ReadLine()
                        If strread.IsValid Then
                            Call Add2Grid(strread)
                        End If
                    End While
                    SR.Close()
                End Using
            Catch
                ' Rows added before the error stay in the grid.
                Call MsgBox("Error Reading File!", MsgBoxStyle.Exclamation)
            Finally
                ' The sort runs on both success and failure, so the partial list is sorted too.
                PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                PrcGrd.ResumeLayout()
                Cursor = Cursors.Default
                Call SupGenSystem.DoEvents()
            End Try
            PrcGrd.CurrentCell = Nothing
        End If
    End Sub
#End Region

#Region "Cancel Button Click..."
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
#End Region

#Region "Help Button Click..."
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), "SecTableExport")
    End Sub
#End Region

#Region "Form Events..."
#Region "Form Closing..."
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub
#End Region

#Region "Key Down..."
    ' this is needed for the key preview event
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' This is one way to check for a specific key press
        If e.KeyCode = Keys.Escape Then Call Me.Close()
    End Sub
#End Region

#Region "Form Load..."
    ''' <summary>
    ''' Applies the dark theme when the editor reports one.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        'apply theme
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) Then
            ' KeyPreview is set just below so that MainForm_KeyDown sees Escape even while a child
            ' control has focus.
            SupExtControls.SetDark(Me)
        End If
        'so I can intercept key presses
        Me.KeyPreview = True
        'allow events now that all are initialized
        IsInit = False
    End Sub
#End Region
#End Region

#Region "Progress Drag Drop..."
    ''' <summary>
    ''' Dropped folders and files without a .dwg extension are ignored by Add2Grid; columns are
    ''' resized to fit the new paths before sorting.
    ''' </summary>
    Private Sub PrcGrd_DragDrop(sender As Object, e As DragEventArgs) Handles PrcGrd.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim FilPth() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
            For FilNdx As Int32 = 0 To FilPth.Length - 1
                Call Add2Grid(FilPth(FilNdx))
            Next
            PrcGrd.AutoResizeColumns()
            'resort
            PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        End If
    End Sub

    ''' <summary>
    ''' The Copy effect is set only for file drops; for other data it stays as it was, so those
    ''' drops are refused.
    ''' </summary>
    Private Sub PrcGrd_DragOver(sender As Object, e As DragEventArgs) Handles PrcGrd.DragOver
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub
#End Region

#Region "Save List Click..."
    ''' <summary>
    ''' Writes column 0 of every row, one path per line, in the format AddList reads back.
    ''' </summary>
    Private Sub SaveList_Click(sender As Object, e As EventArgs) Handles SavLst.Click
        'get output path for text file
        Dim SndDlg As New SaveFileDialog
        With SndDlg
            .Title = "Create Data File"
            .Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
            .RestoreDirectory = True
        End With
        'write contents to text
        If SndDlg.ShowDialog = DialogResult.OK Then
            Try
                Using SW As New IO.StreamWriter(SndDlg.FileName)
                    'write all files
                    For cntr As Int32 = 0 To PrcGrd.Rows.Count - 1
                        SW.WriteLine(PrcGrd.Rows(cntr).Cells(0).Value)
                    Next
                    'close for use
                    SW.Close()
                End Using
            Catch
                Call MsgBox("Error Creating File!", MsgBoxStyle.Exclamation)
            End Try
        End If
    End Sub
#End Region

#Region "Supports..."
    ''' <summary>
    ''' Adds a path only when its extension is .dwg in any letter case and no existing row holds the
    ''' same path ignoring case, e.g. "C:\A.DWG" is rejected when "c:\a.dwg" is already listed. The
    ''' file's existence is not checked here; Accept_Click checks it.
    ''' </summary>
    Private Sub Add2Grid(AddNam As String)
        'only process if DWG file
        If IO.Path.GetExtension(AddNam).ToUpper = ".DWG" Then
            'assume add
            Dim AddFlg As Boolean = True
            'row index for duplicate check
            Dim AddVal As Int32 = 0
            ' The duplicate check scans every row, so each add costs time in proportion to the
            ' grid size.
            If PrcGrd.Rows.Count > 0 Then
                For AddVal = 0 To PrcGrd.Rows.Count - 1
                    'skip if file is already listed
                    If UCase(AddNam) = UCase(PrcGrd.Rows(AddVal).Cells(0).Value) Then
                        ' The first match is enough to reject the path, so the scan stops there.
                        AddFlg = False
                        Exit For
                    End If
                Next
            End If

            'add if OK
            If AddFlg Then
                'add to grid
                PrcGrd.Rows.Add(AddNam)

            End If
        End If
    End Sub

#End Region
End Class
