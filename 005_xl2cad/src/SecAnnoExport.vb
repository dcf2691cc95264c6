' Exports a grid of annotation text from the drawing to a spreadsheet. The user picks Linework or
' Freetext, and the choice is stored in the registry as the next default. Either the selected text
' objects or the lines around the text are turned into a DataGridView by SupExtText.Array2Table.
' The grid is then written cell by cell, either into a running Excel through ExcelComDriver or
' into an .xlsx file built with ClosedXML. Each cell's Tag carries a text rotation, and it is
' applied whenever it is nonzero.
Imports System.IO
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports Teigha.DatabaseServices
Imports Teigha.Colors
Imports Teigha.Runtime
Imports Teigha.LayerServices
Imports Teigha.Geometry
Imports Teigha.Windows
Imports Bricscad.ApplicationServices
Imports Bricscad.Windows
Imports Bricscad.EditorInput
Imports Bricscad.LayerManager
Imports Bricscad.Runtime
Imports ClosedXML
Imports ClosedXML.Excel
Imports DXL = DocumentFormat.OpenXml.Spreadsheet

Module SecAnnoExport

    Public Sub AnnoExportSub()

        ' Registry section under "XL2CAD" where the last chosen method is kept, so later runs
        ' offer it as the default.
        Dim strMth As String = "XL2CADTAE"
        Dim keyOpt As New PromptKeywordOptions(vbCrLf & "DS> Method:")
        keyOpt.Keywords.Add("Linework")
        keyOpt.Keywords.Add("Freetext")
        keyOpt.Keywords.Default = SupExtRegistry.RegGetValue("XL2CAD", strMth, "ScnMth", "Linework")
        keyOpt.AllowNone = True
        Dim keyRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(keyOpt)
        ' Any status other than OK ends the command, and nothing is stored or exported.
        If keyRes.Status = PromptStatus.OK Then
            Dim dgvPrp As DataGridView = Nothing
            ' The choice is stored before any selection, so it becomes the next default even if
            ' the selection that follows is cancelled.
            SupExtRegistry.RegPutValue("XL2CAD", strMth, "ScnMth", keyRes.StringResult)
            Select Case keyRes.StringResult
                Case "Freetext"
                    Dim lstTyp As New List(Of TypedValue)
                    ' DxfCode.Start with a comma-separated list lets the selection accept either
                    ' entity type.
                    lstTyp.Add(New TypedValue(DxfCode.Start, "TEXT,MTEXT"))
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select a Rectangular Array of Text/Mtext ...", True)
                    Dim selFlt As New SelectionFilter(lstTyp.ToArray)
                    Dim selRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selFlt)
                    If selRes.Status = PromptStatus.OK Then
                        ' This transaction is disposed without Commit, so nothing done through it
                        ' during the table build is kept.
                        Using xact As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            ' Freetext passes False as the second argument to Array2Table, while
                            ' Linework passes True; both pass True as the third.
                            dgvPrp = SupExtText.Array2Table(New List(Of ObjectId)(selRes.Value.GetObjectIds), False, True)
                        End Using
                    End If
                Case "Linework"
                    Dim lstTyp As New List(Of TypedValue)
                    lstTyp.Add(New TypedValue(DxfCode.Start, "LINE,LWPOLYLINE"))
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Linear Objects Surrounding Annotation ...", True)
                    Dim selFlt As New SelectionFilter(lstTyp.ToArray)
                    Dim selRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selFlt)
                    If selRes.Status = PromptStatus.OK Then
                        Using xact As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            dgvPrp = SupExtText.Array2Table(New List(Of ObjectId)(selRes.Value.GetObjectIds), True, True)
                        End Using
                    End If
            End Select

            ' dgvPrp stays Nothing when the selection was not OK, and then nothing is written.
            If dgvPrp IsNot Nothing Then
                ' AppMod picks the output route: "ActiveX" drives Excel directly and "Direct"
                ' writes a file. Any other value exports nothing.
                If AppSupport.AppMod = "ActiveX" Then 'Content Populators
                    Using xlApp As New ExcelComDriver(-1, True)
                        If xlApp.Connected = True Then
                            xlApp.ExcelOpened = False
                            ' The new sheet is named after the current drawing and added at
                            ' position 0.
                            xlApp.SheetAdd(SupExtEditor.DwgName(SupExtEditor.ActEdt), 0)
                            For intRow As Integer = 0 To dgvPrp.RowCount - 1
                                For intCol As Integer = 0 To dgvPrp.ColumnCount - 1
                                    xlApp.CellActivate(intRow, intCol)
                                    ' DataGridView.Item takes the column first and then the row,
                                    ' which is the reverse of the loop order.
                                    xlApp.CellSetString(dgvPrp.Item(intCol, intRow).Value)
                                    ' A Tag of 0 means no rotation, so unrotated cells keep
                                    ' Excel's default orientation.
                                    If dgvPrp.Item(intCol, intRow).Tag <> 0.0# Then xlApp.CellSetRotation(dgvPrp.Item(intCol, intRow).Tag)
                                Next
                            Next
                            xlApp.AutoFit()
                        End If
                    End Using
                ElseIf AppSupport.AppMod = "Direct" Then
                    Using saveFileDialog1 As New SaveFileDialog()
                        saveFileDialog1.Filter = "OpenXML Spreadsheet Files (*.xlsx)|*.xlsx"
                        saveFileDialog1.Title = "Designate Output File"
                        ' The suggested output is the drawing's own path with an .xlsx extension,
                        ' for example C:\a\plan.dwg becomes C:\a\plan.xlsx.
                        saveFileDialog1.FileName = System.IO.Path.ChangeExtension(SupExtEditor.FullName(SupExtEditor.ActEdt), ".xlsx")
                        saveFileDialog1.InitialDirectory = System.IO.Path.GetDirectoryName(saveFileDialog1.FileName)
                        If saveFileDialog1.ShowDialog() = DialogResult.OK Then
                            Using xlBook As Object = New ClosedXML.Excel.XLWorkbook()

                                Dim lstInt As New List(Of Integer)
                                Dim xlSheet As IXLWorksheet = xlBook.Worksheets.Add("Sheet1")
                                For intRow As Integer = 0 To dgvPrp.RowCount - 1
                                    For intCol As Integer = 0 To dgvPrp.ColumnCount - 1
                                        ' ClosedXML cells are numbered from 1, so grid cell (row
                                        ' 0, column 0) lands in A1.
                                        xlSheet.Cell(intRow + 1, intCol + 1).Value = dgvPrp.Item(intCol, intRow).Value
                                        If dgvPrp.Item(intCol, intRow).Tag <> 0.0# Then
                                            xlSheet.Cell(intRow + 1, intCol + 1).Style.Alignment.SetTextRotation(dgvPrp.Item(intCol, intRow).Tag)
                                            ' A column is recorded once, and only when it holds
                                            ' rotated text that spans several lines, since such
                                            ' cells are widened below.
                                            If dgvPrp.Item(intCol, intRow).Value.ToString.Contains(vbCrLf) = True AndAlso lstInt.Contains(intCol) = False Then lstInt.Add(intCol)
                                        End If
                                    Next
                                Next

                                ' Contents are fitted first, so the later widening starts from the
                                ' fitted width.
                                xlSheet.Columns.AdjustToContents()
                                xlSheet.Rows.AdjustToContents()
                                For Each intCol As Integer In lstInt
                                    Dim objCol As IXLColumn = xlSheet.Column(intCol + 1)
                                    ' Recorded columns are widened by half again, for example a
                                    ' fitted width of 12 becomes 18.
                                    objCol.Width = objCol.Width * 1.5#
                                Next
                                xlBook.SaveAs(saveFileDialog1.FileName)
                            End Using
                            ' The saved workbook is opened with whatever program the system
                            ' associates with .xlsx files.
                            Process.Start(saveFileDialog1.FileName)
                        End If
                    End Using
                End If

            End If

        End If
    End Sub
End Module
