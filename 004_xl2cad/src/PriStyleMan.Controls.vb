' Manages the settings controls on the style manager form: it resets them to fixed defaults, packs
' them into a string-keyed dictionary, restores them from such a dictionary, and lets the user
' pick the wrap gap from the drawing. GetControls and SetControls use the same key names, so the
' output of one can be fed back into the other. Check boxes travel as the strings "True" or
' "False". The line/polyline choice travels as "2" or "1" under the single key DrawLinObj rather
' than as two flags.
Imports Autodesk.AutoCAD.EditorInput

Partial Class PriStyleMan
    Inherits System.Windows.Forms.Form

#Region "Control Events"


    ''' <summary>
    ''' Lets the user measure the wrap gap in the drawing instead of typing it; the form is hidden
    ''' first so the editor can take picks, and it is shown again after the prompt whatever the
    ''' prompt's outcome.
    ''' </summary>
    Private Sub WrapGapPick_Click(sender As System.Object, e As System.EventArgs) Handles WrapGapPick.Click
        '
        '   Hide PriStyleMan to Access the Drawing
        '
        FormHide(ActEdt(), Me, False)
        '
        '   Prompt for Wrap Gap Distance
        '
        Dim PntOpt As New PromptDistanceOptions(vbCrLf & "DS> Wrap Gap Distance:")
        ' Zero and negative distances are refused by the prompt itself, so any accepted value is
        ' positive.
        With PntOpt
            .AllowZero = False
            .AllowNegative = False
        End With
        Dim PntRes As PromptDoubleResult = ActEdt().GetDistance(PntOpt)
        ' On cancel or any other non-OK status the existing WrapGap text is left untouched.
        If PntRes.Status = PromptStatus.OK Then
            ' Formats to four decimals, e.g. a picked distance of 0.75 becomes "0.7500".
            WrapGap.Text = PntRes.Value.ToString("0.0000")
        End If

        '
        '   Restore Form Visibility
        '
        FormShow(ActEdt(), Me, False)
    End Sub
#End Region
#Region "Control Management"
    ''' <summary>
    ''' Puts every settings control back to a fixed default: layer and font override fields empty,
    ''' override colours "7", all processing options on, and the polyline option selected with its
    ''' factor and layer defaults.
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

        ' Numeric settings are held as text, so these strings are exactly what GetControls returns
        ' until the user edits them.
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

        ' DrawLine and DrawPoly are set as a pair so exactly one is on; GetControls reads only
        ' DrawLine to choose between them.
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
    ''' Snapshots every control into a new dictionary keyed by control name, except the
    ''' line/polyline choice, which goes under DrawLinObj as "2" for lines and "1" for polylines.
    ''' Text boxes are copied verbatim; check boxes become "True" or "False", the exact strings
    ''' SetControls tests for.
    ''' </summary>
    Private Function GetControls() As Dictionary(Of String, String)

        '
        '   Load Control State Values
        '
        Return New Dictionary(Of String, String) From {
            {"InsLayer", InsLayer.Text},
            {"FillLayer", FillLayer.Text},
            {"FillOvrCol", FillOvrCol.Text},
            {"FillByLayer", CStr(IIf(FillByLayer.Checked, "True", "False"))},
            {"LineLayer", LineLayer.Text},
            {"LineOvrCol", LineOvrCol.Text},
            {"LineByLayer", CStr(IIf(LineByLayer.Checked, "True", "False"))},
            {"TextLayer", TextLayer.Text},
            {"TextOvrCol", TextOvrCol.Text},
            {"TextByLayer", CStr(IIf(TextByLayer.Checked, "True", "False"))},
            {"FntOvrNormal", FntOvrNormal.Text},
            {"FntLayNormal", FntLayNormal.Text},
            {"FntColNormal", FntColNormal.Text},
            {"FntOvrItalic", FntOvrItalic.Text},
            {"FntLayItalic", FntLayItalic.Text},
            {"FntColItalic", FntColItalic.Text},
            {"FntOvrBold", FntOvrBold.Text},
            {"FntLayBold", FntLayBold.Text},
            {"FntColBold", FntColBold.Text},
            {"FntOvrBoldItalic", FntOvrBoldItalic.Text},
            {"FntLayBoldItalic", FntLayBoldItalic.Text},
            {"FntColBoldItalic", FntColBoldItalic.Text},
            {"ShiftBypass", CStr(IIf(ShiftBypass.Checked, "True", "False"))},
            {"ShiftChars", ShiftChars.Text},
            {"ShiftPnts", ShiftPnts.Text},
            {"PntScale", PntScale.Text},
            {"FntScale", FntScale.Text},
            {"FntPadPt", FntPadPt.Text},
            {"BkgdColor", BkgdColor.Text},
            {"BordWidth", BordWidth.Text},
            {"WrapCols", CStr(IIf(WrapCols.Checked, "True", "False"))},
            {"WrapDist", WrapDist.Text},
            {"WrapGap", WrapGap.Text},
            {"FontProp", CStr(IIf(FontProp.Checked, "True", "False"))},
            {"CellBord", CStr(IIf(CellBord.Checked, "True", "False"))},
            {"FillData", CStr(IIf(FillData.Checked, "True", "False"))},
            {"ExcelGrid", CStr(IIf(ExcelGrid.Checked, "True", "False"))},
            {"ProcShapes", CStr(IIf(ProcShapes.Checked, "True", "False"))},
            {"ProcImages", CStr(IIf(ProcImages.Checked, "True", "False"))},
            {"ProcCharts", CStr(IIf(ProcCharts.Checked, "True", "False"))},
            {"ProcControls", CStr(IIf(ProcControls.Checked, "True", "False"))},
            {"ImgCur", CStr(IIf(ImgCur.Checked, "True", "False"))},
            {"ImgMax", CStr(IIf(ImgMax.Checked, "True", "False"))},
            {"DrawLinObj", CStr(IIf(DrawLine.Checked, "2", "1"))},
            {"PolyThinFac", PolyThinFac.Text},
            {"PolyMedFac", PolyMedFac.Text},
            {"PolyThickFac", PolyThickFac.Text},
            {"LayByLinWgt", CStr(IIf(LayByLinWgt.Checked, "True", "False"))},
            {"PolyHairLay", PolyHairLay.Text},
            {"PolyThinLay", PolyThinLay.Text},
            {"PolyMedLay", PolyMedLay.Text},
            {"PolyThickLay", PolyThickLay.Text}
        }

    End Function

    ''' <summary>
    ''' Restores the controls from a dictionary shaped like GetControls' output. Every key read
    ''' through Item must be present, or a KeyNotFoundException is raised part-way through, leaving
    ''' the controls assigned before it already changed; only ImgCur and ImgMax are optional.
    ''' </summary>
    Private Sub SetControls(ByVal SetDic As Dictionary(Of String, String))

        '
        '   Assign Control State Values
        '
        InsLayer.Text = SetDic.Item("InsLayer")
        FillLayer.Text = SetDic.Item("FillLayer")
        FillOvrCol.Text = SetDic.Item("FillOvrCol")
        ' A flag is checked only when its value is exactly "True"; "False", an empty string or any
        ' other text unchecks it.
        FillByLayer.Checked = CBool(IIf(SetDic.Item("FillByLayer") = "True", True, False))
        LineLayer.Text = SetDic.Item("LineLayer")
        LineOvrCol.Text = SetDic.Item("LineOvrCol")
        LineByLayer.Checked = CBool(IIf(SetDic.Item("LineByLayer") = "True", True, False))
        TextLayer.Text = SetDic.Item("TextLayer")
        TextOvrCol.Text = SetDic.Item("TextOvrCol")
        TextByLayer.Checked = CBool(IIf(SetDic.Item("TextByLayer") = "True", True, False))
        FntOvrNormal.Text = SetDic.Item("FntOvrNormal")
        FntLayNormal.Text = SetDic.Item("FntLayNormal")
        FntColNormal.Text = SetDic.Item("FntColNormal")
        FntOvrItalic.Text = SetDic.Item("FntOvrItalic")
        FntLayItalic.Text = SetDic.Item("FntLayItalic")
        FntColItalic.Text = SetDic.Item("FntColItalic")
        FntOvrBold.Text = SetDic.Item("FntOvrBold")
        FntLayBold.Text = SetDic.Item("FntLayBold")
        FntColBold.Text = SetDic.Item("FntColBold")
        FntOvrBoldItalic.Text = SetDic.Item("FntOvrBoldItalic")
        FntLayBoldItalic.Text = SetDic.Item("FntLayBoldItalic")
        FntColBoldItalic.Text = SetDic.Item("FntColBoldItalic")
        ShiftBypass.Checked = CBool(IIf(SetDic.Item("ShiftBypass") = "True", True, False))
        ShiftChars.Text = SetDic.Item("ShiftChars")
        ShiftPnts.Text = SetDic.Item("ShiftPnts")
        PntScale.Text = SetDic.Item("PntScale")
        FntScale.Text = SetDic.Item("FntScale")
        FntPadPt.Text = SetDic.Item("FntPadPt")
        BkgdColor.Text = SetDic.Item("BkgdColor")
        BordWidth.Text = SetDic.Item("BordWidth")
        WrapCols.Checked = CBool(IIf(SetDic.Item("WrapCols") = "True", True, False))
        WrapDist.Text = SetDic.Item("WrapDist")
        WrapGap.Text = SetDic.Item("WrapGap")
        FontProp.Checked = CBool(IIf(SetDic.Item("FontProp") = "True", True, False))
        CellBord.Checked = CBool(IIf(SetDic.Item("CellBord") = "True", True, False))
        FillData.Checked = CBool(IIf(SetDic.Item("FillData") = "True", True, False))
        ExcelGrid.Checked = CBool(IIf(SetDic.Item("ExcelGrid") = "True", True, False))
        ProcShapes.Checked = CBool(IIf(SetDic.Item("ProcShapes") = "True", True, False))
        ProcCharts.Checked = CBool(IIf(SetDic.Item("ProcCharts") = "True", True, False))
        ProcControls.Checked = CBool(IIf(SetDic.Item("ProcControls") = "True", True, False))
        ProcImages.Checked = CBool(IIf(SetDic.Item("ProcImages") = "True", True, False))

        '   Allow backward compatibility
        If SetDic.ContainsKey("ImgCur") Then
            ' When ImgCur or ImgMax is absent, that control keeps whatever state it had before
            ' this call rather than being reset.
            ImgCur.Checked = CBool(IIf(SetDic.Item("ImgCur") = "True", True, False))
        End If
        If SetDic.ContainsKey("ImgMax") Then
            ImgMax.Checked = CBool(IIf(SetDic.Item("ImgMax") = "True", True, False))
        End If

        ' DrawLinObj "2" selects lines and "1" selects polylines; any other value leaves both
        ' options unchecked.
        DrawLine.Checked = CBool(IIf(SetDic.Item("DrawLinObj") = "2", True, False))
        DrawPoly.Checked = CBool(IIf(SetDic.Item("DrawLinObj") = "1", True, False))
        PolyThinFac.Text = SetDic.Item("PolyThinFac")
        PolyMedFac.Text = SetDic.Item("PolyMedFac")
        PolyThickFac.Text = SetDic.Item("PolyThickFac")
        LayByLinWgt.Checked = CBool(IIf(SetDic.Item("LayByLinWgt") = "True", True, False))
        PolyHairLay.Text = SetDic.Item("PolyHairLay")
        PolyThinLay.Text = SetDic.Item("PolyThinLay")
        PolyMedLay.Text = SetDic.Item("PolyMedLay")
        PolyThickLay.Text = SetDic.Item("PolyThickLay")
    End Sub
#End Region

End Class
