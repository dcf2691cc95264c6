' Collects drawing paths into a grid and, on Accept, exports every table in each drawing to an
' Excel workbook saved beside it. Paths come from a file dialog, a folder scan, a saved text list
' or drag-and-drop. All of them pass through Add2Grid, which keeps only .dwg names and drops
' duplicates. Column 0 of PrcGrd holds the path, and Accept writes each drawing's outcome into
' column 1. ActEdt is handed to the progress, help and theme helpers.
Imports System.ComponentModel
Imports System.IO
Public Class SecTableExport

#Region "Private Variables"
    ''' <summary>
    ''' Starts True and is cleared only at the end of MainForm_Load, after theming is applied.
    ''' </summary>
    Private IsInit As Boolean = True        'Initialization Indicator
    Private Const DemMin As Integer = 2     'Form Width Minimum
    Private Const DemMax As Integer = 9     'Form Height Minimum
#End Region

#Region "Primary Event Handlers"

    'Process Files
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' An empty grid only shows a message. Otherwise rows are processed top to bottom in their
        ' current sorted order.
        If PrcGrd.Rows.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor : DoEvents()
            ' The Accept and AddClr buttons stay disabled for the whole loop, so the list can't be
            ' cleared or processed again mid-run.
            Accept.Enabled = False : AddClr.Enabled = False
            ' The progress range equals the row count, and ProgressBump runs once per row whether
            ' that row was skipped, failed or exported.
            ProgressInit(ActEdt, "Processing:", PrcGrd.Rows.Count)
            For Itm As Integer = 0 To PrcGrd.Rows.Count - 1
                Dim Res As String = ""
                PrcGrd.Rows(Itm).Selected = True
                PrcGrd.FirstDisplayedScrollingRowIndex = Itm : DoEvents()
                Dim PrcNam As String = PrcGrd.Rows(Itm).Cells(0).Value
                ' The checks stop at the first match, and an empty Res means the drawing passed
                ' all four. A .dwl file with the drawing's base name counts as a lock.
                If Not System.IO.File.Exists(PrcNam) Then
                    Res = "Skipped, Drawing File Missing!"
                ElseIf System.IO.File.Exists(System.IO.Path.ChangeExtension(PrcNam, ".dwl")) Then
                    Res = "Skipped, Drawing Lock Found!"
                ElseIf (System.IO.File.GetAttributes(PrcNam) And System.IO.FileAttributes.ReadOnly) _
                    = System.IO.FileAttributes.ReadOnly Then
                    Res = "Skipped, Drawing is Read Only!"
                ElseIf DwgVersInt(PrcNam) > DwgVersMax() Then
                    Res = "Skipped, Drawing Version Higher!"
                End If
                If Res.Length = 0 Then
                    Dim TblHit As Integer = 0 'Count Tables
                    Dim WksHit As Integer = 0 'Count Bookmarks
                    TopFrm.Text = "Processing (" + PrcNam + ")"
                    Try
                    ' The database is built empty and not tied to an open document, then filled by
                    ' ReadDwgFile. The drawing is read only and never saved back.
                    Using DwgDbase As New Autodesk.AutoCAD.DatabaseServices.Database(False, False)
                        Dim OnlyTbls As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
                        DwgDbase.ReadDwgFile(PrcNam, IO.FileShare.ReadWrite, False, Nothing)
                        Using DwgTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = _
                                DwgDbase.TransactionManager.StartTransaction()
                            Dim BlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                            BlkTbl = DwgTrans.GetObject(DwgDbase.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                            ' Walks every block table record, so tables in layouts and block
                            ' definitions are collected along with model space ones.
                            For Each BlkId As Autodesk.AutoCAD.DatabaseServices.ObjectId In BlkTbl
                                Dim BlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                                BlkTblRcd = DwgTrans.GetObject(BlkId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                For Each EntId As Autodesk.AutoCAD.DatabaseServices.ObjectId In BlkTblRcd
                                    Dim Enty As Autodesk.AutoCAD.DatabaseServices.Entity
                                    Enty = DwgTrans.GetObject(EntId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                    ' Matching is on the exact runtime type name, so only objects
                                    ' whose class is named Table are gathered.
                                    If Enty.GetType.Name = "Table" Then
                                        OnlyTbls.Add(EntId)
                                    End If
                                Next
                            Next
                            If OnlyTbls.Count > 0 Then
                                ' The output name comes from FileNameAppended with " (Tables)",
                                ' and its extension is then forced to .xlsx.
                                Dim DefNam As String = System.IO.Path.ChangeExtension(FileNameAppended(PrcNam, " (Tables)", ""), ".xlsx")
                                ' Declared As Object, so the ClosedXML members below are bound at
                                ' run time.
                                Using XlsNew As Object = New ClosedXML.Excel.XLWorkbook
                                    For Each CurId As Autodesk.AutoCAD.DatabaseServices.ObjectId In OnlyTbls
                                        Dim CurNam As String
                                        Dim CurSht As Object
                                        Dim CurTab As Autodesk.AutoCAD.DatabaseServices.Table
                                        ' Each sheet is named with the table's handle value in
                                        ' decimal, e.g. value 1234 gives sheet "1234". Handles are
                                        ' unique within one drawing, so sheet names don't clash.
                                        CurNam = CurId.Handle.Value.ToString
                                        ' Opens through the transaction started above, which is
                                        ' still the top transaction on this database.
                                        CurTab = CurId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                        CurSht = XlsNew.Worksheets.Add(CurNam)
                                        ' Table cells are zero-based and worksheet cells
                                        ' one-based, so table cell (0,0) lands in row 1, column 1.
                                        For CurRow As Integer = 0 To CurTab.Rows.Count - 1
                                            For CurCol As Integer = 0 To CurTab.Columns.Count - 1
                                                Dim CelTxt As String = CurTab.Cells(CurRow, CurCol).GetTextString(Autodesk.AutoCAD.DatabaseServices.FormatOption.FormatOptionNone)
                                                CurSht.Cell(CurRow + 1, CurCol + 1).Value = CelTxt
                                            Next
                                        Next
                                        CurSht.Columns.AdjustToContents()
                                        ' The backup and save sit inside the table loop, so the
                                        ' workbook is written once per table. With three tables
                                        ' there are three saves, and the last one holds all three
                                        ' sheets.
                                        BackupFile(DefNam, False)
                                        XlsNew.SaveAs(DefNam)
                                    Next
                                End Using
                                ' The count is the number of Table entities found, which is also
                                ' the number of sheets added.
                                Res = "Added (" + CStr(OnlyTbls.Count) + ") Sheets"
                            Else
                                Res = "Skipped, Drawing Contains No Tables!"
                            End If
                            ' Ends the transaction. Every object was opened ForRead, so no change
                            ' is made to the drawing.
                            DwgTrans.Commit()
                        End Using : End Using
                    Catch ex As Exception
                        ' Any exception while reading the drawing or writing the workbook is
                        ' recorded on that row only, and the loop moves on to the next drawing.
                        Res = "Failed, " & ex.Message
                    End Try
                End If
                PrcGrd.Rows(Itm).Cells(1).Value = Res
                ProgressBump(ActEdt)
            Next
            Me.Cursor = Cursors.Default : DoEvents()
            Accept.Enabled = True : AddClr.Enabled = True
            ProgressStop(ActEdt)
            Me.Close()
        Else
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    'Clear List
    Private Sub AddClear_Click(sender As Object, e As EventArgs) Handles AddClr.Click
        ' Only empties the grid; no files are touched.
        PrcGrd.Rows.Clear()
        DoEvents()
    End Sub

    'Add Files
    Private Sub AddFiles_Click(sender As Object, e As EventArgs) Handles AddFil.Click
        ' The dialog filter already limits picks to .dwg, and Add2Grid still drops duplicates. The
        ' grid is then re-sorted, and clearing CurrentCell removes the selection highlight.
        Using PrcUpd As New OpenFileDialog
            PrcUpd.Filter = "CAD Drawing Files (*.dwg)|*.dwg"
            PrcUpd.Title = "Select Drawing Files"
            PrcUpd.Multiselect = True
            If PrcUpd.ShowDialog() = DialogResult.OK Then
                For Each FilNam As String In PrcUpd.FileNames
                    Add2Grid(FilNam)
                Next
                PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                PrcGrd.CurrentCell = Nothing
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Without IncSub only the chosen folder's own drawings are taken. With IncSub, each immediate
    ''' subfolder whose attributes match the list is scanned with every level below it, and other
    ''' subfolders are skipped entirely.
    ''' </summary>
    Private Sub AddFolder_Click(sender As Object, e As EventArgs) Handles AddFol.Click
        Dim Fol2Add As String
        Dim Drw2Add As String()
        Dim PrcUpd As New FolderBrowserDialog
        PrcUpd.Description = "Select Folder to Scan"
        PrcUpd.ShowNewFolderButton = False
        If PrcUpd.ShowDialog = DialogResult.OK Then
            Fol2Add = PrcUpd.SelectedPath
            Drw2Add = Nothing
            If Not IncSub.Checked Then
                Drw2Add = Directory.GetFiles(Fol2Add, "*.dwg", SearchOption.TopDirectoryOnly)
            Else
                Me.Cursor = Cursors.WaitCursor : DoEvents()
                Dim mainDirectory As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(Fol2Add)
                Drw2Add = Directory.GetFiles(Fol2Add, "*.dwg", SearchOption.TopDirectoryOnly)
                Dim ValAtr As List(Of Integer) = _
                    New List(Of Integer)(New Integer() {&H10, &H11, &H30, &H2010, &H2012, &H2030})
                For Each subDirectory As System.IO.DirectoryInfo In _
                    mainDirectory.GetDirectories()
                    ' Attributes are compared as a whole value against the list, so a folder
                    ' carrying any extra flag fails the test.
                    If ValAtr.Contains(subDirectory.Attributes) Then
                        Dim PrcFil As String() = Directory.GetFiles(subDirectory.FullName, "*.dwg", SearchOption.AllDirectories)
                        Dim TmpLst As New List(Of String)
                        ' Drw2Add already holds the chosen folder's own drawings, and the merge
                        ' still checks it first.
                        If Drw2Add IsNot Nothing Then TmpLst.AddRange(Drw2Add)
                        TmpLst.AddRange(PrcFil)
                        ' The array is rebuilt for each qualifying subfolder, adding that folder's
                        ' drawings after those already gathered.
                        Drw2Add = TmpLst.ToArray
                    End If
                Next
                Me.Cursor = Cursors.Default : DoEvents()
            End If
            ' Drw2Add is checked before use.
            If Drw2Add IsNot Nothing Then
                For Each FilNam As String In Drw2Add
                    Add2Grid(FilNam)
                Next
            End If
            PrcGrd.Sort(PrcGrd.Columns(0), ListSortDirection.Ascending)
            PrcGrd.CurrentCell = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reads a text list one path per line, the same format SaveList writes. Only lines IsValid
    ''' accepts reach Add2Grid.
    ''' </summary>
    Private Sub AddList_Click(sender As Object, e As EventArgs) Handles AddLst.Click
        Dim Res As String
        Dim PrcUpd As New OpenFileDialog
        PrcUpd.Title = "Select Data Source"
        PrcUpd.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
        PrcUpd.RestoreDirectory = True
        If PrcUpd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                Me.Cursor = Cursors.WaitCursor
                PrcGrd.SuspendLayout()
                Using rdr As New System.IO.StreamReader(PrcUpd.FileName)
                    Do While rdr.Peek >= 0
                        Res = rdr.ReadLine
                        If IsValid(Res) Then Add2Grid(Res)
                    Loop
                    rdr.Close()
                End Using
            Catch
                MsgBox("Error Reading File!", MsgBoxStyle.Exclamation)
            Finally
                ' Sorting and ResumeLayout sit in Finally, so the grid is restored even after a
                ' read error. Rows added before the error stay in the list.
                PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                PrcGrd.ResumeLayout()
                Me.Cursor = Cursors.Default
                DoEvents()
            End Try
            PrcGrd.CurrentCell = Nothing
        End If
    End Sub

    'Cancel
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    'show Help
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Opens help for the "SecTableExport" topic, using ActEdt.
        ShowHelp(ActEdt, "SecTableExport")
    End Sub

