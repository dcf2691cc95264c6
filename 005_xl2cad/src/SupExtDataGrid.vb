Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.EditorInput
Imports CadApp = Bricscad.ApplicationServices.Application

''' <summary>DataGridView helpers: red-marked rows and sending a grid to a browser, table, Excel or Word.</summary>
Public Module SupExtDataGrid

    ''' <summary>True when any cell of the row has red text or a red background.</summary>
    Public Function RowHasRed(ByVal Grd As DataGridView, ByVal Row As Integer) As Boolean
        For Each Cel As DataGridViewCell In Grd.Rows(Row).Cells
            If Cel.HasStyle AndAlso (Cel.Style.ForeColor.ToArgb = System.Drawing.Color.Red.ToArgb OrElse
                                     Cel.Style.BackColor.ToArgb = System.Drawing.Color.Red.ToArgb) Then Return True
        Next
        Return False
    End Function

    ''' <summary>Writes the grid as an HTML table to %TEMP% and opens it with the shell.</summary>
    Public Sub SendToBrowser(ByVal Grd As DataGridView)
        Dim HtmFil As String = Path.Combine(Path.GetTempPath(), "xl2cad_" & Grd.Name & ".htm")
        File.WriteAllText(HtmFil, GridHtml(Grd, False), Encoding.UTF8)
        OpenShell(HtmFil)
    End Sub

    ''' <summary>Creates a drawing table of the grid (header row first) at a picked point.</summary>
    Public Sub SendToTable(ByVal Grd As DataGridView)
        Dim Edt As Editor = SupExtEditor.ActEdt()
        Dim Frm As Form = Grd.FindForm()
        If Frm IsNot Nothing Then SupExtEditor.FormHide(Edt, Frm, False)
        Try
            Dim PntRes As PromptPointResult = Edt.GetPoint(New PromptPointOptions(vbLf & "DS> Pick Table Insertion Point:"))
            If PntRes.Status <> PromptStatus.OK Then Return
            Dim Cols As List(Of DataGridViewColumn) = VisibleColumns(Grd)
            Dim Rows As List(Of DataGridViewRow) = SelectedRows(Grd, False)
            If Cols.Count = 0 Then Return
            Dim Doc = CadApp.DocumentManager.MdiActiveDocument
            Using Doc.LockDocument()
                Dim Dbs As Database = Doc.Database
                Using Trn As Transaction = Dbs.TransactionManager.StartTransaction
                    Dim Tbl As New Table
                    Tbl.SetDatabaseDefaults(Dbs)
                    Tbl.Position = PntRes.Value
                    Tbl.SetSize(Rows.Count + 1, Cols.Count)
                    For Col As Integer = 0 To Cols.Count - 1
                        Tbl.Cells(0, Col).TextString = Cols(Col).HeaderText
                        For Row As Integer = 0 To Rows.Count - 1
                            Tbl.Cells(Row + 1, Col).TextString = CellText(Rows(Row).Cells(Cols(Col).Index))
                        Next
                    Next
                    Dim SpcRec As BlockTableRecord = Trn.GetObject(Dbs.CurrentSpaceId, OpenMode.ForWrite)
                    SpcRec.AppendEntity(Tbl)
                    Trn.AddNewlyCreatedDBObject(Tbl, True)
                    Trn.Commit()
                End Using
            End Using
        Finally
            If Frm IsNot Nothing Then SupExtEditor.FormShow(Edt, Frm, False)
        End Try
    End Sub

    ''' <summary>Writes the grid into a new Excel workbook; SelOnly limits it to the selected rows.</summary>
    Public Sub SendToExcel(ByVal Grd As DataGridView, ByVal SelOnly As Boolean)
        Dim XlApp As Object
        Try
            XlApp = GetObject(, "Excel.Application")
        Catch
            XlApp = CreateObject("Excel.Application")
        End Try
        XlApp.Visible = True
        XlApp.Workbooks.Add()
        Dim Cols As List(Of DataGridViewColumn) = VisibleColumns(Grd)
        Dim Rows As List(Of DataGridViewRow) = SelectedRows(Grd, SelOnly)
        For Col As Integer = 0 To Cols.Count - 1
            XlApp.Cells(1, Col + 1).Value = Cols(Col).HeaderText
            XlApp.Cells(1, Col + 1).Font.Bold = True
            For Row As Integer = 0 To Rows.Count - 1
                XlApp.Cells(Row + 2, Col + 1).Value = CellText(Rows(Row).Cells(Cols(Col).Index))
            Next
        Next
        Try
            XlApp.ActiveSheet.UsedRange.Columns.AutoFit()
        Catch
        End Try
    End Sub

    ''' <summary>Writes the grid as a document Word opens (HTML with .doc extension) and opens it.</summary>
    Public Sub SendToWord(ByVal Grd As DataGridView, ByVal SelOnly As Boolean)
        Dim DocFil As String = Path.Combine(Path.GetTempPath(), "xl2cad_" & Grd.Name & ".doc")
        File.WriteAllText(DocFil, GridHtml(Grd, SelOnly), Encoding.UTF8)
        OpenShell(DocFil)
    End Sub

    ' The grid as an HTML page holding one table (header row from the column headers).
    Private Function GridHtml(ByVal Grd As DataGridView, ByVal SelOnly As Boolean) As String
        Dim Cols As List(Of DataGridViewColumn) = VisibleColumns(Grd)
        Dim Sbd As New StringBuilder
        Sbd.AppendLine("<html><head><meta charset=""utf-8""><title>" & WebUtility.HtmlEncode(TitleOf(Grd)) & "</title></head><body>")
        Sbd.AppendLine("<table border=""1"" cellspacing=""0"" cellpadding=""3"">")
        Sbd.Append("<tr>")
        For Each Col As DataGridViewColumn In Cols
            Sbd.Append("<th>" & WebUtility.HtmlEncode(Col.HeaderText) & "</th>")
        Next
        Sbd.AppendLine("</tr>")
        For Each Row As DataGridViewRow In SelectedRows(Grd, SelOnly)
            Sbd.Append("<tr>")
            For Each Col As DataGridViewColumn In Cols
                Sbd.Append("<td>" & WebUtility.HtmlEncode(CellText(Row.Cells(Col.Index))) & "</td>")
            Next
            Sbd.AppendLine("</tr>")
        Next
        Sbd.AppendLine("</table></body></html>")
        Return Sbd.ToString
    End Function

    Private Function TitleOf(ByVal Grd As DataGridView) As String
        Dim Frm As Form = Grd.FindForm()
        If Frm IsNot Nothing Then Return Frm.Text
        Return Grd.Name
    End Function

    Private Function VisibleColumns(ByVal Grd As DataGridView) As List(Of DataGridViewColumn)
        Dim Res As New List(Of DataGridViewColumn)
        For Each Col As DataGridViewColumn In Grd.Columns
            If Col.Visible Then Res.Add(Col)
        Next
        Res.Sort(Function(A, B) A.DisplayIndex.CompareTo(B.DisplayIndex))
        Return Res
    End Function

    ' The visible rows (only the selected ones when SelOnly is True), without the new-row line.
    Private Function SelectedRows(ByVal Grd As DataGridView, ByVal SelOnly As Boolean) As List(Of DataGridViewRow)
        Dim Res As New List(Of DataGridViewRow)
        For Each Row As DataGridViewRow In Grd.Rows
            If Row.IsNewRow OrElse Not Row.Visible Then Continue For
            If SelOnly AndAlso Not Row.Selected Then Continue For
            Res.Add(Row)
        Next
        Return Res
    End Function

    Private Function CellText(ByVal Cel As DataGridViewCell) As String
        If Cel.FormattedValue IsNot Nothing Then Return Cel.FormattedValue.ToString
        If Cel.Value Is Nothing Then Return ""
        Return Cel.Value.ToString
    End Function

    ' Opens a file with the shell; when that fails the path is shown on the command line.
    Private Sub OpenShell(ByVal FilNam As String)
        Try
            Process.Start(New ProcessStartInfo(FilNam) With {.UseShellExecute = True})
        Catch
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "File written: " & FilNam, True)
        End Try
    End Sub

End Module
