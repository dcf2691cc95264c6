Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Microsoft.VisualBasic.Strings
Public Class SecBlokCount

#Region "Variables"

    ''' <summary>
    ''' Holds the block reference ids from the last successful pick in ObjSel_Click; each pick
    ''' replaces it, and the counts in Accept_Click and BlkLst_SelectedIndexChanged are taken from
    ''' it.
    ''' </summary>
    Private OidLst As List(Of ObjectId)

#End Region

#Region "Buttons"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        Try

            Dim Obj1 As String
            Dim Obj2 As String
            Dim Row As Integer
            Dim Col As Integer
            ' Attaches to an Excel instance that is already running; if there is none, the call
            ' throws and the Catch below reports that Excel is not ready.
            Dim Xls As Object = GetObject(, "Excel.Application")
            Dim Rws As Integer
            ' Version is a string such as "16.0"; Val gives 16.0 and Int gives 16, which is then
            ' compared with 9.
            If Int(Val(Xls.Version)) >= 9 Then
                ' Output starts at the top-left cell of the current Excel selection.
                With Xls.Selection
                    Row = .Row
                    Col = .Column
                End With
                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' Writes one row for each selected name, in the list's current order, so the
                    ' reordering buttons decide the row order in the sheet.
                    For Each Nam As String In BlkLst.SelectedItems
                        Dim InsCnt As Integer = 0
                        For Each Oid As ObjectId In OidLst
                            Dim Ins As BlockReference = Oid.GetObject(OpenMode.ForRead)
                            If Not Ins.Name.StartsWith("*") Then
                                ' Names are compared ignoring case here, whereas the live count in
                                ' BlkLst_SelectedIndexChanged uses List.Contains, which matches
                                ' case exactly.
                                If Ins.Name.ToUpper = Nam.ToUpper Then
                                    InsCnt += 1
                                End If
                            End If
                        Next
                        ' NamCnt decides the column order; for example, with name DOOR, 3 inserts
                        ' and the selection at B2, checked gives B2=DOOR and C2=3, while unchecked
                        ' gives B2=3 and C2=DOOR.
                        If NamCnt.Checked Then
                            Obj1 = Nam
                            Obj2 = InsCnt.ToString
                        Else
                            Obj1 = InsCnt.ToString
                            Obj2 = Nam
                        End If
                        ' Rws starts at 0, so the first name goes on the selection's own row and
                        ' each later name goes one row lower.
                        Xls.Cells(Row + Rws, Col).Activate
                        Xls.ActiveCell.Value = Obj1
                        Xls.Cells(Row + Rws, Col + 1).Activate
                        Xls.ActiveCell.Value = Obj2
                        Rws += 1
                    Next
                    ' Moves the active cell back to where the output started.
                    Xls.Cells(Row, Col).Activate
                    Trans.Commit()
                End Using
            Else
                MsgBox("Microsoft Excel Version Not Supported" + vbCrLf + _
                       "This application requires Excel 2000 or higher.", vbCritical)
            End If
            Xls = Nothing

        Catch ex As Exception
            EchoString(ActEdt, "Excel Does Not Appear Ready", True)
        End Try

        ' The form closes whether or not the write succeeded.
        Me.Close()

    End Sub

    Private Sub BlkLst_SelectedIndexChanged(sender As Object, e As EventArgs) _
     Handles BlkLst.SelectedIndexChanged

        ' Recounts the inserts behind all selected names on each selection change and shows the
        ' totals in CntLbl.
        If OidLst.Count > 0 Then
            Dim InsCnt As Integer = 0
            Dim SelLst As New List(Of String)
            For Each Str As String In BlkLst.SelectedItems
                SelLst.Add(Str)
            Next
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each Oid As ObjectId In OidLst
                    Dim Ins As BlockReference = Oid.GetObject(OpenMode.ForRead)
                    If Not Ins.Name.StartsWith("*") Then
                        If SelLst.Contains(Ins.Name) Then
                            InsCnt += 1
                        End If
                    End If
                Next
                Trans.Commit()
            End Using
            CntLbl.Text = "Selected:" + vbCrLf + _
                                "(" + Format(SelLst.Count, "") + ") Blocks" + vbCrLf + _
                                "(" + InsCnt.ToString + ") Inserts"
        End If

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        If DarkTheme(ActEdt) Then SetDark(Me)

        ObjRes.Text = ""
        Accept.Enabled = False

        ' Lets the form see Escape in MainForm_KeyDown even when a child control has focus.
        Me.KeyPreview = True
        Me.Cancel.Focus()

    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

        If Me.Visible Then
            Dim WhtRes As Boolean = False
            For Each Sct As Screen In Screen.AllScreens
                ' If the form's rectangle does not fit inside any screen's working area, it is
                ' centred on its parent.
                If Sct.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
                    WhtRes = True
                    Exit For
                End If
            Next
            If Not WhtRes Then
                Me.CenterToParent()
            End If
        End If

    End Sub

    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click

        Dim Flt As New List(Of TypedValue)
        ' DXF code 0 = INSERT limits the pick to block references, so the BlockReference casts
        ' below hold.
        Flt.Add(New TypedValue(DxfCode.Start, "INSERT"))
        Dim SelFlt As New SelectionFilter(Flt.ToArray)
        Dim Pmr As PromptSelectionResult = ActEdt.GetSelection(SelFlt)
        If Pmr.Status = PromptStatus.OK Then
            ' A new pick replaces the previous ids and clears the name list before it is rebuilt.
            OidLst = New List(Of ObjectId)(Pmr.Value.GetObjectIds)
            BlkLst.Items.Clear()
            ObjRes.Text = "(" + OidLst.Count.ToString + ") Objects Selected"
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each Oid As ObjectId In OidLst
                    Dim Ins As BlockReference = Oid.GetObject(OpenMode.ForRead)
                    If Not Ins.Name.StartsWith("*") Then
                        ' Keeps each distinct name once, in the order it is first met; names
                        ' starting with * are left out.
                        If Not BlkLst.Items.Contains(Ins.Name) Then
                            BlkLst.Items.Add(Ins.Name)
                        End If
                    End If
                Next
                Trans.Commit()
            End Using
        End If
        If BlkLst.Items.Count > 0 Then
            ' Selecting all items fires SelectedIndexChanged, which fills the count label; Accept
            ' is enabled only when at least one name was found.
            SelAll_Click(Nothing, Nothing)
            Me.Accept.Enabled = True
        End If

    End Sub

    Private Sub OrdSrt_Click(sender As Object, e As EventArgs) Handles OrdSrt.Click

        ' Turning Sorted on sorts the current items once, and turning it off again keeps that
        ' order while letting MovUpp and MovDwn place items freely.
        BlkLst.Sorted = True
        BlkLst.Sorted = False

    End Sub

    Private Sub MovUpp_Click(sender As Object, e As EventArgs) Handles MovUpp.Click

        If BlkLst.SelectedIndex > 0 Then
            ' For [A,B,C] with B selected: A is inserted at index 2, giving [A,B,A,C]; removing
            ' index 0 gives [B,A,C], and B stays selected.
            BlkLst.Items.Insert(BlkLst.SelectedIndex + 1, BlkLst.Items(BlkLst.SelectedIndex - 1))
            BlkLst.Items.RemoveAt(BlkLst.SelectedIndex - 1)
        End If

    End Sub

    Private Sub MovDwn_Click(sender As Object, e As EventArgs) Handles MovDwn.Click

        If BlkLst.SelectedIndex > -1 AndAlso BlkLst.SelectedIndex < BlkLst.Items.Count - 1 Then
            ' For [A,B,C] with B selected: C is inserted at index 1, giving [A,C,B,C], which
            ' shifts the selection to 2; removing index 3 gives [A,C,B].
            BlkLst.Items.Insert(BlkLst.SelectedIndex, BlkLst.Items(BlkLst.SelectedIndex + 1))
            BlkLst.Items.RemoveAt(BlkLst.SelectedIndex + 1)
        End If

    End Sub

    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click

        For Indx As Integer = 0 To Me.BlkLst.Items.Count - 1
            Me.BlkLst.SetSelected(Indx, True)
        Next

    End Sub

    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click

        For Indx As Integer = 0 To Me.BlkLst.Items.Count - 1
            Me.BlkLst.SetSelected(Indx, False)
        Next

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, "SecBlockCount")

    End Sub

#End Region

End Class