#End Region

#Region "Secondary Event Handlers"

    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    'Check Keystrokes
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape reaches the form because KeyPreview is turned on in MainForm_Load.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    'Initialize Form Elements
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The dark theme is applied to the whole form before IsInit is cleared.
        Dim frm As Control = Me : If DarkTheme(ActEdt) Then SetDark(frm)
        Me.KeyPreview = True
        IsInit = False
    End Sub

    'Drop Items to Grid
    Private Sub PrcGrd_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles PrcGrd.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Folders and non-.dwg files in the drop are passed along too, but Add2Grid ignores
            ' any name without a .dwg extension.
            Dim MyFiles() As String = e.Data.GetData(DataFormats.FileDrop)
            For Itm As Integer = 0 To MyFiles.Length - 1
                Add2Grid(MyFiles(Itm))
            Next
            PrcGrd.AutoResizeColumns()
            PrcGrd.Sort(PrcGrd.Columns(0), ListSortDirection.Ascending)
        End If
    End Sub

    'Drag Items to Grid
    Private Sub PrcGrd_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles PrcGrd.DragOver
        ' Only file drops get the Copy effect, so other dragged data can't be dropped on the grid.
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then e.Effect = DragDropEffects.Copy
    End Sub

    'Save List
    Private Sub SaveList_Click(sender As Object, e As EventArgs) Handles SavLst.Click
        Dim PrcUpd As New SaveFileDialog
        PrcUpd.Title = "Create Data File"
        PrcUpd.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
        PrcUpd.RestoreDirectory = True
        If PrcUpd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                Using wtr As New System.IO.StreamWriter(PrcUpd.FileName)
                    For Inx As Integer = 0 To PrcGrd.Rows.Count - 1
                        ' Only column 0 is written, so results from a run are not saved, and
                        ' AddList can read the file back.
                        wtr.WriteLine(PrcGrd.Rows(Inx).Cells(0).Value)
                    Next
                    wtr.Close()
                End Using
            Catch
                MsgBox("Error Creating File!", MsgBoxStyle.Exclamation)
            End Try
        End If
    End Sub

#End Region

#Region "Personal Methods"
    Private Sub Add2Grid(ByVal AddNam As String)
        ' The extension test ignores case, e.g. "Plan.DWG" is accepted.
        If System.IO.Path.GetExtension(AddNam).ToUpper = ".DWG" Then
            Dim Itm As Integer
            Dim Add As Boolean = True
            If PrcGrd.Rows.Count > 0 Then
                For Itm = 0 To PrcGrd.Rows.Count - 1
                    ' The duplicate check compares full path strings without regard to case, e.g.
                    ' "c:\a\x.dwg" is dropped if "C:\A\X.DWG" is already listed. Two different
                    ' spellings of the same file would both be added.
                    If UCase(AddNam) = UCase(PrcGrd.Rows(Itm).Cells(0).Value) Then
                        Add = False : Exit For
                    End If
                Next
            End If
            If Add Then PrcGrd.Rows.Add(AddNam)
        End If
    End Sub

#End Region


End Class
