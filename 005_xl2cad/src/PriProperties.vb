' Edits the spreadsheet link stored as xdata on one selected block reference. Load expects
' AppPrcLst to hold exactly one object id; it fills the style list from the style files, then
' copies the values saved under the DSTP_XL2CAD tag into the form fields. Accept writes eight
' values back under the same tag in a fixed order, leaves only the edited id in AppPrcLst, and
' then calls PriSupport.UpdateCollection. Cancel clears AppPrcLst. PthTypChanged keeps FilLnk in
' step with FilAct and the relative or absolute choice.
Imports System.IO
Imports Teigha
Imports Teigha.DatabaseServices

Public Class PriProperties
    Private UseSty As String = ""
    '#########################################################################################################################
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        '
        ' fetch parameters from form
        '
        Dim KysLst() As Short
        ' DatLst is parallel to KysLst, so value i is written with group code i; ReDim 7 gives
        ' eight slots, 0 to 7.
        Dim DatLst() As String
        ReDim KysLst(7)
        ReDim DatLst(7)
        ' Nothing is written unless the absolute path in FilAct exists; otherwise a message is
        ' shown and the form stays open for correction.
        If File.Exists(FilAct.Text) Then
            ' The object is opened for write inside this transaction, so the xdata only persists
            ' when Commit runs.
            Using TraMgr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                '
                ' get the active object
                '
                Dim ActObj As BlockReference = AppPrcLst.Item(0).GetObject(OpenMode.ForWrite)
                '
                ' set the xdata to save the data
                '
                KysLst(0) = 1001
                ' Group code 1001 carries the application name and comes first; Load looks up the
                ' xdata by this same tag.
                DatLst(0) = "DSTP_XL2CAD"                                       'application tag/name
                KysLst(1) = 1000
                DatLst(1) = "6.00"                                              'must equal a defined version
                KysLst(2) = 1000
                ' FilLnk holds the relative or absolute form chosen by PthTypChanged, while the
                ' timestamp below is read through FilAct.
                DatLst(2) = FilLnk.Text                                         ' filename to load
                KysLst(3) = 1000
                ' The check box is stored as integer text; Load reads "0" back as unchecked and
                ' any other numeric text as checked.
                DatLst(3) = SupExtBoolean.ToInteger(LnkLok.Checked).ToString() 'link option
                KysLst(4) = 1000
                DatLst(4) = LnkNam.Text                                         'link name
                KysLst(5) = 1000
                ' The write time is turned into text with the current culture's format.
                DatLst(5) = File.GetLastWriteTime(FilAct.Text).ToString()       'timestamp of last file edit
                KysLst(6) = 1000
                DatLst(6) = StyLst.Text
                KysLst(7) = 1000
                DatLst(7) = SclFac.Text
                SupExtEntity.XdataSet(ActObj, KysLst, DatLst)
                '
                AppPrcLst.Clear()
                ' AppPrcLst is left holding only this object's id after the transaction ends.
                AppPrcLst.Add(ActObj.ObjectId)
                TraMgr.Commit()
            End Using
            '
            PriSupport.UpdateCollection()
            Me.Close()
            '
        Else
            MsgBox("Designated File Does Not Exist! ", MsgBoxStyle.Exclamation, "XL2CAD Error")
        End If
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        '
        ' clean up, end form
        '
        AppPrcLst.Clear()
        ' Clearing the list means no selected object is left pending after a cancel.
        Me.Close()
    End Sub
    '#########################################################################################################################
    Private Sub FilSel_Click(sender As Object, e As EventArgs) Handles FilSel.Click
        '
        ' prompt for spreadsheet file
        '
        Dim FilDlg As New OpenFileDialog
        ' The *.xls* pattern matches .xls, .xlsx and .xlsm files alike.
        FilDlg.Filter = "Excel Spreadsheet (*.xls*)|*.xls*"
        ' The dialog starts in the folder of the current file when one is already set.
        If FilAct.Text.Trim <> "" Then FilDlg.InitialDirectory = Path.GetDirectoryName(FilAct.Text)
        FilDlg.RestoreDirectory = True
        '
        ' set text if OK
        '
        If FilDlg.ShowDialog = DialogResult.OK Then
            FilAct.Text = FilDlg.FileName
            ' Rebuilds FilLnk from the newly chosen FilAct under the current path choice; the
            ' handler ignores its arguments, so Nothing is passed for both.
            Call PthTypChanged(Nothing, Nothing)
        End If
    End Sub
    '#########################################################################################################################
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub
    '#########################################################################################################################
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        '
        ' cancel on ESC
        '
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    '#########################################################################################################################
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '
        ' set form theme
        '
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then Call SupExtControls.SetDark(Me)
        '
        ' set up form (only if objects selected)
        '
        If AppPrcLst.Count = 1 Then
            '
            ' initialize local variables
            '
            Dim KysLst(7) As Short
            Dim DatLst(7) As Object
            ' Names are added without their extension so that StyLst text can match the style name
            ' stored in the xdata.
            Dim StyFil As List(Of String) = AppSupport.FindStylesAll("XSF")
            '
            ' add all available style names to file
            '
            For Each StyNam As String In StyFil
                StyLst.Items.Add(Path.GetFileNameWithoutExtension(StyNam))
            Next
            '
            ' get parameters from selected object
            '
            Using TraMgr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                '
                ' get the abject as active object
                '
                Dim ActObj As BlockReference = AppPrcLst.Item(0).GetObject(OpenMode.ForRead)
                '
                ' resolve data
                '
                Dim PriLnk As AppSupport.LinkDataType
                ' If no xdata exists under the tag, XdataGet returns False, and the form warns and
                ' closes.
                If SupExtEntity.XdataGet(ActObj, "DSTP_XL2CAD", KysLst, DatLst) Then
                    '
                    ' set form fields to link data parameters
                    '
                    PriLnk = AppSupport.LinkDataEval(DatLst)
                    FilLnk.Text = PriLnk.FilLnk
                    ' FilAct must be set before the radio buttons below, because a change in their
                    ' checked state fires PthTypChanged, which rebuilds FilLnk from FilAct.
                    FilAct.Text = PriLnk.FilAct
                    If SupGenSystem.IsRelativeName(FilLnk.Text) Then
                        PthRel.Checked = True
                    Else
                        PthAbs.Checked = True
                    End If
                    ' For example, "1" checks LnkLok and "0" clears it; non-numeric text leaves
                    ' its current state.
                    If IsNumeric(PriLnk.LnkOpt) Then LnkLok.Checked = IIf(PriLnk.LnkOpt = "0", False, True)
                    LnkNam.Text = PriLnk.LnkNam
                    ' A stored style that is no longer among the files is not selected, and StyLst
                    ' keeps its current text.
                    If StyLst.Items.Contains(PriLnk.StyNam) Then
                        StyLst.Text = PriLnk.StyNam
                    End If
                    SclFac.Text = PriLnk.SclFac
                    Cancel.Focus() ' set focus to cancel to avoid invalid selection
                Else
                    MsgBox("Selected object does not appear to be an XL2CAD object. ", MsgBoxStyle.Exclamation, "XL2CAD Error")
                    Me.Close()
                End If
                TraMgr.Commit()
                '
            End Using
        End If
        ' KeyPreview lets the form receive Escape in KeyDown even when a child control has focus.
        Me.KeyPreview = True
    End Sub
    '#########################################################################################################################
    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        '
        ' center on parent window. (note: windows forms does not set position if restored minimized)
        '
        If Me.Visible Then
            '
            ' test to see if current location is in working area
            ' set to center of parent if not.
            '
            Dim InsLoc As Boolean = False
            For Each LocScn As Screen In Screen.AllScreens
                ' The whole form rectangle must lie within one screen's working area; a form
                ' spanning two monitors fits neither, so it is re-centered.
                If LocScn.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
                    InsLoc = True
                    Exit For
                End If
            Next
            If Not InsLoc Then Me.CenterToParent()
       End If
    End Sub
    '#########################################################################################################################
    Private Sub PthTypChanged(sender As Object, e As EventArgs) Handles PthRel.CheckedChanged, PthAbs.CheckedChanged
        '
        ' changed path name
        '
        If PthRel.Checked AndAlso SupExtEditor.Titled(SupExtEditor.ActEdt) Then
            ' A relative path is only attempted for a titled drawing, since it is computed from
            ' the drawing's full name.
            Dim FilTst As String = SupGenSystem.GetRelativePath(SupExtEditor.FullName(SupExtEditor.ActEdt), FilAct.Text)
            If SupExtStrings.IsValid(FilTst) Then
                FilLnk.Text = FilTst
            Else
                ' When IsValid rejects the relative result, the absolute path is used instead.
                FilLnk.Text = FilAct.Text
            End If
        Else
            FilLnk.Text = FilAct.Text
        End If
        '
    End Sub
    '#########################################################################################################################
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        '
        ' provide help
        '
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "PriExistProp")
    End Sub
    '#########################################################################################################################

End Class
