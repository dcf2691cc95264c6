Imports System.Drawing
Imports System.Windows.Forms

' Form and control helpers: dark theme, small dialogs, progress bar updates.
Public Module SupExtControls

    ' Dark theme colours (close to the CAD host's dark interface).
    Private ReadOnly DrkBac As Color = Color.FromArgb(45, 49, 56)
    Private ReadOnly DrkFld As Color = Color.FromArgb(30, 33, 38)
    Private ReadOnly DrkBtn As Color = Color.FromArgb(62, 67, 76)
    Private ReadOnly DrkLin As Color = Color.FromArgb(90, 96, 106)
    Private ReadOnly DrkTxt As Color = Color.FromArgb(230, 230, 230)
    Private ReadOnly DrkLnk As Color = Color.FromArgb(120, 180, 255)

    ' Recolours a form or control and all its children for the dark theme. Not an extension: forms
    ' call SetDark(Me), which an extension method would bind as Me.SetDark(Me).
    Public Sub SetDark(ChkCtl As Control)
        If ChkCtl Is Nothing Then Exit Sub
        ChkCtl.ForeColor = DrkTxt
        If TypeOf ChkCtl Is TextBoxBase OrElse TypeOf ChkCtl Is ListBox OrElse
           TypeOf ChkCtl Is ComboBox OrElse TypeOf ChkCtl Is NumericUpDown OrElse
           TypeOf ChkCtl Is ListView OrElse TypeOf ChkCtl Is TreeView Then
            ChkCtl.BackColor = DrkFld
        ElseIf TypeOf ChkCtl Is ButtonBase AndAlso Not (TypeOf ChkCtl Is CheckBox OrElse TypeOf ChkCtl Is RadioButton) Then
            Dim BtnCtl As ButtonBase = DirectCast(ChkCtl, ButtonBase)
            BtnCtl.FlatStyle = FlatStyle.Flat
            BtnCtl.BackColor = DrkBtn
            If TypeOf ChkCtl Is Button Then DirectCast(ChkCtl, Button).FlatAppearance.BorderColor = DrkLin
        ElseIf TypeOf ChkCtl Is DataGridView Then
            SetDarkGrid(DirectCast(ChkCtl, DataGridView))
        ElseIf TypeOf ChkCtl Is LinkLabel Then
            Dim LnkCtl As LinkLabel = DirectCast(ChkCtl, LinkLabel)
            LnkCtl.BackColor = DrkBac
            LnkCtl.LinkColor = DrkLnk
            LnkCtl.ActiveLinkColor = DrkTxt
            LnkCtl.VisitedLinkColor = DrkLnk
        ElseIf TypeOf ChkCtl Is ToolStrip Then
            ChkCtl.BackColor = DrkBac
            For Each TspItm As ToolStripItem In DirectCast(ChkCtl, ToolStrip).Items
                TspItm.BackColor = DrkBac
                TspItm.ForeColor = DrkTxt
            Next
        Else
            ChkCtl.BackColor = DrkBac
        End If
        For Each SubCtl As Control In ChkCtl.Controls
            SetDark(SubCtl)
        Next
    End Sub

    Private Sub SetDarkGrid(GrdCtl As DataGridView)
        GrdCtl.EnableHeadersVisualStyles = False
        GrdCtl.BackgroundColor = DrkBac
        GrdCtl.GridColor = DrkLin
        GrdCtl.DefaultCellStyle.BackColor = DrkFld
        GrdCtl.DefaultCellStyle.ForeColor = DrkTxt
        GrdCtl.DefaultCellStyle.SelectionBackColor = DrkLin
        GrdCtl.DefaultCellStyle.SelectionForeColor = Color.White
        GrdCtl.ColumnHeadersDefaultCellStyle.BackColor = DrkBtn
        GrdCtl.ColumnHeadersDefaultCellStyle.ForeColor = DrkTxt
        GrdCtl.RowHeadersDefaultCellStyle.BackColor = DrkBtn
        GrdCtl.RowHeadersDefaultCellStyle.ForeColor = DrkTxt
    End Sub

    ' Makes DlgFrm a fixed dialog titled TtlStr with a client area of DlgSiz holding the controls
    ' CtlArr, then OK and Cancel buttons at its bottom right as its accept and cancel buttons.
    Public Sub MakeDialog(DlgFrm As Form, TtlStr As String, DlgSiz As Size, ParamArray CtlArr As Control())
        Dim OkBtn As New Button With {.Name = "OkBtn", .Text = "OK", .DialogResult = DialogResult.OK}
        Dim CanBtn As New Button With {.Name = "CanBtn", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
        DlgFrm.Text = TtlStr
        DlgFrm.FormBorderStyle = FormBorderStyle.FixedDialog
        DlgFrm.MinimizeBox = False
        DlgFrm.MaximizeBox = False
        DlgFrm.ShowInTaskbar = False
        DlgFrm.ClientSize = DlgSiz
        OkBtn.SetBounds(DlgSiz.Width - 166, DlgSiz.Height - 36, 75, 26)
        CanBtn.SetBounds(DlgSiz.Width - 85, DlgSiz.Height - 36, 75, 26)
        DlgFrm.Controls.AddRange(CtlArr)
        DlgFrm.Controls.AddRange(New Control() {OkBtn, CanBtn})
        DlgFrm.AcceptButton = OkBtn
        DlgFrm.CancelButton = CanBtn
    End Sub

    ' A small modal input box centred on CenPnt (screen coordinates). Returns the text entered, or
    ' "" when cancelled.
    Public Function InputWindow(PrmStr As String, TtlStr As String, DefStr As String, CenPnt As Point) As String
        Using InpFrm As New Form, PrmLbl As New Label, InpTxt As New TextBox
            PrmLbl.Name = "PrmLbl"
            PrmLbl.Text = PrmStr
            PrmLbl.SetBounds(10, 8, 340, 48)
            InpTxt.Name = "InpTxt"
            InpTxt.Text = DefStr
            InpTxt.SetBounds(10, 60, 340, 22)
            MakeDialog(InpFrm, TtlStr, New Size(360, 130), PrmLbl, InpTxt)
            InpFrm.StartPosition = FormStartPosition.Manual
            InpFrm.Location = New Point(Math.Max(0, CenPnt.X - InpFrm.Width \ 2), Math.Max(0, CenPnt.Y - InpFrm.Height \ 2))
            If InpFrm.ShowDialog() = DialogResult.OK Then Return InpTxt.Text
            Return ""
        End Using
    End Function

    ' Sets a progress bar value clamped to its range and repaints it.
    Public Sub SetValue(ProBar As ProgressBar, NewVal As Integer)
        If ProBar Is Nothing Then Exit Sub
        ProBar.Value = Math.Max(ProBar.Minimum, Math.Min(ProBar.Maximum, NewVal))
        ProBar.Refresh()
    End Sub

End Module
