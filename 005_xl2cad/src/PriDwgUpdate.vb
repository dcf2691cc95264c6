' Builds a list of drawing paths from picked files, a folder scan or a saved text list, then
' searches each drawing for XL2CAD block references whose linked spreadsheet has been modified
' since the time stored in the block's XData. Matching drawings go into ResLst, checked, and
' UpdRes_Click opens and saves the checked ones through a COM instance of the host application.
' The PrcAct flag is shared by StartStop_Click and DoProcess. DoEvents calls during the scan let a
' second click on the start button clear that flag, and the scan stops before the next drawing.
Imports Teigha.DatabaseServices
Imports System.IO

Public Class PriDwgUpdate
    ''' <summary>
    ''' True only while a search runs; DoProcess reads it once per drawing to decide whether to
    ''' continue.
    ''' </summary>
    Private PrcAct As Boolean
    Private Sub AddClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddClr.Click
        SrcLst.Items.Clear()
    End Sub
    Private Sub AddFiles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddFil.Click
        Using OpenFileDialog As New OpenFileDialog
            OpenFileDialog.Filter = "CAD Drawing Files (*.dwg)|*.dwg"
            OpenFileDialog.Title = "Select Drawing Files"
            OpenFileDialog.Multiselect = True
            If OpenFileDialog.ShowDialog() = DialogResult.OK Then
                For Each Dwg As String In OpenFileDialog.FileNames
                    ' Paths already in the list are skipped, so adding the same files twice does
                    ' not create duplicates.
                    If Not SrcLst.Items.Contains(Dwg) Then
                        SrcLst.Items.Add(Dwg)
                    End If
                Next
            End If
        End Using
    End Sub
    Private Sub AddFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddFol.Click
        Const strDesc As String = "Select Folder to Scan"
        Dim objFolder As New FolderBrowserDialog
        objFolder.Description = strDesc
        objFolder.ShowNewFolderButton = False
        Dim dlgResult As DialogResult = objFolder.ShowDialog
        If dlgResult = DialogResult.OK Then
            Dim strSlctPath As String = objFolder.SelectedPath
            Dim arrFiles() As String
            ' With IncSub unchecked, only the chosen folder is read; otherwise AddDwgFiles walks
            ' every subfolder depth-first.
            If Not IncSub.Checked Then
                arrFiles = Directory.GetFiles(strSlctPath, "*.dwg", SearchOption.TopDirectoryOnly)
            Else
                Dim lstFiles As New List(Of String)
                AddDwgFiles(strSlctPath, lstFiles)
                arrFiles = lstFiles.ToArray()
            End If
            For Each Dwg As String In arrFiles
                If Not SrcLst.Items.Contains(Dwg) Then
                    SrcLst.Items.Add(Dwg)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Recursively appends .dwg paths under strPath to lstFiles. A folder that raises
    ''' UnauthorizedAccessException contributes nothing further, but the scan of its sibling folders
    ''' goes on; other exceptions propagate to the caller.
    ''' </summary>
    Private Sub AddDwgFiles(ByVal strPath As String, ByVal lstFiles As List(Of String))
        Try
            lstFiles.AddRange(Directory.GetFiles(strPath, "*.dwg", SearchOption.TopDirectoryOnly))
            For Each strDir As String In Directory.GetDirectories(strPath)
                AddDwgFiles(strDir, lstFiles)
            Next
        Catch ex As UnauthorizedAccessException
        End Try
    End Sub
    Private Sub AddSavList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SavLst.Click
        Dim Dailog As New SaveFileDialog()
        Dailog.Title = "Create Data File"
        Dailog.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
        Dailog.RestoreDirectory = True
        If Dailog.ShowDialog() = DialogResult.OK Then
            Try
                ' Writes one path per line, the same format that AddTxtList_Click reads back.
                Using FileWriter As New StreamWriter(Dailog.FileName)
                    For Counter As Integer = 0 To SrcLst.Items.Count - 1
                        FileWriter.WriteLine(SrcLst.Items(Counter))
                    Next
                    FileWriter.Close()
                End Using
            Catch
                MsgBox("Error Creating File!", MsgBoxStyle.Exclamation)
            End Try
        End If
    End Sub
    Private Sub AddTxtList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddLst.Click
        Dim FindDialog As New OpenFileDialog
        Dim FileData As String
        FindDialog.Title = "Select Data Source"
        FindDialog.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
        FindDialog.RestoreDirectory = True
        If FindDialog.ShowDialog() = DialogResult.OK Then
            Try
                Using FileReader As New StreamReader(FindDialog.FileName)
                    Do
                        FileData = FileReader.ReadLine
                        ' At end of file ReadLine returns Nothing, which VB compares as equal to
                        ' "", so the final read adds nothing and then ends the loop.
                        If FileData <> "" Then
                            ' A line without any backslash is treated as a file name relative to
                            ' the list file's own folder.
                            If InStr(FileData, "\") = 0 Then
                                FileData = Path.GetDirectoryName(FindDialog.FileName) & "\" & FileData
                            End If
                            If Not SrcLst.Items.Contains(FileData) Then
                                SrcLst.Items.Add(FileData)
                            End If
                        End If
                    Loop Until FileData Is Nothing
                    FileReader.Close()
                End Using
            Catch
                MsgBox("Error Reading File!", MsgBoxStyle.Exclamation)
            End Try
        End If
    End Sub
    Private Sub DoProcess()
        If SrcLst.Items.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor
            ProBar.Value = 0
            ProLbl.Text = "0%"
            DoEvents()
            Dim intCount1, intCount2 As Integer
            intCount1 = 0
            ' Works on a snapshot of the source list, so edits made to SrcLst during DoEvents do
            ' not disturb the loop.
            Dim arrDwgs(SrcLst.Items.Count - 1) As String
            SrcLst.Items.CopyTo(arrDwgs, 0)
            For Each DwgName As String In arrDwgs
                Dim StlFnd As Boolean = False
                ' A Stop click clears PrcAct during DoEvents; the check takes effect before the
                ' next drawing begins.
                If Not PrcAct Then Exit For
                PrcFrm.Text = "Processing [" & Path.GetFileName(DwgName) & "]"
                ' Drawings whose version number exceeds DwgVersMax are reported as incompatible
                ' and never opened.
                If DwgVersInt(DwgName) <= DwgVersMax() Then
                    Try
                    ' Creates an empty side database, not tied to an open document, which
                    ' ReadDwgFile then fills. FileShare.ReadWrite lets files that are open
                    ' elsewhere still be read.
                    Using DwgObj As New Database(False, True)
                        Using DwgTrans As Transaction = DwgObj.TransactionManager.StartTransaction
                            DwgObj.ReadDwgFile(DwgName, FileShare.ReadWrite, False, Nothing)
                            Using DwgTabl As BlockTable = DwgObj.BlockTableId.GetObject(OpenMode.ForRead)
                                For Each BlkId As ObjectId In DwgTabl
                                    ' StlFnd is set by the inner loop; one stale block is enough,
                                    ' so the remaining layouts are not examined.
                                    If StlFnd Then Exit For
                                    Dim BlkRec As BlockTableRecord = DwgTrans.GetObject(BlkId, OpenMode.ForRead)
                                    ' Only layout blocks (model space and paper space layouts) are
                                    ' scanned, so references nested inside other block definitions
                                    ' are not checked.
                                    If BlkRec.IsLayout Then
                                        For Each ObjIdNext As ObjectId In BlkRec
                                            Dim EntObj As Entity = DwgTrans.GetObject(ObjIdNext, OpenMode.ForRead)
                                            If TypeOf (EntObj) Is BlockReference Then
                                                Dim BlkRef As BlockReference = EntObj
                                                Dim BlkDef As BlockTableRecord = DwgTrans.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead)
                                                If BlkDef.Name.StartsWith("XL2CAD_") _
                                                        Then
                                                    Using ResBuff As ResultBuffer = EntObj.XData
                                                        If Not ResBuff Is Nothing Then
                                                            Dim DataList As New List(Of String)
                                                            ' XData begins with the registered application name,
                                                            ' which DataList(0) uses to pick the field layout
                                                            ' below.
                                                            For Each ValPair As TypedValue In ResBuff
                                                                DataList.Add(ValPair.Value.ToString)
                                                            Next
                                                            Dim XlFile As String = ""
                                                            Dim XlTime As Date
                                                            ' The two tags keep the spreadsheet path and
                                                            ' timestamp at different positions: indexes 2 and 5
                                                            ' for DSTP_XL2CAD, and 1 and 4 for DSTP_XL2CAD20. A
                                                            ' list that is too short, or a timestamp that cannot
                                                            ' be converted to a Date, raises an exception that
                                                            ' ends up in the Unreadable Drawing message.
                                                            Select Case DataList(0)
                                                                Case "DSTP_XL2CAD"
                                                                    XlFile = DataList(2)
                                                                    XlTime = DataList(5)
                                                                Case "DSTP_XL2CAD20"
                                                                    XlFile = DataList(1)
                                                                    XlTime = DataList(4)
                                                            End Select
                                                            If File.Exists(XlFile) Then
                                                                Dim FileTime As Date = File.GetLastWriteTime(XlFile)
                                                                ' Positive only when the spreadsheet's last write
                                                                ' time is later than the stored time by DateDiff's
                                                                ' minute count, so changes within the same minute
                                                                ' are not flagged.
                                                                Dim DateDifMinutes As Long = DateDiff("n", XlTime, FileTime)
                                                                If DateDifMinutes > 0 _
                                                                        AndAlso IsNumeric(DataList(3)) Then
                                                                    Dim DefDataStat As Integer = CInt(DataList(3))
                                                                    If (DefDataStat And 1) = 0 Then StlFnd = True : Exit For
                                                                End If
                                                            End If
                                                        End If
                                                    End Using
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            End Using
                        End Using
                    End Using
                    Catch
                        EchoString(ActEdt(), "[" & Path.GetFileName(DwgName) & "] Unreadable Drawing!", True)
                    End Try
                Else
                    EchoString(ActEdt(), "[" & Path.GetFileName(DwgName) & "] Incompatible Drawing!", True)
                End If
                If StlFnd Then
                    ResLst.Items.Add(DwgName)
                    ResLst.SetItemChecked(ResLst.Items.Count - 1, True)
                End If
                intCount1 += 1
                ' The integer result is rounded. For example, with 3 drawings the bar shows 33,
                ' then 67, then 100.
                intCount2 = (intCount1 / arrDwgs.Length) * 100
                ProBar.Value = intCount2
                ProLbl.Text = intCount2.ToString & "%"
                DoEvents()
            Next
            ProBar.Value = 100
            ProLbl.Text = "100%"
            Me.Cursor = Cursors.Default
            DoEvents()
        End If
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt()) Then SetDark(Me)
    End Sub
    Private Sub MainForm_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Dim boolOnScreen As Boolean = False
            For Each objScreen As Screen In Screen.AllScreens
                ' If the saved form position does not fit wholly inside any screen's working area,
                ' for example after a monitor is removed, the form is centered on its parent.
                If objScreen.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
                    boolOnScreen = True
                    Exit For
                End If
            Next
            If Not boolOnScreen Then CenterToParent()
        End If
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), "PriDwgUpdate")
    End Sub
    Private Sub StartStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaStp.Click
        ' A click while idle starts a search and runs to completion inside this same handler. A
        ' click during the search reaches the Else branch through DoEvents and only clears PrcAct.
        If Not PrcAct Then
            ' Previous results are discarded at every start.
            ResLst.Items.Clear()
            StaStp.Text = "Stop Search"
            PrcAct = True
            DoProcess()
            StaStp.Text = "Start Search"
            PrcFrm.Text = "Processing"
            PrcAct = False
        Else
            StaStp.Text = "Start Search"
            PrcFrm.Text = "Processing"
            PrcAct = False
        End If
    End Sub
    Private Sub CopyClipboard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CpyClp.Click
        If ResLst.Items.Count > 0 Then
            Dim strData As String = ""
            ' Copies every result, checked or not, separated by CRLF and with no trailing newline.
            For Each Item As String In ResLst.Items
                strData &= IIf(strData.Length > 0, vbCrLf, "")
                strData &= Item
            Next
            Clipboard.SetText(strData)
        End If
    End Sub
    Private Sub UpdRes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UpdRes.Click
        If ResLst.CheckedItems.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor
            ProBar.Value = 0
            ProLbl.Text = "0%"
            DoEvents()
            ' Late-bound COM automation; the ProgID comes from ComAppString for the active editor,
            ' and the instance is kept hidden.
            Dim AcadApp As Object = CreateObject(ComAppString(ActEdt()), "")
            AcadApp.Visible = False
            For IrtCnt As Integer = 0 To ResLst.Items.Count - 1
                If ResLst.GetItemChecked(IrtCnt) Then
                    Dim strPath As String = ResLst.Items(IrtCnt)
                    PrcFrm.Text = "Processing [" & strPath & "]"
                    Try
                        ' Each checked drawing is opened and then closed with True, so it is
                        ' saved. A failure is echoed, and the loop continues with the next item.
                        Dim AcadDocm As Object = AcadApp.Documents.Open(strPath)
                        AcadDocm.Close(True)
                    Catch
                        EchoString(ActEdt(), "[" & Path.GetFileName(strPath) & "] Update Failed!", True)
                    End Try
                End If
                ' Progress counts every row, including unchecked ones, so the bar reaches 100 only
                ' after the last row.
                Dim intPercent As Integer = ((IrtCnt + 1) / ResLst.Items.Count) * 100
                ProBar.Value = intPercent
                ProLbl.Text = intPercent.ToString & "%"
            Next
            ' Quit runs after the loop; if the COM call above fails, the instance and the wait
            ' cursor are not cleaned up.
            AcadApp.Quit()
            AcadApp = Nothing
            Me.Cursor = Cursors.Default
            DoEvents()
        End If
    End Sub
End Class
