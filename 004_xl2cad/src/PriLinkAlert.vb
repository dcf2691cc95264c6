Public Class PriLinkAlert

    'This is ugly, but the dialog should close and save the NewLnk value avoiding a properties operation on the Dialog
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Saved as the text "True" or "False". Closing with the title-bar box skips this click, so
        ' the choice is then not stored.
        SupExtRegistry.RegPutValue("XL2CAD", "Create", "NewLnk", NewLnk.Checked.ToString())

    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Check for Visible Property
        If Me.Visible Then
            'Does the Form lie completely inside any of the screens ?
            Dim OnScreen As Boolean = False
            For Each Scr As Screen In Screen.AllScreens
                ' The whole form must fit inside one working area, so a form spanning two monitors
                ' also gets re-centred.
                If Scr.WorkingArea.Contains(New Rectangle(Left, Top, Width, Height)) Then
                    OnScreen = True
                    Exit For
                End If
            Next
            If Not OnScreen Then
                ' Form not fully inside a working area, so
                ' show it centered on its parent
                Me.CenterToParent()
            End If
        End If
    End Sub
End Class
