' Exports a rectangular arrangement of drawing annotation to a spreadsheet. The user picks a
' method: Freetext selects text and mtext directly, while Linework selects lines and polylines
' around the text. Array2Table turns the selection into a grid whose cells carry the string in
' Value and a rotation angle in Tag. The grid is then written either through a COM Excel session
' when AppMod is "ActiveX", or into a new .xlsx via ClosedXML when AppMod is "Direct", which is
' saved where the user chooses and then opened.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports System.Collections.Generic
Imports System.IO
Imports System.Windows.Forms
Public Module SecAnnoExport

    Public Sub AnnoExportSub()

        Dim CADSection As String = "XL2CADTAE"

        '
        '   Get Annotation Export Method
        '
        Dim AnoOpt As New PromptKeywordOptions(vbCrLf & "DS> Method:")
        With AnoOpt
            .Keywords.Add("Linework")
            .Keywords.Add("Freetext")
            ' The default keyword is the last method stored under ScnMth in the XL2CADTAE section,
            ' falling back to Linework when none is stored.
            .Keywords.Default = RegGetValue("XL2CAD", CADSection, "ScnMth", "Linework")
            .AllowNone = True
        End With
        Dim AnoRes As PromptResult = ActEdt.GetKeywords(AnoOpt)
        If AnoRes.Status <> PromptStatus.OK Then
            Exit Sub
        End If

        ' Stored before any selection is made, so a cancelled selection still remembers the chosen
        ' method for next time.
        RegPutValue("XL2CAD", CADSection, "ScnMth", AnoRes.StringResult)

        '
        '   Setup Export Table
        '
        Dim ExpTbl As DataGridView = Nothing

        ' The two branches differ only in the object types the filter allows and the first flag
        ' passed to Array2Table; a failed selection exits the Select with ExpTbl still Nothing.
        Select Case AnoRes.StringResult

            Case "Freetext"

                '
                '   Setup Selection Filter
                '
                Dim FltLst As New List(Of TypedValue)
                FltLst.Add(New TypedValue(DxfCode.Start, "TEXT,MTEXT"))
                EchoString(ActEdt(), "DS> Select a Rectangular Array of Text/Mtext ...", True)

                Dim FltSel As New SelectionFilter(FltLst.ToArray)
                Dim SelRes = ActEdt().GetSelection(FltSel)
                If SelRes.Status <> PromptStatus.OK Then Exit Select

                ' The transaction is disposed without Commit, so it is aborted once the grid has
                ' been built.
                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction()
                    ExpTbl = Array2Table(New List(Of ObjectId)(SelRes.Value.GetObjectIds), False, True)
                End Using

            Case "Linework"
                '
                '   Setup Selection Filter
                '
                Dim FltLst As New List(Of TypedValue)
                FltLst.Add(New TypedValue(DxfCode.Start, "LINE,LWPOLYLINE"))
                EchoString(ActEdt(), "DS> Select Linear Objects Surrounding Annotation ...", True)

                Dim FltSel As New SelectionFilter(FltLst.ToArray)
                Dim SelRes = ActEdt().GetSelection(FltSel)
                If SelRes.Status <> PromptStatus.OK Then Exit Select

                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction()
                    ExpTbl = Array2Table(New List(Of ObjectId)(SelRes.Value.GetObjectIds), True, True)
                End Using

        End Select

        ' Stops when no grid was produced, for example after a cancelled selection.
        If ExpTbl Is Nothing Then Exit Sub

        '
        '   Push Annotation to Excel
        '
        If AppMod = "ActiveX" Then

            Using ctl As New ExcelComDriver(-1, True)

                If ctl.Connected Then

                    ctl.ExcelOpened = False
                    ctl.SheetAdd(DwgName(ActEdt()), 0)

                    ' DataGridView indexing is (column, row), hence ExpTbl(ColNdx, RowNdx); the
                    ' indices go to CellActivate zero-based, as they stand.
                    For RowNdx As Integer = 0 To ExpTbl.RowCount - 1
                        For ColNdx As Integer = 0 To ExpTbl.ColumnCount - 1
                            ctl.CellActivate(RowNdx, ColNdx)
                            ctl.CellSetString(CStr(ExpTbl(ColNdx, RowNdx).Value))
                            ' A Tag of 0 means unrotated text, so a rotation is applied only for
                            ' non-zero angles.
                            If ExpTbl(ColNdx, RowNdx).Tag <> 0.0 Then
                                ctl.CellSetRotation(CDbl(ExpTbl(ColNdx, RowNdx).Tag))
                            End If
                        Next
                    Next

                    ctl.AutoFit()

                End If

            End Using


        ElseIf AppMod = "Direct" Then

            '
            '   Open Save Panel
            '
            Using saveFileDialog1 As New System.Windows.Forms.SaveFileDialog With
                {.Filter = "OpenXML Spreadsheet Files (*.xlsx)|*.xlsx",
                .Title = "Designate Output File",
                .FileName = Path.ChangeExtension(FullName(ActEdt), ".xlsx")}
                ' The dialog opens in the drawing's folder with the drawing's name and an .xlsx
                ' extension, e.g. Plan.dwg suggests Plan.xlsx beside it.
                saveFileDialog1.InitialDirectory = Path.GetDirectoryName(saveFileDialog1.FileName)
                If saveFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub


                Using wbk As Object = New ClosedXML.Excel.XLWorkbook

                    Dim WrapCols As New List(Of Integer)
                    Dim wks As ClosedXML.Excel.IXLWorksheet = wbk.Worksheets.Add("Sheet1")

                    For RowNdx As Integer = 0 To ExpTbl.RowCount - 1
                        For ColNdx As Integer = 0 To ExpTbl.ColumnCount - 1
                            '   Values are one based in Excel
                            wks.Cell(RowNdx + 1, ColNdx + 1).Value = ExpTbl(ColNdx, RowNdx).Value
                            ' Only rotated cells are checked for multi-line text, and each
                            ' affected column index is recorded once.
                            If ExpTbl(ColNdx, RowNdx).Tag <> 0.0 Then
                                ' CInt rounds the angle to a whole number, so 89.6 becomes 90.
                                wks.Cell(RowNdx + 1, ColNdx + 1).Style.Alignment.SetTextRotation(CInt(ExpTbl(ColNdx, RowNdx).Tag))
                                If ExpTbl(ColNdx, RowNdx).Value.ToString.Contains(vbCrLf) AndAlso Not WrapCols.Contains(ColNdx) Then
                                    WrapCols.Add(ColNdx)
                                End If
                            End If
                        Next
                    Next

                    wks.Columns.AdjustToContents()
                    wks.Rows.AdjustToContents()

                    '   Manage Multi Line Columns
                    For Each ColNdx As Integer In WrapCols
                        ' Widening runs after AdjustToContents, so it scales the fitted width,
                        ' e.g. a fitted width of 20 becomes 30.
                        With wks.Column(ColNdx + 1)
                            .Width = .Width * 1.5
                        End With
                    Next

                    '
                    '   Save to File
                    '
                    wbk.SaveAs(saveFileDialog1.FileName)

                End Using

                ' Opens the saved workbook with whatever program the system associates with .xlsx.
                Process.Start(saveFileDialog1.FileName)

            End Using

        End If

    End Sub

End Module
