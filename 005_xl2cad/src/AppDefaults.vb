''' <summary>
''' Dialog for editing the application's default settings. On load it reads six check-box flags and
''' a delay-time text from the "Defaults" section under "XL2CAD", falling back to the defaults
''' passed in, and selects an access option from the shared AppSupport.AppMod. Accept writes those
''' same values back, updates AppMod from the option buttons and stores it too, while Cancel closes
''' without writing anything. Each time the form becomes visible it recentres on its parent if no
''' single screen's working area holds it completely.
''' </summary>
Public Class AppDefaults

    ' Set a reference to the registry key
    Dim ObjKey As String = "Defaults"

    ''' <summary>
    ''' Each setting is saved under the same value name it is read with in MainForm_Load, so the two
    ''' lists must stay in step.
    ''' </summary>
    Private Sub Accept_Click _
        (ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles Accept.Click

        ' Write text box values to the registry
        SupExtRegistry.RegPutValue _
                    ("XL2CAD", ObjKey, "AleDia", AleDia.Checked)
        SupExtRegistry.RegPutValue _
                    ("XL2CAD", ObjKey, "UpdOpn", UpdOpn.Checked)
        SupExtRegistry.RegPutValue _
                      ("XL2CAD", ObjKey, "UpdXrf", UpdXrf.Checked)
        SupExtRegistry.RegPutValue _
                      ("XL2CAD", ObjKey, "AnnUpd", AnnUpd.Checked)
        SupExtRegistry.RegPutValue _
                      ("XL2CAD", ObjKey, "PrpUpd", PrpUpd.Checked)
        SupExtRegistry.RegPutValue _
                      ("XL2CAD", ObjKey, "TogApp", TogApp.Checked)
        SupExtRegistry.RegPutValue _
                      ("XL2CAD", ObjKey, "DelTim", DelTim.Text)

        ' If neither option is checked, AppMod keeps its current in-memory value, and that value
        ' is still written to the registry below.
        If AccCon.Checked = True Then
            AppSupport.AppMod = "ActiveX"
        ElseIf AccDir.Checked = True Then
            AppSupport.AppMod = "Direct"
        End If

        SupExtRegistry.RegPutValue _
                      ("XL2CAD", ObjKey, "AppMod", AppSupport.AppMod)

        ' Close the dialog
        Close()

    End Sub

    Private Sub Cancel_Click _
        (ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles Cancel.Click

        ' Close the dialog without applying any changes
        Close()
    End Sub

    Private Sub Help_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "AppDefaults")
    End Sub

    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        'Set Theme
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then
            Call SupExtControls.SetDark(Me)
        End If

        ' Set check boxes: if the registry key can't be read, use the given default
        AleDia.Checked = _
            SupExtRegistry.RegGetValue("XL2CAD", ObjKey, "AleDia", False)
        UpdOpn.Checked = _
            SupExtRegistry.RegGetValue("XL2CAD", ObjKey, "UpdOpn", True)
        UpdXrf.Checked = _
            SupExtRegistry.RegGetValue("XL2CAD", ObjKey, "UpdXrf", False)
        AnnUpd.Checked = _
            SupExtRegistry.RegGetValue("XL2CAD", ObjKey, "AnnUpd", True)
        PrpUpd.Checked = _
            SupExtRegistry.RegGetValue("XL2CAD", ObjKey, "PrpUpd", True)
        TogApp.Checked = _
            SupExtRegistry.RegGetValue("XL2CAD", ObjKey, "TogApp", False)
        DelTim.Text = _
            SupExtRegistry.RegGetValue("XL2CAD", ObjKey, "DelTim", "0")

        ' Set options buttons
        If AppSupport.AppMod = "ActiveX" Then
            AccCon.Checked = True
        ElseIf AppSupport.AppMod = "Direct" Then
            AccDir.Checked = True
        End If

        'Set Textbox Size
        DelTim.Size = New Size(60, 21)

    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged

        If Me.Visible = True Then

            ' The whole form rectangle must fit inside one working area, so a form split across
            ' two monitors fails every test.
            Dim blnOnScreen As Boolean = False
            For Each scrOpn As Screen In Screen.AllScreens
                If scrOpn.WorkingArea.Contains(New Rectangle(Left, Top, Width, Height)) Then
                    blnOnScreen = True
                    Exit For
                End If
            Next

            If blnOnScreen = False Then
                ' Recentring happens only after every screen has failed the test.
                Call Me.CenterToParent()
            End If

        End If

    End Sub

End Class
