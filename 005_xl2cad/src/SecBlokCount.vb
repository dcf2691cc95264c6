' Lets the user pick block references in the drawing, lists the distinct non-anonymous block names
' among them, and writes each chosen name with its insert count into the running Excel instance.
' ObjSel_Click fills OidLst and BlkLst. BlkLst_SelectedIndexChanged keeps a live count label.
' Accept_Click recounts per name and writes rows starting at Excel's active selection. Accept
' stays disabled until a pick lists at least one name, so OidLst is filled before Accept can run,
' and every database read uses its own transaction that is committed without changes.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports SupExtEditor = SupportExtensionsCAD.EditorExtensions
Imports SupExtDatabase = SupportExtensionsCAD.DatabaseExtensions
Imports SupExtControls = SupportExtensionsCAD.ControlsExtensions

Public Class SecBlokCount
    ''' <summary>
    ''' IDs from the latest pick, shared by the pick, count-label and Accept handlers; the INSERT
    ''' filter means each one opens as a BlockReference.
    ''' </summary>
    Private OidLst As List(Of ObjectId)

    ''' <summary>
    ''' Writes one two-column row per selected name, matching names without regard to letter case.
    ''' Any exception, such as no running Excel, is echoed to the command line, and the form closes
    ''' in every case.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Try
            'DEVELOP HANDLE TO CURRENT EXCEL INSTANCE ------------------------------------------------------------------
            Dim xls As Object = GetObject(, "Excel.Application")
            ' Val reads the leading number of the version string, so "16.0" gives 16, and Int
            ' drops any fraction before the test against 9.
            If Int(Val(xls.Version)) >= 9 Then
                'DECLARE VARIABLES -------------------------------------------------------------------------------------
                Dim ExcCur As Object = xls.Selection
                ' Row and Column of a multi-cell selection give its top-left cell, which becomes
                ' the first output row.
                Dim ExcRow As Integer = CInt(ExcCur.Row)
                Dim ExcCol As Integer = CInt(ExcCur.Column)
                Dim Offset As Integer = 0
                'SELECTED BLOCKS ---------------------------------------------------------------------------------------
                Using Trans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                    ' SelectedItems follows list order, so sorting and the move buttons set the
                    ' row order written to Excel.
                    For Each BLN As String In BlkLst.SelectedItems
                        'BLOCK COUNT ---------------------------------------------------------------------------------------
                        Dim BlkCnt As Integer = 0
                        ' Each name rescans every picked ID, so the reads grow as names times
                        ' inserts.
                        For Each Oid As ObjectId In OidLst
                            Dim BlkRef As BlockReference = Oid.GetObject(OpenMode.ForRead)
                            ' Names starting with "*" are skipped here as in the list fill, so
                            ' they never add to a count.
                            If Not BlkRef.Name.StartsWith("*") Then
                                If BlkRef.Name.ToUpper = BLN.ToUpper Then
                                    BlkCnt += 1
                                End If
                            End If
                        Next
                        '---------------------------------------------------------------------------------------------------
                        Dim FirVal, SecVal As String
                        ' With NamCnt checked the name goes in the start column and the count in
                        ' the next; otherwise they swap. Starting at C5 with two names fills
                        ' C5:D6.
                        If Me.NamCnt.Checked Then
                            FirVal = BLN
                            SecVal = BlkCnt.ToString
                        Else
                            FirVal = BlkCnt.ToString
                            SecVal = BLN
                        End If
                        'ADD VALUES TO EXCEL ---------------------------------------------------------------------------------
                        xls.Cells(ExcRow + Offset, ExcCol).Activate()
                        xls.ActiveCell.Value = FirVal
                        xls.Cells(ExcRow + Offset, ExcCol + 1).Activate()
                        xls.ActiveCell.Value = SecVal
                        '---------------------------------------------------------------------------------------------------
                        Offset += 1
                    Next
                    '-------------------------------------------------------------------------------------------------------
                    xls.Cells(ExcRow, ExcCol).Activate()
                    Trans.Commit()
                End Using
            Else
                MsgBox("Microsoft Excel Version Not Supported" & vbCrLf & "This application requires Excel 2000 or higher.", vbOKOnly + vbCritical + vbOKOnly)
            End If
            'GARBAGE COLLECTION ----------------------------------------------------------------------------------------
            xls = Nothing
        Catch ex As Exception
            Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "Excel Does Not Appear Ready", True)
        End Try
        '===================================================================================================================
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows how many names are selected and how many picked inserts carry those names. A selection
    ''' of two names with 3 and 4 inserts shows (2) Blocks and (7) Inserts. The name match here is
    ''' exact, including letter case.
    ''' </summary>
    Private Sub BlkLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkLst.SelectedIndexChanged
        If OidLst.Count > 0 Then
            Dim InsCnt As Integer = 0
            Dim StrSel As New List(Of String)
            For Each ItmCol As String In BlkLst.SelectedItems
                StrSel.Add(ItmCol)
            Next
            'ITERATE BLOCK INSERTS
            Using Trans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                For Each Oid As ObjectId In OidLst
                    Dim BlkRef As BlockReference = Oid.GetObject(OpenMode.ForRead)
                    If Not BlkRef.Name.StartsWith("*") Then
                        If StrSel.Contains(BlkRef.Name) Then
                            InsCnt += 1
                        End If
                    End If
                Next
                Trans.Commit()
            End Using
            '-------------------------------------------------------------------------------------------------------------------
            Me.CntLbl.Text = "Selected:" & vbCrLf & "(" & Format(StrSel.Count, "") & ") Blocks" & vbCrLf & "(" & InsCnt.ToString & ") Inserts"
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Works for Escape pressed on any control because Load sets KeyPreview.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Call Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Clears the result label and disables Accept until a pick fills the list.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) Then
            Call SupExtControls.SetDark(Me)
        End If
        Me.ObjRes.Text = ""
        Me.Accept.Enabled = False
        Me.KeyPreview = True
        Me.Cancel.Focus()
    End Sub

    Private Sub MainForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Dim WinInt As Boolean = False
            ' The form counts as visible only if its whole rectangle fits inside a single screen's
            ' working area, so one straddling two monitors is recentred.
            For Each scr In Screen.AllScreens
                Dim dREC As New Drawing.Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)
                If scr.WorkingArea.Contains(dREC) Then
                    WinInt = True
                    Exit For
                End If
            Next
            '----------------------------------------------------------------------------------------------------------------
            If Not WinInt Then
                Me.CenterToParent()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only INSERT entities can be picked, which lets each ID be read as a BlockReference. A
    ''' cancelled pick leaves the earlier IDs and list unchanged.
    ''' </summary>
    Private Sub ObjSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjSel.Click
        Dim TvList As New List(Of TypedValue)
        TvList.Add(New TypedValue(DxfCode.Start, "INSERT"))
        Dim SelFil As New SelectionFilter(TvList.ToArray)
        Dim ErgPmt As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(SelFil)
        If ErgPmt.Status = PromptStatus.OK Then
            ' Replaces the previous pick, and the block list is rebuilt from this pick.
            Me.OidLst = New List(Of ObjectId)(ErgPmt.Value.GetObjectIds)
            Me.BlkLst.Items.Clear()
            'REPORT ENTITY COUNT
            Me.ObjRes.Text = "(" & OidLst.Count.ToString & ") Objects Selected"
            'ITERATE SELECTION SET TO POPULATE BLOCKS
            Using Trans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                For Each Oid As ObjectId In OidLst
                    Dim BlkRef As BlockReference = Oid.GetObject(OpenMode.ForRead)
                    If Not BlkRef.Name.StartsWith("*") Then
                        ' The check is exact, so names that differ only in letter case get
                        ' separate entries.
                        If Not Me.BlkLst.Items.Contains(BlkRef.Name) Then
                            Me.BlkLst.Items.Add(BlkRef.Name)
                        End If
                    End If
                Next
                Trans.Commit()
            End Using
        End If
        'ACCEPT BUTTON STATUS
        If BlkLst.Items.Count > 0 Then
            ' Selecting every item raises SelectedIndexChanged, which refreshes the count label
            ' for the new pick.
            Call SelAll_Click(Nothing, Nothing)
            Me.Accept.Enabled = True
        End If
    End Sub

    Private Sub OrdSrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdSrt.Click
        ' Turning Sorted on sorts the items once. Turning it off again keeps that order, and the
        ' move buttons can still reorder items.
        Me.BlkLst.Sorted = True
        Me.BlkLst.Sorted = False
    End Sub

    Private Sub MovUpp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovUpp.Click
        If Me.BlkLst.SelectedIndex > 0 Then
            ' Copies the item above to just below the selection, then removes the original. With
            ' A,B,C and B selected, this gives A,B,A,C and then B,A,C, and B stays selected at
            ' index 0.
            Me.BlkLst.Items.Insert(Me.BlkLst.SelectedIndex + 1, Me.BlkLst.Items(Me.BlkLst.SelectedIndex - 1))
            Me.BlkLst.Items.RemoveAt(Me.BlkLst.SelectedIndex - 1)
        End If
    End Sub

    Private Sub MovDwn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovDwn.Click
        If Me.BlkLst.SelectedIndex > -1 AndAlso Me.BlkLst.SelectedIndex < Me.BlkLst.Items.Count - 1 Then
            ' Copies the item below into the selected position, which pushes the selection down
            ' one. The removal then reads the new index. With A,B,C and B selected, this gives
            ' A,C,B,C and then A,C,B.
            Me.BlkLst.Items.Insert(Me.BlkLst.SelectedIndex, Me.BlkLst.Items(Me.BlkLst.SelectedIndex + 1))
            Me.BlkLst.Items.RemoveAt(Me.BlkLst.SelectedIndex + 1)
        End If
    End Sub

    Private Sub SelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelAll.Click
        ' Also called directly by ObjSel_Click with Nothing arguments, which this handler ignores.
        For iRow = 0 To Me.BlkLst.Items.Count - 1
            Me.BlkLst.SetSelected(iRow, True)
        Next
    End Sub

    Private Sub SelNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelNon.Click
        For iRow = 0 To Me.BlkLst.Items.Count - 1
            Me.BlkLst.SetSelected(iRow, False)
        Next
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Opens help under the topic key "SecBlockCount".
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), "SecBlockCount")
    End Sub
End Class
