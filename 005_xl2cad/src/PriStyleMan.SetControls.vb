' Fills this form's controls from a settings dictionary keyed by control name, with every value
' held as a string. Text fields receive the stored string unchanged, and checkboxes are checked
' only when their value is exactly "True". Every key except ImgCur and ImgMax is read by direct
' indexing, so each must be present. A single DrawLinObj value decides both DrawLine and DrawPoly.
Partial Public Class PriStyleMan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A missing required key raises KeyNotFoundException partway through, leaving the controls
    ''' assigned before it already changed.
    ''' </summary>
    Private Sub SetControls(ByVal SetDic As Dictionary(Of String, String))
        InsLayer.Text = SetDic("InsLayer")
        FillLayer.Text = SetDic("FillLayer")
        FillOvrCol.Text = SetDic("FillOvrCol")
        ' Only the exact string "True" checks the box; "False", an empty string or any other text
        ' leaves it unchecked.
        FillByLayer.Checked = IIf(SetDic("FillByLayer") = "True", True, False)
        LineLayer.Text = SetDic("LineLayer")
        LineOvrCol.Text = SetDic("LineOvrCol")
        LineByLayer.Checked = IIf(SetDic("LineByLayer") = "True", True, False)
        TextLayer.Text = SetDic("TextLayer")
        TextOvrCol.Text = SetDic("TextOvrCol")
        TextByLayer.Checked = IIf(SetDic("TextByLayer") = "True", True, False)

        ' Each of the four font styles has its own Ovr, Lay and Col fields, copied as raw text.
        FntOvrNormal.Text = SetDic("FntOvrNormal")
        FntLayNormal.Text = SetDic("FntLayNormal")
        FntColNormal.Text = SetDic("FntColNormal")
        FntOvrItalic.Text = SetDic("FntOvrItalic")
        FntLayItalic.Text = SetDic("FntLayItalic")
        FntColItalic.Text = SetDic("FntColItalic")
        FntOvrBold.Text = SetDic("FntOvrBold")
        FntLayBold.Text = SetDic("FntLayBold")
        FntColBold.Text = SetDic("FntColBold")
        FntOvrBoldItalic.Text = SetDic("FntOvrBoldItalic")
        FntLayBoldItalic.Text = SetDic("FntLayBoldItalic")
        FntColBoldItalic.Text = SetDic("FntColBoldItalic")

        ShiftBypass.Checked = IIf(SetDic("ShiftBypass") = "True", True, False)
        ShiftChars.Text = SetDic("ShiftChars")
        ShiftPnts.Text = SetDic("ShiftPnts")

        PntScale.Text = SetDic("PntScale")
        FntScale.Text = SetDic("FntScale")
        FntPadPt.Text = SetDic("FntPadPt")
        BkgdColor.Text = SetDic("BkgdColor")
        BordWidth.Text = SetDic("BordWidth")
        WrapCols.Checked = IIf(SetDic("WrapCols") = "True", True, False)
        WrapDist.Text = SetDic("WrapDist")
        WrapGap.Text = SetDic("WrapGap")
        FontProp.Checked = IIf(SetDic("FontProp") = "True", True, False)
        CellBord.Checked = IIf(SetDic("CellBord") = "True", True, False)
        FillData.Checked = IIf(SetDic("FillData") = "True", True, False)
        ExcelGrid.Checked = IIf(SetDic("ExcelGrid") = "True", True, False)

        ProcShapes.Checked = IIf(SetDic("ProcShapes") = "True", True, False)
        ProcCharts.Checked = IIf(SetDic("ProcCharts") = "True", True, False)
        ProcControls.Checked = IIf(SetDic("ProcControls") = "True", True, False)
        ProcImages.Checked = IIf(SetDic("ProcImages") = "True", True, False)

        ' ImgCur and ImgMax are optional keys; when one is absent, its checkbox keeps whatever
        ' state it already had.
        If SetDic.ContainsKey("ImgCur") Then
            ImgCur.Checked = IIf(SetDic("ImgCur") = "True", True, False)
        End If
        If SetDic.ContainsKey("ImgMax") Then
            ImgMax.Checked = IIf(SetDic("ImgMax") = "True", True, False)
        End If

        ' A DrawLinObj of "2" checks DrawLine and unchecks DrawPoly, "1" does the reverse, and any
        ' other value unchecks both.
        DrawLine.Checked = IIf(SetDic("DrawLinObj") = "2", True, False)
        DrawPoly.Checked = IIf(SetDic("DrawLinObj") = "1", True, False)

        ' Factors and layer names are assigned as strings with no parsing or range check in this
        ' method.
        PolyThinFac.Text = SetDic("PolyThinFac")
        PolyMedFac.Text = SetDic("PolyMedFac")
        PolyThickFac.Text = SetDic("PolyThickFac")
        LayByLinWgt.Checked = IIf(SetDic("LayByLinWgt") = "True", True, False)
        PolyHairLay.Text = SetDic("PolyHairLay")
        PolyThinLay.Text = SetDic("PolyThinLay")
        PolyMedLay.Text = SetDic("PolyMedLay")
        PolyThickLay.Text = SetDic("PolyThickLay")
    End Sub

End Class
