' A WinForms dialog that builds a list of drawing files and exports every block reference found in
' their layouts into the running Excel workbook, with one worksheet per block name. The user fills
' SrcLst from files, folders or a saved text list, and can optionally scan those files to fill
' ResLst with block names to tick. Accept then opens each drawing as a side database, filters the
' references, and creates or reuses a sheet whose header row fixes the column for each attribute
' tag. The Excel selection on each sheet serves as the row cursor, so rows are appended wherever
' that sheet's selection points.
Imports System.IO
Imports Autodesk
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

Public Class SecBlokScan

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' With an empty source list the handler jumps past everything, including the cursor
        ' changes, so nothing is touched.
        If SrcLst.Items.Count = 0 Then GoTo Finish
        Cursor = Cursors.WaitCursor
        DoEvents()
        Try
            ' Seeded with the names of sheets already in the workbook, so a block whose name
            ' matches an existing sheet reuses that sheet and its header row instead of getting a
            ' new one.
            Dim ProcessedBlocks As New List(Of String)
            ' Attaches to an already running Excel. If none is running, GetObject throws and the
            ' Catch reports the error and ends the run with nothing written.
            Dim MyBook As Object = GetObject(Nothing, "Excel.Application")
            For Sh As Integer = 1 To MyBook.ActiveWorkbook.Sheets.Count
                ProcessedBlocks.Add(MyBook.ActiveWorkbook.Sheets(Sh).Name)
            Next Sh
            For Each FileName As String In SrcLst.Items
                ' Drawings whose DwgVersInt exceeds DwgVersMax are skipped with a message in the
                ' editor, and the rest of the list still runs.
                If SupExtEditor.DwgVersInt(FileName) > SupExtEditor.DwgVersMax() Then
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "[" & Path.GetFileName(FileName) & "] Incompatible Drawing!", True)
                    GoTo NextFile
                End If
                ' Side database built empty and with no document, then filled from the file; both
                ' Using blocks dispose the database and transaction for each file, even on an
                ' exception.
                Using BlkDat As New Database(False, True)
                Using blockTrans As Transaction = BlkDat.TransactionManager.StartTransaction
                    BlkDat.ReadDwgFile(FileName, FileShare.ReadWrite, True, "")
                    ' ObjectId.GetObject opens through the database's top transaction, which here
                    ' is blockTrans.
                    Dim blkTable As BlockTable = BlkDat.BlockTableId.GetObject(OpenMode.ForRead)
                    For Each block As ObjectId In blkTable
                        Dim blkRecord As BlockTableRecord = blockTrans.GetObject(block, OpenMode.ForRead)
                        ' Only layout records (model space and paper space layouts) are walked, so
                        ' only references placed directly in a layout are exported; references
                        ' nested inside other block definitions are never visited.
                        If Not blkRecord.IsLayout Then Continue For
                        For Each objId As ObjectId In blkRecord
                            Dim ent As Entity = blockTrans.GetObject(objId, OpenMode.ForRead)
                            If TypeOf ent Is BlockReference Then
                                ' Find Blocks based on Name
                                Dim br As BlockReference = ent
                                Dim brct As BlockTableRecord = blockTrans.GetObject(br.BlockTableRecord, OpenMode.ForRead)

                                ' A reference whose definition is anonymous (its name starts with
                                ' "*") is skipped.
                                If brct.Name.StartsWith("*") Then GoTo NextObjID
                                If brct.Name.ToUpper = "ADCADD_ZZ" Then GoTo NextObjID
                                ' With BlkRes unchecked every name passes; with it checked, only
                                ' names ticked in ResLst pass, matched exactly as BlkScn listed
                                ' them.
                                If Not (BlkRes.Checked = False Or ResLst.CheckedItems.Contains(brct.Name)) Then GoTo NextObjID
                                Dim NewSheet As Object = Nothing
                                Dim SheetName As String = brct.Name
                                ' A new sheet gets Handle, Block Name and X/Y/Z in columns 1 to 5,
                                ' then the definition's attribute tags in order, then *DWGNAME*
                                ' and *DWGPATH*. Example: tags A and B go to columns 6 and 7,
                                ' *DWGNAME* to 8 and *DWGPATH* to 9.
                                If Not ProcessedBlocks.Contains(SheetName) Then
                                    NewSheet = MyBook.ActiveWorkbook.WorkSheets.Add()
                                    ' Excel rejects sheet names over 31 characters or with certain
                                    ' characters; that throws and the Catch ends the run.
                                    NewSheet.Name = SheetName
                                    ' Set Header
                                    NewSheet.Cells(1, 1).Value = "Handle"
                                    NewSheet.Cells(1, 2).Value = "Block Name"
                                    NewSheet.Cells(1, 3).Value = "X-Value"
                                    NewSheet.Cells(1, 4).Value = "Y-Value"
                                    NewSheet.Cells(1, 5).Value = "Z-Value"
                                    ' Add Standard Info textstring Headers
                                    Dim CurCol As Integer = 6
                                    If brct.HasAttributeDefinitions Then
                                        For Each defId As ObjectId In brct
                                            Dim obj As Entity = blockTrans.GetObject(defId, OpenMode.ForRead)
                                            If TypeOf obj Is AttributeDefinition Then
                                                Dim AD As AttributeDefinition = obj
                                                NewSheet.Cells(1, CurCol).Value = AD.Tag
                                                CurCol += 1
                                            End If
                                        Next
                                    End If
                                    NewSheet.Cells(1, CurCol).Value = "*DWGNAME*"
                                    CurCol += 1
                                    NewSheet.Cells(1, CurCol).Value = "*DWGPATH*"
                                    ' The added sheet becomes active with its selection at row 1,
                                    ' so this moves the row cursor to row 2, just under the
                                    ' header.
                                    NewSheet.Cells(MyBook.Selection.Row + 1, 1).Activate
                                    ProcessedBlocks.Add(SheetName)
                                Else
                                    NewSheet = MyBook.ActiveWorkbook.WorkSheets(SheetName)
                                    ' Activating an existing sheet restores that sheet's own
                                    ' selection, and the next row is written at whatever row is
                                    ' selected there.
                                    NewSheet.Activate()
                                End If
                                Dim CurRow As Integer = MyBook.Selection.Row
                                ' Add DWG ID and Block Name
                                NewSheet.Cells(CurRow, 1).Value = br.Handle.Value.ToString
                                NewSheet.Cells(CurRow, 1).AddComment(Hex(br.Handle.Value))
                                NewSheet.Cells(CurRow, 2).Value = SheetName
                                ' Full path of the source drawing is attached as a comment on the
                                ' block-name cell.
                                NewSheet.Cells(CurRow, 2).AddComment(FileName)
                                ' Import X-Value
                                NewSheet.Cells(CurRow, 3).Value = br.Position.X.ToString
                                ' Import Y-Value
                                NewSheet.Cells(CurRow, 4).Value = br.Position.Y.ToString
                                ' Import Z-Value
                                NewSheet.Cells(CurRow, 5).Value = br.Position.Z.ToString
                                ' Add Standard Info textstring Values
                                If br.AttributeCollection.Count > 0 Then
                                    ' Each attribute's tag is matched case-insensitively against
                                    ' header columns 6 to 255, and the first match receives the
                                    ' value. Tags missing from the header, for example when a
                                    ' later drawing's definition has extra attributes, are
                                    ' dropped.
                                    For Each attId As ObjectId In br.AttributeCollection
                                        Dim attRef As AttributeReference = blockTrans.GetObject(attId, OpenMode.ForRead)
                                        For I As Integer = 6 To 255
                                            If UCase(NewSheet.Cells(1, I).Value) = attRef.Tag.ToUpper Then
                                                ' Text format keeps values such as leading zeros or
                                                ' numeric-looking codes exactly as typed in the
                                                ' drawing.
                                                NewSheet.Cells(CurRow, I).NumberFormat = "@" 'treat as strings
                                                ' AttributeReference derives from DBText, so the
                                                ' cast reads its TextString.
                                                NewSheet.Cells(CurRow, I).Value = CType(attRef, DBText).TextString
                                                Exit For
                                            End If
                                        Next
                                    Next
                                End If
                                ' Add Dwg Name
                                For I As Integer = 5 To 255
                                    ' Scanning from column 5 finds *DWGNAME* before *DWGPATH*, and
                                    ' the loop stops once the path is written. The leading
                                    ' apostrophe makes Excel store the file name as text.
                                    If UCase(NewSheet.Cells(1, I).Value) = "*DWGNAME*" Then
                                        NewSheet.Cells(CurRow, I).Value = "'" & Path.GetFileName(FileName)
                                    ElseIf UCase(NewSheet.Cells(1, I).Value) = "*DWGPATH*" Then
                                        NewSheet.Cells(CurRow, I).Value = Path.GetDirectoryName(FileName)
                                        Exit For
                                    End If
                                Next
                                NewSheet.Cells(MyBook.Selection.Row + 1, 1).Activate
                            End If
