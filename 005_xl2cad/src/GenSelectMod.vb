Imports System.Drawing
Imports System.Windows.Forms

' A pick-list dialog.
Public Module GenSelectMod

    ' Shows the items in a modal list; returns the chosen item, with MulSel the chosen items joined
    ' by "¦", or "" when cancelled or nothing was chosen.
    Public Function SelectItem(TtlStr As String, ItmLst As List(Of String), MulSel As Boolean) As String
        Using SelFrm As New Form, ItmBox As New ListBox
            ItmBox.Name = "ItmBox"
            ItmBox.SetBounds(10, 10, 300, 244)
            ItmBox.IntegralHeight = False
            ItmBox.SelectionMode = If(MulSel, SelectionMode.MultiExtended, SelectionMode.One)
            If ItmLst IsNot Nothing Then ItmBox.Items.AddRange(ItmLst.Cast(Of Object).ToArray)
            AddHandler ItmBox.DoubleClick, Sub(sender, e)
                                               If ItmBox.SelectedIndex >= 0 Then SelFrm.DialogResult = DialogResult.OK
                                           End Sub
            SupExtControls.MakeDialog(SelFrm, TtlStr, New Size(320, 300), ItmBox)
            SelFrm.StartPosition = FormStartPosition.CenterScreen
            If SelFrm.ShowDialog() <> DialogResult.OK Then Return ""
            Dim SelLst As New List(Of String)
            For Each SelItm As Object In ItmBox.SelectedItems
                SelLst.Add(SelItm.ToString)
            Next
            Return String.Join("¦", SelLst)
        End Using
    End Function

End Module
