' Builds a list of drawing paths, searches each drawing for tagged block references whose linked
' source file is newer than the date stored in them, and shows the matching drawings as checked
' results. Paths come from picked files, from a scanned folder (optionally with its subfolders) or
' from a saved text list, and the list can be saved back out. StartStop_Click runs DoProcess and
' shares the PrcAct flag with it, so a second click can end the search between drawings.
' UpdRes_Click then opens and closes each checked result through a hidden COM application
' instance.
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices

Public Class PriDwgUpdate
    ''' <summary>
    ''' True only while a search runs; DoProcess reads it before each drawing, and the Stop branch
    ''' of StartStop_Click clears it.
    ''' </summary>
    Private PrcAct As Boolean

    Private Sub AddClear_Click(sender As Object, e As EventArgs) Handles AddClr.Click
        SrcLst.Items.Clear()
    End Sub

    Private Sub AddFiles_Click(sender As Object, e As EventArgs) Handles AddFil.Click
        Using DlgBox As New OpenFileDialog
            DlgBox.Filter = "CAD Drawing Files (*.dwg)|*.dwg"
            DlgBox.Title = "Select Drawing Files"
            DlgBox.Multiselect = True

            If DlgBox.ShowDialog = Windows.Forms.DialogResult.OK Then
                For Each FilNam As String In DlgBox.FileNames
                    ' Duplicates are caught by exact string comparison, so the same path with
                    ' different letter case is added twice.
                    If SrcLst.Items.Contains(FilNam) = False Then SrcLst.Items.Add(FilNam)
                Next
            End If
        End Using
    End Sub

    Private Sub AddFolder_Click(sender As Object, e As EventArgs) Handles AddFol.Click
        Dim FirNam As String
        Dim DlgBroz As New FolderBrowserDialog

        DlgBroz.Description = "Select Folder to Scan"
        DlgBroz.ShowNewFolderButton = False

        If DlgBroz.ShowDialog = Windows.Forms.DialogResult.OK Then
            FirNam = DlgBroz.SelectedPath

            Dim AryDwgs As String() = Nothing
            ' Unchecked scans only the chosen folder; checked walks every subfolder through
            ' AddDwgFiles.
            If IncSub.Checked = False Then
                AryDwgs = Directory.GetFiles(FirNam, "*.dwg", SearchOption.TopDirectoryOnly)
            Else
                Dim LstDwgs As New List(Of String)
                AddDwgFiles(FirNam, LstDwgs)
                AryDwgs = LstDwgs.ToArray
            End If

            For Each FilNam As String In AryDwgs
                If SrcLst.Items.Contains(FilNam) = False Then SrcLst.Items.Add(FilNam)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Depth-first recursion into every subfolder. An UnauthorizedAccessException ends only the
    ''' current folder's branch, and any paths already added stay in the list.
    ''' </summary>
    Private Sub AddDwgFiles(FolNam As String, LstDwgs As List(Of String))
        Try
            LstDwgs.AddRange(Directory.GetFiles(FolNam, "*.dwg", SearchOption.TopDirectoryOnly))
            For Each SubNam As String In Directory.GetDirectories(FolNam)
                AddDwgFiles(SubNam, LstDwgs)
            Next
        Catch ex As UnauthorizedAccessException
        End Try
    End Sub

    Private Sub AddSavList_Click(sender As Object, e As EventArgs) Handles SavLst.Click
        Dim SavDlg As New SaveFileDialog

        SavDlg.Title = "Create Data File"
        SavDlg.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
        SavDlg.RestoreDirectory = True

        If SavDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                Using OutWrt As New StreamWriter(SavDlg.FileName)
                    ' Writes one path per line in list order, the same format AddTxtList_Click
                    ' reads back.
                    For P = 0 To (SrcLst.Items.Count - 1)
                        OutWrt.WriteLine(SrcLst.Items(P))
                    Next
                    OutWrt.Close()
                End Using
            Catch
                MsgBox("Error Creating File!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            End Try
        End If
    End Sub

    Private Sub AddTxtList_Click(sender As Object, e As EventArgs) Handles AddLst.Click
        Dim OpnDlg As New OpenFileDialog

        OpnDlg.Title = "Select Data Source"
        OpnDlg.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
        OpnDlg.RestoreDirectory = True

        If OpnDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                Using InRd As New StreamReader(OpnDlg.FileName)
                    Dim TxtLin As String

                    ' ReadLine returns Nothing at end of file, and in VB Nothing <> "" is False,
                    ' so the final read and blank lines are skipped before the loop test ends the
                    ' loop.
                    Do
                        TxtLin = InRd.ReadLine
                        If TxtLin <> "" Then
                            ' A line without a backslash is taken as relative to the list file's
                            ' folder: "A.dwg" read from D:\Jobs\list.txt becomes D:\Jobs\A.dwg.
                            If InStr(TxtLin, "\") = 0 Then
                                TxtLin = Path.GetDirectoryName(OpnDlg.FileName) & "\" & TxtLin
                            End If
                            If SrcLst.Items.Contains(TxtLin) = False Then
                                SrcLst.Items.Add(TxtLin)
                            End If
                        End If
                    Loop While TxtLin IsNot Nothing
                    InRd.Close()
                End Using
            Catch
                MsgBox("Error Reading File!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Scans each listed drawing in a side database, read-only, and adds it to ResLst when at least
    ''' one qualifying reference is found. Failures are echoed per drawing and the loop goes on to
    ''' the next one.
    ''' </summary>
    Private Sub DoProcess()
        If SrcLst.Items.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor

            ProBar.Value = 0
            ProLbl.Text = "0%"
            SupGenSystem.DoEvents()

            Dim PrcCnt As Integer = 0
            Dim PrcPct As Integer

            ' Copies the items to an array so the loop does not walk the live list while events
            ' are pumped between drawings.
            Dim AryDwgs(SrcLst.Items.Count - 1) As String
            SrcLst.Items.CopyTo(AryDwgs, 0)
            For Each SrcNam As String In AryDwgs
                Dim InfFnd As Boolean = False

                If PrcAct = False Then
                    Exit For
                End If

                PrcFrm.Text = "Processing [" & Path.GetFileName(SrcNam) & "]"
                ' Drawings whose version number exceeds DwgVersMax are reported and never opened.
                If SupExtEditor.DwgVersInt(SrcNam) <= SupExtEditor.DwgVersMax Then
                    Try
                    ' False builds no default drawing, and True keeps the database unattached to
                    ' any open document, so ReadDwgFile can load into it.
                    Using CurDwg As Database = New Database(False, True)
                        Using DwgTrans As Transaction = CurDwg.TransactionManager.StartTransaction()
                            ' FileShare.ReadWrite lets a drawing that is open elsewhere still be
                            ' read; no password is passed.
                            CurDwg.ReadDwgFile(SrcNam, FileShare.ReadWrite, False, Nothing)

                            Using BlkTab As BlockTable = CurDwg.BlockTableId.GetObject(OpenMode.ForRead)
                                For Each Layout As ObjectId In BlkTab
                                    ' This exits the layout loop once a match is found; the Exit
                                    ' For below leaves only the entity loop.
                                    If InfFnd = True Then Exit For

                                    Dim LayRec As BlockTableRecord = DwgTrans.GetObject(Layout, OpenMode.ForRead)
                                    ' Only layout records (model and paper space) are scanned, so
                                    ' references nested inside other block definitions are not
                                    ' examined.
                                    If LayRec.IsLayout = True Then
                                        For Each BtrEnt As ObjectId In LayRec
                                            Dim CurEnt As Entity = DwgTrans.GetObject(BtrEnt, OpenMode.ForRead)
                                            If TypeOf CurEnt Is BlockReference Then
                                                Dim CurRef As BlockReference
                                                CurRef = CurEnt

                                                Dim RefDef As BlockTableRecord = DwgTrans.GetObject(CurRef.BlockTableRecord, OpenMode.ForRead)
                                                If RefDef.Name.StartsWith("XL2CAD_") = True Then
                                                    Using CurDat As ResultBuffer = CurEnt.XData
                                                        If CurDat Is Nothing = False Then
                                                            Dim DatLst As New List(Of String)

                                                            ' Every XData value, including the leading
                                                            ' application name, is turned into a string so the
                                                            ' fields can be indexed by position.
                                                            For Each CurVal As TypedValue In CurDat
                                                                Dim TypVal As TypedValue = CurVal
                                                                DatLst.Add(TypVal.Value.ToString)
                                                            Next

                                                            Dim SrvNam As String = ""

                                                            Dim SrvDat As Date
                                                            ' The field layout depends on the application name.
                                                            ' "DSTP_XL2CAD" keeps the source path at index 2 and
                                                            ' the date at index 5, while "DSTP_XL2CAD20" keeps
                                                            ' them at 1 and 4. Any other name leaves SrvNam
                                                            ' empty, so File.Exists fails and nothing matches. A
                                                            ' bad index or date text throws and is reported as
                                                            ' unreadable.
                                                            Select Case DatLst(0)
                                                                Case "DSTP_XL2CAD"
                                                                    SrvNam = DatLst(2)
                                                                    SrvDat = DatLst(5)
                                                                Case "DSTP_XL2CAD20"
                                                                    SrvNam = DatLst(1)
                                                                    SrvDat = DatLst(4)
                                                            End Select

                                                            If File.Exists(SrvNam) = True Then
                                                                Dim SrcDat As Date = File.GetLastWriteTime(SrvNam)
                                                                ' Compares in minutes: a recorded date of 10:00 and
                                                                ' a file time of 10:05 gives 5, so the reference
                                                                ' qualifies.
                                                                If DateDiff("n", SrvDat, SrcDat) > 0 Then
                                                                    ' The flag field must be numeric with its low bit
                                                                    ' clear: 2 And 1 = 0 qualifies, while 3 And 1 = 1 is
                                                                    ' skipped.
                                                                    If IsNumeric(DatLst(3)) = True Then
                                                                        If (CInt(DatLst(3)) And 1) = 0 Then
                                                                            InfFnd = True
                                                                            Exit For
                                                                        End If
                                                                    End If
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
                        ' Any exception while reading or scanning lands here, and the loop moves
                        ' on to the next drawing.
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "[" & Path.GetFileName(SrcNam) & "] Unreadable Drawing!", True)
                    End Try
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "[" & Path.GetFileName(SrcNam) & "] Incompatible Drawing!", True)
                End If

                If InfFnd = True Then
                    ResLst.Items.Add(SrcNam)
                    ' Matches are added already checked, so UpdRes_Click handles them unless the
                    ' user unchecks them.
                    ResLst.SetItemChecked(ResLst.Items.Count - 1, True)
                End If

                PrcCnt = PrcCnt + 1
                ' The division is floating point and the Integer assignment rounds: 1 of 3 gives
                ' 33 and 2 of 3 gives 67.
                PrcPct = (PrcCnt / AryDwgs.Length) * 100
                ProBar.Value = PrcPct
                ProLbl.Text = PrcPct.ToString & "%"

                SupGenSystem.DoEvents()
            Next

            ' Set to 100% even when the search was stopped early.
            ProBar.Value = 100
            ProLbl.Text = "100%"
            Me.Cursor = Cursors.Default

            SupGenSystem.DoEvents()
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then SupExtControls.SetDark(Me)
    End Sub
    ''' <summary>
    ''' When no single screen's working area holds the whole form rectangle, the form is recentred.
    ''' A form that straddles two monitors is recentred too.
    ''' </summary>
    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible = True Then
            Dim ChkBnd As Boolean = False
            For Each CurScn As Screen In Screen.AllScreens
                If CurScn.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) = True Then
                    ChkBnd = True
                    Exit For
                End If
            Next
            If ChkBnd = False Then Me.CenterToParent()
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "PriDwgUpdate")
    End Sub

    ''' <summary>
    ''' The second click arrives while the first call's DoProcess is still running. It only clears
    ''' PrcAct, and the first call then finishes and resets the labels.
    ''' </summary>
    Private Sub StartStop_Click(sender As Object, e As EventArgs) Handles StaStp.Click
        If PrcAct = False Then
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

    Private Sub CopyClipboard_Click(sender As Object, e As EventArgs) Handles CpyClp.Click
        If ResLst.Items.Count > 0 Then
            Dim CpyDat As String = ""
            For Each SrcItm As String In ResLst.Items
                ' Puts a newline before every item but the first, so the text has no trailing
                ' newline. Every result is copied, checked or not.
                CpyDat = CpyDat & IIf(CpyDat.Length > 0, vbNewLine, "")
                CpyDat = CpyDat & SrcItm
            Next
            Clipboard.SetText(CpyDat)
        End If
    End Sub

    ''' <summary>
    ''' Starts the editor's COM application hidden, then opens each checked drawing and closes it
    ''' with True as the save argument. The Finally block quits the application even when an open
    ''' throws, and the exception still propagates.
    ''' </summary>
    Private Sub UpdRes_Click(sender As Object, e As EventArgs) Handles UpdRes.Click
        If ResLst.CheckedItems.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor
            ProBar.Value = 0
            ProLbl.Text = "0%"
            SupGenSystem.DoEvents()

            Dim appObj As Object = CreateObject(SupExtEditor.ComAppString(SupExtEditor.ActEdt))
            Try
            appObj.Visible = False

            Dim InxPrc As Integer
            Dim PctPrc As Integer

            For InxPrc = 0 To (ResLst.Items.Count - 1)
                If ResLst.GetItemChecked(InxPrc) = True Then
                    Dim TmpFil As String = ResLst.Items(InxPrc)
                    PrcFrm.Text = "Processing [" & TmpFil & "]"
                    appObj.Documents.Open(TmpFil).Close(True)
                End If

                ' Progress counts every item, checked or not: index 1 of 4 items gives (2 / 4) *
                ' 100 = 50.
                PctPrc = ((InxPrc + 1) / ResLst.Items.Count) * 100
                ProBar.Value = PctPrc
                ProLbl.Text = PctPrc.ToString & "%"
            Next

            Finally
            appObj.Quit()
            appObj = Nothing
            Me.Cursor = Cursors.Default
            End Try
            SupGenSystem.DoEvents()
        End If
    End Sub

End Class