NextObjID:
                        Next objId
                    Next block
                End Using
                End Using
NextFile:
            Next FileName
        Catch ex As Exception
            ' Any failure, such as no running Excel, an unreadable drawing or a rejected sheet
            ' name, ends the whole run here; rows already written stay in the workbook.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        ' Any exception goes to the Catch above, which shows its message. The run stops at the
        ' failing block, and rows already written stay in the workbook.
        Cursor = Cursors.Default
        DoEvents()
Finish:
    End Sub
    ''' <summary>
    ''' Clears only the source list; ticked names in ResLst are kept.
    ''' </summary>
    Private Sub AddClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddClr.Click
        SrcLst.Items.Clear()
    End Sub
    ''' <summary>
    ''' Reads one path per line in the system default encoding, with no trimming or existence check,
    ''' and skips lines already in the list; pairs with AddSavList_Click for reuse.
    ''' </summary>
    Private Sub AddTxtList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddLst.Click
        With New OpenFileDialog
            .Title = "Select Data Source"
            .Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
            .RestoreDirectory = True
            If .ShowDialog() = DialogResult.OK Then
                Using strRead As New System.IO.StreamReader(.FileName, System.Text.Encoding.Default)
                    While strRead.Peek >= 0
                        Dim ItmStr As String = strRead.ReadLine()
                        If Not SrcLst.Items.Contains(ItmStr) Then SrcLst.Items.Add(ItmStr)
                    End While
                    strRead.Close()
                End Using
            End If
        End With
    End Sub
    ''' <summary>
    ''' Overwrites the chosen file with one list entry per line, in the same encoding
    ''' AddTxtList_Click reads.
    ''' </summary>
    Private Sub AddSavList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSav.Click
        With New SaveFileDialog
            .Title = "Create Data File"
            .Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
            .RestoreDirectory = True
            If .ShowDialog() = DialogResult.OK Then
                Using strWrite As New StreamWriter(.FileName, False, System.Text.Encoding.Default)
                    For i As Integer = 0 To SrcLst.Items.Count - 1
                        strWrite.WriteLine(SrcLst.Items(i))
                    Next i
                    strWrite.Close()
                End Using
            End If
        End With
    End Sub
    ''' <summary>
    ''' Adds each picked drawing unless it is already listed, matching paths by exact string.
    ''' </summary>
    Private Sub AddFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFil.Click
        Using AddFiles As New OpenFileDialog
            AddFiles.Filter = "CAD Drawing Files (*.dwg)|*.dwg"
            AddFiles.Title = "Select Drawing File(s)"
            AddFiles.Multiselect = True
            If AddFiles.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                For Each FileName As String In AddFiles.FileNames
                    If Not SrcLst.Items.Contains(FileName) Then SrcLst.Items.Add(FileName)
                Next
            End If
        End Using
    End Sub
    ''' <summary>
    ''' IncSub chooses between the top folder only and all subfolders. A three-character extension
    ''' pattern such as "*.dwg" in Directory.GetFiles also matches longer extensions that begin with
    ''' "dwg".
    ''' </summary>
    Private Sub AddFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFol.Click
        Dim FolderPath As String
        With New FolderBrowserDialog
            .Description = "Select Folder to Scan"
            .ShowNewFolderButton = False
            If .ShowDialog() = DialogResult.OK Then
                FolderPath = .SelectedPath
                'create array to store directory info
                Dim ImportFiles As String()
                If Me.IncSub.Checked = False Then
                    ImportFiles = Directory.GetFiles(FolderPath, "*.dwg", SearchOption.TopDirectoryOnly)
                Else
                    ImportFiles = Directory.GetFiles(FolderPath, "*.dwg", SearchOption.AllDirectories)
                End If
                For Each FileName As String In ImportFiles
                    If Not SrcLst.Items.Contains(FileName) Then SrcLst.Items.Add(FileName)
                Next FileName
            End If
        End With
    End Sub
    ''' <summary>
    ''' Block-picking controls are usable only while restriction is on, matching how Accept filters
    ''' on BlkRes.
    ''' </summary>
    Private Sub BlkRes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkRes.CheckedChanged
        If BlkRes.Checked = True Then
            Me.BlkScn.Enabled = True
            Me.ResLst.Enabled = True
            Me.SelAll.Enabled = True
            Me.ClrAll.Enabled = True
        Else
            Me.BlkScn.Enabled = False
            Me.ResLst.Enabled = False
            Me.SelAll.Enabled = False
            Me.ClrAll.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds ResLst from every listed drawing, so earlier ticks are lost. Only ordinary named
    ''' definitions are listed: layouts, attached and overlaid references, and anonymous records are
    ''' skipped. Names appear once, in the order first found.
    ''' </summary>
    Private Sub BlkScn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkScn.Click
        If SrcLst.Items.Count = 0 Then GoTo Finish
        Cursor = Cursors.WaitCursor
        ResLst.Items.Clear()
        Dim NumFiles As Integer = 0
        For Each FileName As String In SrcLst.Items
            NumFiles += 1
            If SupExtEditor.DwgVersInt(FileName) > SupExtEditor.DwgVersMax() Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "[" & Path.GetFileName(FileName) & "] Incompatible Drawing!", True)
                Continue For
            End If
            Using BlkDat As New Database(False, True)
                Using blockTrans As Transaction = BlkDat.TransactionManager.StartTransaction
                    BlkDat.ReadDwgFile(FileName, FileShare.ReadWrite, True, "")
                    Dim blkTable As BlockTable = BlkDat.BlockTableId.GetObject(OpenMode.ForRead)
                    For Each block As ObjectId In blkTable
                        Dim blkRecord As BlockTableRecord = blockTrans.GetObject(block, OpenMode.ForRead)
                        If blkRecord.IsLayout Then Continue For
                        If blkRecord.IsFromExternalReference Then Continue For
                        If blkRecord.IsFromOverlayReference Then Continue For
                        If blkRecord.Name.StartsWith("*") Then Continue For
                        If Not ResLst.Items.Contains(blkRecord.Name) Then ResLst.Items.Add(blkRecord.Name)
                    Next block
                End Using
            End Using
        Next FileName
        Cursor = Cursors.Default
