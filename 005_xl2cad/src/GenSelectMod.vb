Imports System.Drawing
Imports System.Windows.Forms

' A pick-list dialog.
Public Module GenSelectMod

    ' Shows the items in a modal list; returns the chosen item, with MulSel the chosen items joined
    ' by "¦", or "" when cancelled or nothing was chosen.
    Public Function SelectItem(TtlStr As String, ItmLst As List(Of String), MulSel As Boolean) As String
        Using SelFrm As New Form, ItmBox As New ListBox, OkBtn As New Button, CanBtn As New Button
            SelFrm.Text = TtlStr
            SelFrm.FormBorderStyle = FormBorderStyle.FixedDialog
            SelFrm.MinimizeBox = False
            SelFrm.MaximizeBox = False
            SelFrm.ShowInTaskbar = False
            SelFrm.StartPosition = FormStartPosition.CenterScreen
            SelFrm.ClientSize = New Size(320, 300)
            ItmBox.Name = "ItmBox"
            ItmBox.SetBounds(10, 10, 300, 244)
            ItmBox.IntegralHeight = False
            ItmBox.SelectionMode = If(MulSel, SelectionMode.MultiExtended, SelectionMode.One)
            If ItmLst IsNot Nothing Then ItmBox.Items.AddRange(ItmLst.Cast(Of Object).ToArray)
            OkBtn.Name = "OkBtn"
            OkBtn.Text = "OK"
            OkBtn.DialogResult = DialogResult.OK
            OkBtn.SetBounds(154, 264, 75, 26)
            CanBtn.Name = "CanBtn"
            CanBtn.Text = "Cancel"
            CanBtn.DialogResult = DialogResult.Cancel
            CanBtn.SetBounds(235, 264, 75, 26)
            AddHandler ItmBox.DoubleClick, Sub(sender, e)
                                               If ItmBox.SelectedIndex >= 0 Then SelFrm.DialogResult = DialogResult.OK
                                           End Sub
            SelFrm.Controls.AddRange(New Control() {ItmBox, OkBtn, CanBtn})
            SelFrm.AcceptButton = OkBtn
            SelFrm.CancelButton = CanBtn
            If SelFrm.ShowDialog() <> DialogResult.OK Then Return ""
            Dim SelLst As New List(Of String)
            For Each SelItm As Object In ItmBox.SelectedItems
                SelLst.Add(SelItm.ToString)
            Next
            Return String.Join("¦", SelLst)
        End Using
    End Function

End Module
