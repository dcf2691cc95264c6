Imports System.IO
Imports Teigha.DatabaseServices
Partial Public Class SecPathReplace

    'Declarations
    Dim PrcAct As Boolean

    Private Sub AddClear_Click(sender As Object, e As EventArgs) Handles AddClear.Click
        'Clears File List
        SrcLst.Items.Clear()
    End Sub

    Private Sub AddFiles_Click(sender As Object, e As EventArgs) Handles AddFiles.Click
        'Adds individual DWG files to the file list
        Dim DlgBox As New OpenFileDialog With {
                    .Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg",
                    .Title = "Select Drawing Files",
                    .Multiselect = True
                }

        If DlgBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            'Adds source file(s), if it does not currently exist
            For Each FName In DlgBox.FileNames
                ' Contains compares exact strings, so the same file with different letter case can
                ' be listed twice.
                If SrcLst.Items.Contains(FName) = False Then
                    SrcLst.Items.Add(FName)
                End If
            Next
        End If

    End Sub

    Private Sub AddFolder_Click(sender As Object, e As EventArgs) Handles AddFolder.Click
        'Adds all DWG files in a folder to the file list
        Dim result As DialogResult
        Dim srcpth As String
        Dim DlgBox As New FolderBrowserDialog

        'Config dialog options
        DlgBox.Description = "Select Folder to Scan"
        DlgBox.ShowNewFolderButton = False
        result = DlgBox.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            srcpth = DlgBox.SelectedPath

            'Get list of .dwg files to be processed
            Dim FileList() As String

            ' Both searches list every .dwg match at once, so a large tree is fully scanned before
            ' anything is added.
            If Not IncSub.Checked Then
                'Current folder selection only
                FileList = Directory.GetFiles(srcpth, "*.dwg", SearchOption.TopDirectoryOnly)
            Else
                'Current folder selection and subs
                FileList = Directory.GetFiles(srcpth, "*.dwg", SearchOption.AllDirectories)
            End If

            'Adds source file(s), if it does not currently exist
            For Each FName In FileList
                ' Same exact-string duplicate check as for picked files.
                If SrcLst.Items.Contains(FName) = False Then
                    SrcLst.Items.Add(FName)
                End If
            Next
        End If

    End Sub

    Private Sub AddSavList_Click(sender As Object, e As EventArgs) Handles AddSavList.Click
        'Saves file list to text file
        Dim DlgBox As New SaveFileDialog

        'Config dialog options
        DlgBox.Title = "Create Data File"
        DlgBox.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
        DlgBox.RestoreDirectory = True

        'Show dialog
        If DlgBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            'Write system paths to output file from listbox
            Try
                ' One path is written per line, which is the format AddTxtList reads back.
                Using writer As New System.IO.StreamWriter(DlgBox.FileName)
                    For x = 0 To SrcLst.Items.Count - 1
                        writer.WriteLine(SrcLst.Items(x))
                    Next
                    writer.Close()
                End Using
            Catch
                'Return error message
                MsgBox("Error Creating File!", MsgBoxStyle.Exclamation)
            End Try
        End If
    End Sub

    Private Sub AddTxtList_Click(sender As Object, e As EventArgs) Handles AddTxtList.Click
        'Adds  file list from text file
        Dim DlgBox As New OpenFileDialog

        'Config dialog options
        DlgBox.Title = "Select Data Source"
        DlgBox.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
        DlgBox.RestoreDirectory = True

        'Show dialog
        If DlgBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            'Get paths from file
            Try
                ' At end of file ReadLine returns Nothing. VB treats Nothing <> "" as False, so
                ' that last pass adds nothing, and blank lines are skipped the same way.
                Using Reader As New System.IO.StreamReader(DlgBox.FileName)
                    Dim LineIn As String

                    'Reads file contents
                    Do
                        'Set new line from stream 
                        LineIn = Reader.ReadLine

                        'Process line values
                        If LineIn <> "" Then
                            ' A line with no backslash is taken as a file name in the list file's
                            ' folder. For example, "a.dwg" in "C:\Lists\jobs.txt" gives
                            ' "C:\Lists\a.dwg". A line such as "sub\a.dwg" has a backslash and is
                            ' added as written.
                            If InStr(LineIn, "\") = 0 Then
                                'Full pathnames not specified.  Assume same folder as path list.
                                LineIn = Path.GetDirectoryName(DlgBox.FileName) & "\" & LineIn
                            End If
                            If SrcLst.Items.Contains(LineIn) = False Then
                                SrcLst.Items.Add(LineIn)
                            End If
                        End If
                    Loop Until LineIn Is Nothing

                    'Close stream
                    Reader.Close()
                End Using
            Catch
                MsgBox("Error Reading File!", MsgBoxStyle.Exclamation)
            End Try
        End If
    End Sub

    Private Sub DoProcess()
        'Primary processing routine
        If PthOld.Text.Length > 0 And PthNew.Text.Length > 0 Then
            ' An empty list does nothing and shows no message.
            If SrcLst.Items.Count > 0 Then
                'Set cursor
                Me.Cursor = Cursors.WaitCursor

                'Reset progress bar
                ProBar.Value = 0
                ProLbl.Text = "0%"
                ' This repaints the progress controls and lets a Stop click be handled before the
                ' first file.
                DoEvents()

                'Iterate through files
                Dim x As Integer = 0
                ' A copy of SrcLst.Items is enumerated, so the list may change while DoEvents lets
                ' other buttons run.
                Dim SrcArr(SrcLst.Items.Count - 1) As Object
                SrcLst.Items.CopyTo(SrcArr, 0)
                For Each SrcFil As String In SrcArr

                    'Set declarations
                    Dim ProVal As Integer
                    Dim DwgUpd As Boolean = False

                    'Break if Esc is pressed
                    If PrcAct = False Then Exit For

                    'Update processing frame
                    PrcFrm.Text = "Processing [" & Path.GetFileName(SrcFil) & "]"

                    'Process file if drawing format less than or equal to current version
                    Try
                    If DwgVersInt(SrcFil) <= DwgVersMax() Then

                        'Open drawing
                        Using db As New Database(False, True)
                            Using t As Transaction = db.TransactionManager.StartTransaction()
                                'Open source drawing
                                db.ReadDwgFile(SrcFil, IO.FileShare.ReadWrite, False, Nothing)

                                'Process Link Export Properties
                                If PrcPrp.Checked Then

                                    'Open named object dictionary for reading
                                    Using NOD As DBDictionary = t.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead)
                                        'Check if DSXLTOOL3EXP is present
                                        If NOD.Contains("DSXLTOOL3EXP") Then
                                            'Process DSXLTOOL3EXP items
                                            Using XD As DBDictionary = t.GetObject(NOD.GetAt("DSXLTOOL3EXP"), OpenMode.ForRead)
                                                For Each dbe As DBDictionaryEntry In XD
                                                    ' DwgUpd is set only when a path value in an
                                                    ' entry read here is rewritten.
                                                    Using XR As Xrecord = t.GetObject(XD.GetAt(dbe.Key), OpenMode.ForRead, False)
                                                        Using ndb As New ResultBuffer

                                                            'Iterate through result buffer
                                                            For Each rbi As TypedValue In XR.Data

                                                                'Set values to local holding variables
                                                                Dim tcv As Short = rbi.TypeCode
                                                                Dim ocv As Object = rbi.Value

                                                                'Main processor
                                                                If tcv = 301 Then
                                                                    ' The test is a case-insensitive prefix match that
                                                                    ' must end at a folder boundary. For example, old
                                                                    ' "C:\Data" does not match "C:\DataOld\a.xlsx".
                                                                    If PthMatch(ocv) Then
                                                                        ' Start 1, count 1 and vbTextCompare replace only
                                                                        ' the first occurrence, ignoring case. The prefix
                                                                        ' test guarantees that occurrence is at position 1.
                                                                        ' Example: old "C:\Data", new "D:\Share", value
                                                                        ' "c:\data\book.xlsx" gives "D:\Share\book.xlsx".
                                                                        ocv = Replace(ocv, PthOld.Text, PthNew.Text, 1, 1, vbTextCompare)

                                                                        'Flags drawing update
                                                                        DwgUpd = True
                                                                    End If
                                                                End If

                                                                'Add data to buffer listing
                                                                ndb.Add(New TypedValue(tcv, ocv))
                                                            Next

                                                            'Finalize XRecord
                                                            XR.UpgradeOpen()
                                                            ' The whole buffer is replaced. Every entry was
                                                            ' copied across in its original order, so only code
                                                            ' 301 strings can differ.
                                                            XR.Data = ndb
                                                        End Using
                                                    End Using
                                                Next
                                            End Using
                                        End If
                                    End Using
                                End If

                                'Iterate through layouts, process XDATA
                                Using blktbl As BlockTable = db.BlockTableId.GetObject(OpenMode.ForRead)
                                    For Each blkID As ObjectId In blktbl
                                        Dim BlkRec As BlockTableRecord = t.GetObject(blkID, OpenMode.ForRead)
                                        'Check if current block table is a layout
                                        If BlkRec.IsLayout = True Then
                                            ' Only entities placed directly in model or paper
                                            ' space are visited. References nested inside other
                                            ' block definitions are not reached.
                                            For Each ID As ObjectId In BlkRec
                                                Dim Ent As Entity = t.GetObject(ID, OpenMode.ForRead)

                                                'Table run
                                                If TypeOf Ent Is BlockReference Then

                                                    If PrcTbl.Checked Then
                                                        'Process Table Instances
                                                        Dim Br As BlockReference = Ent
                                                        Dim BTR As BlockTableRecord = t.GetObject(Br.BlockTableRecord, OpenMode.ForRead)

                                                        'If XL2CAD table block, check for xdata
                                                        If BTR.Name.StartsWith("XL2CAD_") Then
                                                            'Process extended data
                                                            Using EntXD As ResultBuffer = Ent.XData

                                                                'Remap paths from Excel XDATA
                                                                If EntXD IsNot Nothing Then
                                                                    Using endb As New ResultBuffer

                                                                        'Iterate through result buffer
                                                                        For Each rbi As TypedValue In EntXD

                                                                            'Set values to local holding variables
                                                                            Dim tcv As Short = rbi.TypeCode
                                                                            Dim ocv As Object = rbi.Value

                                                                            'Main processor
                                                                            If tcv = 1000 Then

                                                                                If PthMatch(ocv) Then
                                                                                    ocv = Replace(ocv, PthOld.Text, PthNew.Text, 1, 1, vbTextCompare)

                                                                                    'Flags drawing update
                                                                                    DwgUpd = True
                                                                                End If
                                                                            End If

                                                                            'Add data to buffer listing
                                                                            endb.Add(New TypedValue(tcv, ocv))
                                                                        Next

                                                                        'Update Xdata
                                                                        Ent.UpgradeOpen()
                                                                        ' Ent.XData holds the groups of every registered
                                                                        ' application. Because the buffer was rebuilt from
                                                                        ' all of them, no application's data is dropped.
                                                                        Ent.XData = endb
                                                                    End Using
                                                                End If
                                                            End Using
                                                        End If
                                                    End If
                                                ElseIf TypeOf Ent Is MText Or TypeOf Ent Is DBText Then
                                                    If PrcAnn.Checked Then
                                                        ' This test only selects the entity. The rewrite
                                                        ' below covers code 1000 strings from every
                                                        ' application on it, not just DSTP_XLIMPORT.
                                                        If Ent.GetXDataForApplication("DSTP_XLIMPORT") IsNot Nothing Then
                                                            'Process extended data
                                                            Using EntXD As ResultBuffer = Ent.XData

                                                                'Remap paths from Excel XDATA
                                                                If EntXD IsNot Nothing Then
                                                                    Using endb As New ResultBuffer

                                                                        'Iterate through result buffer
                                                                        For Each rbi As TypedValue In EntXD

                                                                            'Set values to local holding variables
                                                                            Dim tcv As Short = rbi.TypeCode
                                                                            Dim ocv As Object = rbi.Value

                                                                            'Main processor
                                                                            If tcv = 1000 Then

                                                                                If PthMatch(ocv) Then
                                                                                    ocv = Replace(ocv, PthOld.Text, PthNew.Text, 1, 1, vbTextCompare)

                                                                                    'Flags drawing update
                                                                                    DwgUpd = True
                                                                                End If
                                                                            End If

                                                                            'Add data to buffer listing
                                                                            endb.Add(New TypedValue(tcv, ocv))
                                                                        Next

                                                                        'Update Xdata
                                                                        Ent.UpgradeOpen()
                                                                        Ent.XData = endb
                                                                    End Using
                                                                End If
                                                            End Using
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Next
                                End Using

                                'Drawing updated. Save
                                If DwgUpd = True Then
                                    ' Commit must come before SaveAs. The transaction is disposed
                                    ' without commit at End Using, and that would discard the
                                    ' rewritten data.
                                    t.Commit()

                                    'Get original modify time
                                    Dim DwgDte As Date = System.IO.Directory.GetLastWriteTime(SrcFil)

                                    'Configure backup
                                    If DwgBak.Checked = True Then
                                        ' The backup sits beside the drawing with the extension
                                        ' swapped, for example "C:\Jobs\a.dwg" gives
                                        ' "C:\Jobs\a.bak".
                                        Dim SupFil = Path.ChangeExtension(SrcFil, "bak")

                                        'Backup drawing
                                        System.IO.File.Delete(SupFil)
                                        ' File.Copy without overwrite throws if the target exists,
                                        ' so any earlier .bak is deleted first. The copy is taken
                                        ' from the file on disk before SaveAs replaces it.
                                        System.IO.File.Copy(SrcFil, SupFil)
                                    End If

                                    'Saves drawing
                                    db.RetainOriginalThumbnailBitmap = True
                                    ' Every changed drawing is written in the current format
                                    ' whatever its original version. VerLab tells the user this.
                                    db.SaveAs(SrcFil, DwgVersion.Current)

                                    'Reset date if preserve is checked
                                    If PreDat.Checked = True Then
                                        ' This runs after SaveAs so the restored time is not
                                        ' overwritten by the save itself.
                                        System.IO.Directory.SetLastWriteTime(SrcFil, DwgDte)
                                    End If
                                End If
                            End Using
                        End Using
                    Else
                        'Incompatible drawing file
                        EchoString(ActEdt, "[" & System.IO.Path.GetFileName(SrcFil) & "] Incompatible Drawing!", True)
                    End If
                    Catch ex As Exception
                        'Report the drawing and carry on with the rest
                        EchoString(ActEdt, "[" & System.IO.Path.GetFileName(SrcFil) & "] " & ex.Message, True)
                    End Try

                    'Set counter
                    x += 1

                    'Calculate processing percent
                    ProVal = (CInt((x / SrcArr.Length) * 100))

                    'Update progress
                    SetValue(ProBar, ProVal)
                    ProLbl.Text = ProVal.ToString & "%"
                    DoEvents()
                Next

                'Update progress
                ProBar.Value = 100
                ProLbl.Text = "100%"

                'Reset cursor
                Me.Cursor = Cursors.Default
                DoEvents()
            End If
        Else
            MsgBox("Old/New paths are not specified!  ", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Function PthMatch(ByVal Val As String) As Boolean
        'True when Val is the old folder itself or a path inside it
        Dim OldPth As String = PthOld.Text
        If Not Val.ToUpper.StartsWith(OldPth.ToUpper) Then Return False
        Return OldPth.EndsWith("\") OrElse OldPth.EndsWith("/") OrElse Val.Length = OldPth.Length OrElse "\/".Contains(Val.Chars(OldPth.Length))
    End Function

    Private Sub SelOld_Click(sender As Object, e As EventArgs) Handles SelOld.Click
        'Select Old path
        Dim result As DialogResult
        Dim srcpth As String
        Dim DlgBox As New FolderBrowserDialog

        'Config dialog options
        DlgBox.Description = "Select Folder"
        DlgBox.ShowNewFolderButton = False
        result = DlgBox.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            srcpth = DlgBox.SelectedPath
            PthOld.Text = srcpth
        End If
    End Sub

    Private Sub SelNew_Click(sender As Object, e As EventArgs) Handles SelNew.Click
        'Select New path
        Dim result As DialogResult
        Dim srcpth As String
        Dim DlgBox As New FolderBrowserDialog

        'Config dialog options
        DlgBox.Description = "Select Folder"
        DlgBox.ShowNewFolderButton = False
        result = DlgBox.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            srcpth = DlgBox.SelectedPath
            PthNew.Text = srcpth
        End If
    End Sub

    Private Sub StartStop_Click(sender As Object, e As EventArgs) Handles StartStop.Click
        ' A click while DoProcess is running lands here through DoEvents and takes the Else
        ' branch. That branch only clears PrcAct, and the loop checks PrcAct before each file, so
        ' Stop takes effect between drawings and never in the middle of one.
        If PrcAct = False Then
            'Start process request
            StartStop.Text = "Stop Process"
            PrcAct = True
            'Process sources
            Call DoProcess()
            'Set default processing form text
            StartStop.Text = "Start Process"
            PrcFrm.Text = "Processing"
            PrcAct = False
        Else
            'Stop process request
            StartStop.Text = "Start Process"
            PrcFrm.Text = "Processing"
            PrcAct = False
        End If
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        'Calls context sensitive help
        ShowHelp(ActEdt, "SecPathReplace")
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me)

        ' The label is rebuilt at load so it names the actual save format instead of the designer
        ' text.
        VerLab.Text = "Important: All drawings are saved in " & SaveFormat(ActEdt) & " format!"
    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Visible Then
            Dim onScreen As Boolean = False

            For Each scr As Screen In Screen.AllScreens
                ' The whole form must fit inside one screen's working area. A form that is only
                ' partly visible is also recentred.
                If scr.WorkingArea.Contains(New Rectangle(Left, Top, Width, Height)) Then
                    onScreen = True
                    Exit For
                End If
            Next

            If Not onScreen Then
                'Center form to parent
                CenterToParent()
            End If
        End If
    End Sub


End Class