Finish:
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    ''' <summary>
    ''' Calling BlkRes_CheckedChanged here brings the control states in line with the checkbox's
    ''' starting value.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then Call SetDark(Me)
        BlkRes_CheckedChanged(Nothing, Nothing)
        ' KeyPreview lets MainForm_KeyDown see Escape even while a child control has focus.
        Me.KeyPreview = True
    End Sub
    Private Sub ClrAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClrAll.Click
        For i As Integer = 0 To Me.ResLst.Items.Count - 1
            Me.ResLst.SetItemChecked(i, False)
        Next
    End Sub
    Private Sub DoProcess()
    End Sub
    ''' <summary>
    ''' Opens help for the topic "SecBlockScan" through the active editor.
    ''' </summary>
    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "SecBlockScan")
    End Sub
    ''' <summary>
    ''' If the form's full rectangle lies inside no screen's working area, it is centred on its
    ''' parent. Example: Left = -50 on a single monitor fails the Contains test, so the form is
    ''' recentred.
    ''' </summary>
    Private Sub MainForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Dim bOnScreen As Boolean = False
            For Each s As Screen In Screen.AllScreens
                If s.WorkingArea.Contains(New System.Drawing.Rectangle(Left, Top, Width, Height)) Then
                    bOnScreen = True
                    Exit For
                End If
            Next
            If Not (bOnScreen) Then CenterToParent()
        End If
    End Sub

    ''' <summary>
    ''' Caption shows the total listed names and how many are ticked, refreshed only when the
    ''' selected item changes.
    ''' </summary>
    Private Sub ResLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResLst.SelectedIndexChanged
        Me.BlkFrm.Text = "(" & Me.ResLst.Items.Count.ToString & ") Blocks, (" & Me.ResLst.CheckedItems.Count.ToString & ") Selected"
    End Sub
    ''' <summary>
    ''' Ticks every listed name so that Accept exports all of them while restriction is on.
    ''' </summary>
    Private Sub SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAll.Click
        For i As Integer = 0 To Me.ResLst.Items.Count - 1
            Me.ResLst.SetItemChecked(i, True)
        Next
    End Sub
End Class
