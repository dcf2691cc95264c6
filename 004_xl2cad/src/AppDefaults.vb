''' <summary>
''' Dialog for editing the program's stored default options: on load it reads each checkbox, the
''' delay text and the access mode from the XL2CAD registry section under the Defaults key, and
''' Accept writes them back and closes, while Cancel closes without saving. The access mode travels
''' through the shared AppMod value, which sets the radio buttons on load and is updated before
''' being stored.
''' </summary>
Public Class AppDefaults
    Private ObjKey As String = "Defaults"
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        RegPutValue("XL2CAD", ObjKey, "AleDia", AleDia.Checked)
        RegPutValue("XL2CAD", ObjKey, "UpdOpn", UpdOpn.Checked)
        RegPutValue("XL2CAD", ObjKey, "UpdXrf", UpdXrf.Checked)
        RegPutValue("XL2CAD", ObjKey, "AnnUpd", AnnUpd.Checked)
        RegPutValue("XL2CAD", ObjKey, "PrpUpd", PrpUpd.Checked)
        RegPutValue("XL2CAD", ObjKey, "TogApp", TogApp.Checked)
        RegPutValue("XL2CAD", ObjKey, "DelTim", DelTim.Text)
        ' If neither radio button is checked, AppMod keeps its current value and that value is
        ' stored again.
        If AccCon.Checked Then
            AppMod = "ActiveX"
        ElseIf AccDir.Checked Then
            AppMod = "Direct"
        End If
        RegPutValue("XL2CAD", ObjKey, "AppMod", AppMod)
        Close()
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub Help_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), "AppDefaults")
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt()) Then SetDark(Me)
        AleDia.Checked = RegGetValue("XL2CAD", ObjKey, "AleDia", False)
        UpdOpn.Checked = RegGetValue("XL2CAD", ObjKey, "UpdOpn", True)
        UpdXrf.Checked = RegGetValue("XL2CAD", ObjKey, "UpdXrf", False)
        AnnUpd.Checked = RegGetValue("XL2CAD", ObjKey, "AnnUpd", True)
        PrpUpd.Checked = RegGetValue("XL2CAD", ObjKey, "PrpUpd", True)
        TogApp.Checked = RegGetValue("XL2CAD", ObjKey, "TogApp", False)
        DelTim.Text = RegGetValue("XL2CAD", ObjKey, "DelTim", "0")
        ' Any other AppMod value leaves both radio buttons as the designer set them.
        If AppMod = "ActiveX" Then
            AccCon.Checked = True
        ElseIf AppMod = "Direct" Then
            AccDir.Checked = True
        End If
        DelTim.Size = New Size(60, 21)
    End Sub

    Private Sub MainForm_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible Then
            Dim OnScreen As Boolean = False
            For Each Scr As Screen In Screen.AllScreens
                ' The form counts as on screen only when its whole bounds fit inside one monitor's
                ' working area, so a window straddling two monitors is also recentred.
                If Scr.WorkingArea.Contains(New Rectangle(Left, Top, Width, Height)) Then
                    OnScreen = True
                    Exit For
                End If
            Next
            If OnScreen = False Then Me.CenterToParent()
        End If
    End Sub
End Class
