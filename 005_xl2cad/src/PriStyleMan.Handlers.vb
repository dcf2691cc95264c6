' Backs the print style manager dialog, where named style files with the XSF extension are listed,
' loaded into the form's controls, edited, saved and deleted. GetControls flattens the controls
' into a string dictionary that is written with SettingsWrite. Choosing a style runs the reverse
' path: FindStyleByName and SettingsRead feed SetControls. The IsInit field is shared between
' saving and the list's selection handler, so that a save does not reload the file it has just
' written. Several check boxes enable or disable their dependent fields through their
' CheckedChanged handlers. Pick buttons hide the form while a distance is taken in the drawing.
Imports System.IO
Imports Teigha.DatabaseServices
Imports Bricscad.EditorInput

Partial Public Class PriStyleMan
    Inherits System.Windows.Forms.Form

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the insert layer box from a pick list of the drawing's layer names. The list is read
    ''' inside a transaction that is committed afterwards. If the drawing has no layers, or
    ''' SelectItem returns an empty string, the current text is left unchanged.
    ''' </summary>
    Private Sub InsSelect_Click(sender As System.Object, e As System.EventArgs) Handles InsSelect.Click
        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Lays As List(Of String)
            Lays = LayerList(ActDbs, False)
            If Lays.Count > 0 Then
                Dim Res As String = SelectItem("Select Layer", Lays, False)
                If Res.Length > 0 Then
                    InsLayer.Text = Res
                End If
            End If
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The four polyline layer fields and the four heading controls are usable only when layers are
    ''' assigned by line weight. Disabled fields take the form's colour. Assigning Nothing to a
    ''' field's BackColor gives Color.Empty, which resets it to its default colour.
    ''' </summary>
    Private Sub LayByLinWgt_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles LayByLinWgt.CheckedChanged
        If LayByLinWgt.Checked = False Then
            HeadHairLay.Enabled = False
            HeadThinLay.Enabled = False
            HeadMedLay.Enabled = False
            HeadThickLay.Enabled = False
            PolyHairLay.Enabled = False
            PolyThinLay.Enabled = False
            PolyMedLay.Enabled = False
            PolyThickLay.Enabled = False
            PolyHairLay.BackColor = Me.BackColor
            PolyThinLay.BackColor = Me.BackColor
            PolyMedLay.BackColor = Me.BackColor
            PolyThickLay.BackColor = Me.BackColor
        Else
            HeadHairLay.Enabled = True
            HeadThinLay.Enabled = True
            HeadMedLay.Enabled = True
            HeadThickLay.Enabled = True
            PolyHairLay.Enabled = True
            PolyThinLay.Enabled = True
            PolyMedLay.Enabled = True
            PolyThickLay.Enabled = True
            PolyHairLay.BackColor = Nothing
            PolyThinLay.BackColor = Nothing
            PolyMedLay.BackColor = Nothing
            PolyThickLay.BackColor = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Closes the dialog on Escape. Form_Load sets KeyPreview so the form sees this key before the
    ''' focused control does.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Fills the style list from every XSF file that FindStylesAll returns, showing names without
    ''' their extension. It then fills the font override and font layer combos from the drawing's
    ''' text styles and layers.
    ''' </summary>
    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) = True Then
            SetDark(Me)
        End If

        For Each Str As String In FindStylesAll("XSF")
            StyLst.Items.Add(Path.GetFileNameWithoutExtension(Str))
        Next
        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Btr As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim Styles As List(Of String) = StyleList(ActDbs, False)
            ' An empty entry is appended to each list so that an override can be set back to
            ' blank.
            Styles.Add("")
            FntOvrNormal.Items.AddRange(Styles.ToArray)
            FntOvrBold.Items.AddRange(Styles.ToArray)
            FntOvrItalic.Items.AddRange(Styles.ToArray)
            FntOvrBoldItalic.Items.AddRange(Styles.ToArray)
            Dim LayNames As List(Of String) = LayerList(ActDbs, False)
            LayNames.Add("")
            FntLayNormal.Items.AddRange(LayNames.ToArray)
            FntLayBold.Items.AddRange(LayNames.ToArray)
            FntLayItalic.Items.AddRange(LayNames.ToArray)
            FntLayBoldItalic.Items.AddRange(LayNames.ToArray)
            tr.Commit()
        End Using
        ' Selecting the first entry raises SelectedIndexChanged, which loads that style into the
        ' controls while IsInit is False.
        StyLst.SelectedIndex = 0
        Me.KeyPreview = True
        DoEvents()
    End Sub

    ''' <summary>
    ''' When the form is shown, it is centred on its parent unless its whole rectangle fits inside a
    ''' single screen's working area. A form straddling two monitors, or hanging partly off one, is
    ''' therefore moved back to the centre.
    ''' </summary>
    Private Sub MainForm_VisibleChanged(sender As System.Object, e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible = True Then
            Dim Vis As Boolean = False
            For Each Scr As Screen In Screen.AllScreens
                Dim WorkArea As Rectangle = Scr.WorkingArea
                Dim FormRect As New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)
                If WorkArea.Contains(FormRect) = True Then
                    Vis = True
                    Exit For
                End If
            Next
            If Vis = False Then
                Me.CenterToParent()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The two image method buttons only matter when images are processed, so they follow that
    ''' check box.
    ''' </summary>
    Private Sub PrcImg_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ProcImages.CheckedChanged
        ImgCur.Enabled = ProcImages.Checked
        ImgMax.Enabled = ProcImages.Checked
    End Sub

    ''' <summary>
    ''' Works the opposite way to the other toggles. Checking the bypass disables the shift
    ''' characters and shift points fields, and unchecking it restores them.
    ''' </summary>
    Private Sub ShiftBypass_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ShiftBypass.CheckedChanged
        If ShiftBypass.Checked = True Then
            ShiftCharLabel.Enabled = False
            ShiftChars.Enabled = False
            ShiftChars.BackColor = Me.BackColor
            ShiftPntLabel.Enabled = False
            ShiftPnts.Enabled = False
            ShiftPnts.BackColor = Me.BackColor
        Else
            ShiftCharLabel.Enabled = True
            ShiftChars.Enabled = True
            ShiftChars.BackColor = Nothing
            ShiftPntLabel.Enabled = True
            ShiftPnts.Enabled = True
            ShiftPnts.BackColor = Nothing
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, "PriStyleMan")
    End Sub

    Private Sub StyKillExt_Click(sender As System.Object, e As System.EventArgs) Handles StyDel.Click
        ' The comparison ignores case, so "!Default" or "!DEFAULT" is also protected.
        If StyLst.Text.ToLower <> "!default" Then
            ' Only the copy in the application's Data folder is deleted. If the selected style was
            ' found somewhere else, no file exists here and nothing happens. After a deletion the
            ' list entry is removed and the controls are reset to their defaults.
            Dim Fil As String = My.Application.Info.DirectoryPath & "\Data\" & StyLst.Text & ".XSF"
            If File.Exists(Fil) Then
                File.Delete(Fil)
                StyLst.Items.Remove(StyLst.SelectedItem)
                ClearControls()
            End If
        Else
            MsgBox("Cannot Delete Default Style", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Prompts for a name, using the selected style as the default, and trims the reply. An empty
    ''' reply ends the save.
    ''' </summary>
    Private Sub StySaveExt_Click(sender As System.Object, e As System.EventArgs) Handles StySav.Click
        Const Msg As String = "Enter the name to use for the external style file.  Do not include an extension, the application will append its own."
        Const Ttl As String = "Save Style"
        Dim Def As String = StyLst.Text
        Dim Res As String = InputWindow(Msg, Ttl, Def, Center(WindowsRect(ActEdt))).Trim
        If Res <> "" Then
            Dim Writeable As Boolean = True
            ' Written as ".XSF", the case that Delete and the style search look for, so that file
            ' systems which match names by case find it too.
            Dim Fil As String = My.Application.Info.DirectoryPath & "\Data\" & Res & ".XSF"
            If File.Exists(Fil) = True Then
                ' An existing file is overwritten only if its read-only attribute is clear.
                If (GetAttr(Fil) And FileAttribute.ReadOnly) = FileAttribute.ReadOnly Then
                    MsgBox("Selected file exists and is read-only! ", MsgBoxStyle.Exclamation, Me.Text)
                    Writeable = False
                End If
            End If
            If Writeable = True Then
                Dim Vals As Dictionary(Of String, String) = GetControls()
                If ImgCur.Checked = True Then
                    ' ImageMeth is not produced by GetControls, so it is added here. It stays
                    ' absent if neither image button is checked.
                    Vals.Add("ImageMeth", "1")
                ElseIf ImgMax.Checked = True Then
                    Vals.Add("ImageMeth", "2")
                End If
                If DrawPoly.Checked = True Then
                    ' DrawLinObj is already in the dictionary, so it is assigned here instead of
                    ' added, because Add would throw on the duplicate key.
                    Vals.Item("DrawLinObj") = "1"
                ElseIf DrawLine.Checked = True Then
                    Vals.Item("DrawLinObj") = "2"
                End If
                If SettingsWrite(Fil, Vals) = True Then
                    ' Contains compares case-sensitively, so a name that differs only in case from
                    ' a listed one is added as a second entry.
                    If StyLst.Items.Contains(Res) = False Then StyLst.Items.Add(Res)
                    ' Setting the text selects the saved entry and raises SelectedIndexChanged.
                    ' IsInit makes that handler skip reloading, so the controls keep the values
                    ' that were just saved.
                    IsInit = True
                    StyLst.Text = Res
                    IsInit = False
                End If
            End If
        End If
    End Sub 'StySaveExtClick

    Private Sub StyLst_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles StyLst.SelectedIndexChanged
        If IsInit = False Then
            If StyLst.Text <> "" Then
                ' FindStyleByName resolves the name to a file path. An empty result leaves the
                ' controls untouched.
                Dim Nam As String = FindStyleByName(StyLst.Text, "XSF")
                If Nam <> "" Then
                    Dim Vals As Dictionary(Of String, String) = SettingsRead(Nam)
                    SetControls(Vals)
                    ' Item throws if the file lacks the key. Values other than "1" and "2" leave
                    ' the radio buttons as they were.
                    Dim Method As String = Vals.Item("ImageMeth")
                    If Method = "1" Then
                        ImgCur.Checked = True
                    ElseIf Method = "2" Then
                        ImgMax.Checked = True
                    End If
                    Dim LinObj As String = Vals.Item("DrawLinObj")
                    If LinObj = "1" Then
                        DrawPoly.Checked = True
                    ElseIf LinObj = "2" Then
                        DrawLine.Checked = True
                    End If

                    ' Save and Delete are enabled only when the style exists in the application's
                    ' Data folder. The status label shows the path the style was actually read
                    ' from.
                    Dim Exists As Boolean = File.Exists(My.Application.Info.DirectoryPath & "\Data\" & StyLst.Text & ".XSF")
                    If Exists = True Then
                        StySav.Enabled = True
                        StyDel.Enabled = True
                    Else
                        StySav.Enabled = False
                        StyDel.Enabled = False
                    End If

                    StaLab.Text = Nam
                End If
            End If
        End If
    End Sub 'StyLstSelectedIndexChanged

    ''' <summary>
    ''' The wrap height and gap fields and their pick buttons follow the wrap columns check box.
    ''' When re-enabled, the fields take the style list's background colour.
    ''' </summary>
    Private Sub WrapCols_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles WrapCols.CheckedChanged
        If WrapCols.Checked = False Then
            WrapDistLbl.Enabled = False
            WrapDist.Enabled = False
            WrapDist.BackColor = Me.BackColor
            WrapDistPick.Enabled = False
            WrapGapLbl.Enabled = False
            WrapGap.Enabled = False
            WrapGap.BackColor = Me.BackColor
            WrapGapPick.Enabled = False
        Else
            WrapDistLbl.Enabled = True
            WrapDist.Enabled = True
            WrapDist.BackColor = StyLst.BackColor
            WrapDistPick.Enabled = True
            WrapGapLbl.Enabled = True
            WrapGap.Enabled = True
            WrapGap.BackColor = StyLst.BackColor
            WrapGapPick.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Hides the dialog so a distance can be entered or picked in the drawing, since zero and
    ''' negative distances are refused by the prompt. A result of 10.1, for example, is written as
    ''' "10.1000". The form is shown again whatever the prompt status, including a cancel.
    ''' </summary>
    Private Sub WrapDistPick_Click(sender As System.Object, e As System.EventArgs) Handles WrapDistPick.Click
        FormHide(ActEdt, Me, False)
        Dim Opt As New PromptDistanceOptions(vbCrLf & "DS> Wrap Column Height:")
        Opt.AllowZero = False
        Opt.AllowNegative = False
        Dim DistRes As PromptDoubleResult = ActEdt.GetDistance(Opt)
        If DistRes.Status = PromptStatus.OK Then
            WrapDist.Text = DistRes.Value.ToString("0.0000")
        End If
        FormShow(ActEdt, Me, False)
    End Sub
    ''' <summary>
    ''' Same flow as the height pick, but for the gap between wrapped columns.
    ''' </summary>
    Private Sub WrapGapPick_Click(sender As System.Object, e As System.EventArgs) Handles WrapGapPick.Click
        FormHide(ActEdt, Me, False)
        Dim Opt As New PromptDistanceOptions(vbCrLf & "DS> Wrap Gap Distance:")
        Opt.AllowZero = False
        Opt.AllowNegative = False
        Dim DistRes As PromptDoubleResult = ActEdt.GetDistance(Opt)
        If DistRes.Status = PromptStatus.OK Then
            WrapGap.Text = DistRes.Value.ToString("0.0000")
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' Resets every control to its default, as done after a deletion. Changing the wrap, bypass,
    ''' line weight and image check boxes raises their CheckedChanged handlers, which reset the
    ''' dependent fields' enabled state. Those handlers only run when the value actually changes.
    ''' </summary>
    Private Sub ClearControls()
        InsLayer.Text = ""
        FillLayer.Text = ""
        FillOvrCol.Text = "7"
        FillByLayer.Checked = False
        LineLayer.Text = ""
        LineOvrCol.Text = "7"
        LineByLayer.Checked = False
        TextLayer.Text = ""
        TextOvrCol.Text = "7"
        TextByLayer.Checked = False
        FntOvrNormal.Text = ""
        FntLayNormal.Text = ""
        FntColNormal.Text = ""
        FntOvrItalic.Text = ""
        FntLayItalic.Text = ""
        FntColItalic.Text = ""
        FntOvrBold.Text = ""
        FntLayBold.Text = ""
        FntColBold.Text = ""
        FntOvrBoldItalic.Text = ""
        FntLayBoldItalic.Text = ""
        FntColBoldItalic.Text = ""
        ShiftBypass.Checked = False
        ShiftChars.Text = "( )"
        ShiftPnts.Text = "2"
        PntScale.Text = "1.00"
        FntScale.Text = "0.65"
        FntPadPt.Text = "3"
        BkgdColor.Text = ""
        BordWidth.Text = ""
        WrapCols.Checked = False
        WrapDist.Text = "10.10"
        WrapGap.Text = "0.75"
        FontProp.Checked = True
        CellBord.Checked = True
        FillData.Checked = True
        ExcelGrid.Checked = False
        ProcShapes.Checked = True
        ProcImages.Checked = True
        ProcCharts.Checked = True
        ProcControls.Checked = True
        ImgCur.Checked = True
        ImgMax.Checked = False
        DrawLine.Checked = False
        DrawPoly.Checked = True
        PolyThinFac.Text = "0.2"
        PolyMedFac.Text = "0.6"
        PolyThickFac.Text = "1.2"
        LayByLinWgt.Checked = False
        PolyHairLay.Text = "xlHairline"
        PolyThinLay.Text = "xlThin"
        PolyMedLay.Text = "xlMedium"
        PolyThickLay.Text = "xlThick"
    End Sub

    ''' <summary>
    ''' Builds one entry per control, each keyed by the control's name. Check boxes become "True" or
    ''' "False", and DrawLinObj is "2" when lines are drawn and "1" otherwise. Because Add throws on
    ''' a duplicate key, each key appears once. Callers that add keys must use names not listed
    ''' here.
    ''' </summary>
    Private Function GetControls() As Dictionary(Of String, String)
        Dim Vals As New Dictionary(Of String, String)
        Vals.Add("InsLayer", InsLayer.Text)
        Vals.Add("FillLayer", FillLayer.Text)
        Vals.Add("FillOvrCol", FillOvrCol.Text)
        Vals.Add("FillByLayer", IIf(FillByLayer.Checked = True, "True", "False"))
        Vals.Add("LineLayer", LineLayer.Text)
        Vals.Add("LineOvrCol", LineOvrCol.Text)
        Vals.Add("LineByLayer", IIf(LineByLayer.Checked = True, "True", "False"))
        Vals.Add("TextLayer", TextLayer.Text)
        Vals.Add("TextOvrCol", TextOvrCol.Text)
        Vals.Add("TextByLayer", IIf(TextByLayer.Checked = True, "True", "False"))
        Vals.Add("FntOvrNormal", FntOvrNormal.Text)
        Vals.Add("FntLayNormal", FntLayNormal.Text)
        Vals.Add("FntColNormal", FntColNormal.Text)
        Vals.Add("FntOvrItalic", FntOvrItalic.Text)
        Vals.Add("FntLayItalic", FntLayItalic.Text)
        Vals.Add("FntColItalic", FntColItalic.Text)
        Vals.Add("FntOvrBold", FntOvrBold.Text)
        Vals.Add("FntLayBold", FntLayBold.Text)
        Vals.Add("FntColBold", FntColBold.Text)
        Vals.Add("FntOvrBoldItalic", FntOvrBoldItalic.Text)
        Vals.Add("FntLayBoldItalic", FntLayBoldItalic.Text)
        Vals.Add("FntColBoldItalic", FntColBoldItalic.Text)
        Vals.Add("ShiftBypass", IIf(ShiftBypass.Checked = True, "True", "False"))
        Vals.Add("ShiftChars", ShiftChars.Text)
        Vals.Add("ShiftPnts", ShiftPnts.Text)
        Vals.Add("PntScale", PntScale.Text)
        Vals.Add("FntScale", FntScale.Text)
        Vals.Add("FntPadPt", FntPadPt.Text)
        Vals.Add("BkgdColor", BkgdColor.Text)
        Vals.Add("BordWidth", BordWidth.Text)
        Vals.Add("WrapCols", IIf(WrapCols.Checked = True, "True", "False"))
        Vals.Add("WrapDist", WrapDist.Text)
        Vals.Add("WrapGap", WrapGap.Text)
        Vals.Add("FontProp", IIf(FontProp.Checked = True, "True", "False"))
        Vals.Add("CellBord", IIf(CellBord.Checked = True, "True", "False"))
        Vals.Add("FillData", IIf(FillData.Checked = True, "True", "False"))
        Vals.Add("ExcelGrid", IIf(ExcelGrid.Checked = True, "True", "False"))
        Vals.Add("ProcShapes", IIf(ProcShapes.Checked = True, "True", "False"))
        Vals.Add("ProcImages", IIf(ProcImages.Checked = True, "True", "False"))
        Vals.Add("ProcCharts", IIf(ProcCharts.Checked = True, "True", "False"))
        Vals.Add("ProcControls", IIf(ProcControls.Checked = True, "True", "False"))
        Vals.Add("ImgCur", IIf(ImgCur.Checked = True, "True", "False"))
        Vals.Add("ImgMax", IIf(ImgMax.Checked = True, "True", "False"))
        Vals.Add("DrawLinObj", IIf(DrawLine.Checked = True, "2", "1"))
        Vals.Add("PolyThinFac", PolyThinFac.Text)
        Vals.Add("PolyMedFac", PolyMedFac.Text)
        Vals.Add("PolyThickFac", PolyThickFac.Text)
        Vals.Add("LayByLinWgt", IIf(LayByLinWgt.Checked = True, "True", "False"))
        Vals.Add("PolyHairLay", PolyHairLay.Text)
        Vals.Add("PolyThinLay", PolyThinLay.Text)
        Vals.Add("PolyMedLay", PolyMedLay.Text)
        Vals.Add("PolyThickLay", PolyThickLay.Text)
        Return Vals
    End Function 'GetControls

End Class
