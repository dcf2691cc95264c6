' A dialog edits the link settings kept as extended data on one selected block reference. On load,
' when AppPrcLst holds exactly one id, it fills the style list from the XSF styles found. It then
' reads the block's data under the ALVOVEX_XL2CAD application name into the controls, or shows an
' error and closes. Accept writes the controls back, leaves that block as the only entry in
' AppPrcLst and calls UpdateCollection, while Cancel empties AppPrcLst. The relative and absolute
' options rebuild the stored link path from the actual file path.
Imports System.IO
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports ALVOVEX_Support.SupExtDatabase
Imports ALVOVEX_Support.SupExtGeneral

Public Class PriProperties
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' Nothing is written unless the actual file exists, and the dialog then stays open so the
        ' path can be corrected.
        If File.Exists(FilAct.Text) Then

            Using AppTrans As Transaction = ActDbs.TransactionManager.StartTransaction

                ' Uses the first id in AppPrcLst, the same block Load read from.
                Dim EntBlk As BlockReference = AppPrcLst.Item(0).GetObject(OpenMode.ForWrite)

                ' The record holds eight entries: code 1001 names the owning application, then
                ' seven 1000 string values whose positions define the record layout.
                Dim datTyp(7) As Short
                Dim datVal(7) As String

                datTyp(0) = 1001 : datVal(0) = "ALVOVEX_XL2CAD"
                datTyp(1) = 1000 : datVal(1) = "6.00"
                datTyp(2) = 1000 : datVal(2) = FilLnk.Text
                ' The lock box is stored as integer text; Load treats "0" as unlocked and any
                ' other numeric value as locked.
                datTyp(3) = 1000 : datVal(3) = ToInteger(LnkLok.Checked).ToString
                datTyp(4) = 1000 : datVal(4) = LnkNam.Text
                ' The file's last write time is captured as text when Accept is pressed.
                datTyp(5) = 1000 : datVal(5) = File.GetLastWriteTime(FilAct.Text).ToString
                datTyp(6) = 1000 : datVal(6) = StyLst.Text
                datTyp(7) = 1000 : datVal(7) = SclFac.Text

                XdataSet(EntBlk, datTyp, datVal)

                ' Only the edited block is left in the list for UpdateCollection to work on.
                AppPrcLst.Clear()
                AppPrcLst.Add(EntBlk.ObjectId)

                AppTrans.Commit()

            End Using

            ' Runs after the transaction has committed and been disposed.
            UpdateCollection()

            Me.Close()

        Else

            MsgBox("Designated File Does Not Exist! ", MsgBoxStyle.Exclamation, "XL2CAD Error")

        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        ' Clearing the list leaves no block queued once the dialog closes.
        AppPrcLst.Clear()
        Me.Close()

    End Sub

    Private Sub FilSel_Click(sender As System.Object, e As System.EventArgs) Handles FilSel.Click

        Dim dlg As New Windows.Forms.OpenFileDialog() With {.Filter = "Excel Spreadsheet (*.xls*)|*.xls*",
            .InitialDirectory = IO.Path.GetDirectoryName(FilAct.Text), .RestoreDirectory = True}

        ' A newly chosen file immediately rebuilds the link path under the current relative or
        ' absolute choice.
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then FilAct.Text = dlg.FileName : PthTypChanged(Nothing, Nothing)

    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' This relies on KeyPreview, set at the end of Load, so Escape still reaches the form
        ' while a child control has focus.
        If e.KeyCode = Windows.Forms.Keys.Escape Then Me.Close()

    End Sub

    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me)

        ' With zero or several ids, the controls stay at their defaults.
        If AppPrcLst.Count = 1 Then

            Dim datTyp(7) As Short
            Dim datVal(7) As Object

            For Each stlNam In FindStylesAll("XSF")
                StyLst.Items.Add(Path.GetFileNameWithoutExtension(stlNam))
            Next

            Using AppTrans As Transaction = ActDbs.TransactionManager.StartTransaction

                Dim EntBlk As BlockReference = AppPrcLst.Item(0).GetObject(OpenMode.ForRead)

                If XdataGet(EntBlk, "ALVOVEX_XL2CAD", datTyp, datVal) Then

                    Dim datLnkVal As LinkDataType = LinkDataEval(datVal)

                    FilLnk.Text = datLnkVal.FilLnk
                    FilAct.Text = datLnkVal.FilAct

                    ' Checking a radio button fires PthTypChanged, which rebuilds FilLnk from
                    ' FilAct, so FilAct must be set first.
                    If IsRelativeName(FilLnk.Text) Then PthRel.Checked = True Else PthAbs.Checked = True

                    ' A non-numeric lock value leaves the checkbox as it was.
                    If IsNumeric(datLnkVal.LnkOpt) Then LnkLok.Checked = IIf(datLnkVal.LnkOpt = "0", False, True)
                    LnkNam.Text = datLnkVal.LnkNam
                    ' A style name that is not among the found XSF styles is ignored.
                    If StyLst.Items.Contains(datLnkVal.StyNam) Then StyLst.Text = datLnkVal.StyNam
                    SclFac.Text = datLnkVal.SclFac

                    Me.Cancel.Focus()

                Else

                    MsgBox("Selected object does not appear to be an XL2CAD object. ", MsgBoxStyle.Exclamation, "XL2CAD Error")
                    Me.Close()

                End If

                AppTrans.Commit()

            End Using

        End If

        KeyPreview = True

    End Sub

    Private Sub MainForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Dim visible As Boolean = False
            For Each screen As Windows.Forms.Screen In Windows.Forms.Screen.AllScreens
                ' The whole window must fit inside one screen's working area, so a window spanning
                ' two monitors is also re-centred.
                If screen.WorkingArea.Contains(New Drawing.Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
                    visible = True
                    Exit For
                End If
            Next
            If Not visible Then
                Me.CenterToParent()
            End If
        End If
    End Sub

    Private Sub PthTypChanged(sender As Object, e As System.EventArgs) Handles PthRel.CheckedChanged, PthAbs.CheckedChanged

        ' The relative path is built against the active drawing's full name, so it is tried only
        ' when Titled is true for that editor.
        If PthRel.Checked AndAlso SupExtEditor.Titled(SupExtEditor.ActEdt) Then

            Dim relPth As String = GetRelativePath(FullName(SupExtEditor.ActEdt), FilAct.Text)

            ' If no valid relative path results, the absolute path is stored instead.
            If SupExtStrings.IsValid(relPth) Then

                FilLnk.Text = relPth

            Else

                FilLnk.Text = FilAct.Text

            End If

        Else

            FilLnk.Text = FilAct.Text

        End If

    End Sub

    Private UseSty As String = ""

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "PriExistProp")

    End Sub

End Class
