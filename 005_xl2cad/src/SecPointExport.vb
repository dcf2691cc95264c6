' Exports the vertex coordinates of user-selected drawing entities to an Excel sheet. The selected
' entities are read in one transaction, each entity's point list is flattened into rows of a
' DataTable named Points, and the table is then passed to a COM-driven Excel session or written to
' an .xlsx file, depending on the application mode. Any other mode value exports nothing.
Imports xl2cad.SupExtEditor
Imports xl2cad.SupExtEntity
Imports xl2cad.SupExtDatabase
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.IO
Imports System.Windows.Forms

Module SecPointExport
    Public Sub PointExportSub()
        EchoString(ActEdt, "DS> Select Objects to Export ...", True)
        Dim vFtr As New List(Of TypedValue)
        ' The wildcard on the entity-type code lets every entity type through the filter.
        vFtr.Add(New TypedValue(DxfCode.Start, "*"))
        Dim sFtr As New SelectionFilter(vFtr.ToArray())
        Dim sRes As PromptSelectionResult = ActEdt.GetSelection(sFtr)
        ' A cancelled or failed selection ends the command before any table is built.
        If sRes.Status <> PromptStatus.OK Then Exit Sub
        Dim objects As DataTable = New DataTable()

        objects.TableName = "Points"
        objects.Columns.Add("Vertex", GetType(Integer))
        objects.Columns.Add("XCoord", GetType(Double))
        objects.Columns.Add("YCoord", GetType(Double))
        objects.Columns.Add("ZCoord", GetType(Double))
        objects.Columns.Add("ObjectId", GetType(String))


        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each objId As ObjectId In sRes.Value.GetObjectIds
                ' Vertex numbering restarts at 1 for each entity, so the rows of one entity are
                ' told apart by the ObjectId column.
                Dim vtx As Integer = 1
                Dim ent As Entity = objId.GetObject(OpenMode.ForRead)

                Dim ptCol As List(Of Point3d) = SupExtEntity.Points(ent, 0)

                For Each pt3d As Point3d In ptCol

                    Dim row As DataRow = objects.Rows.Add()

                    row(0) = vtx
                    row(1) = pt3d.X
                    row(2) = pt3d.Y
                    row(3) = pt3d.Z
                    ' The handle's numeric value is stored as a decimal string, not the usual
                    ' hexadecimal form.
                    row(4) = ent.ObjectId.Handle.Value.ToString

                    vtx += 1
                Next
            Next

        End Using

        Select Case AppSupport.AppMod
            Case "ActiveX"
                Using xl As New ExcelComDriver(0, True)
                    If xl.Connected Then
                        xl.ExportTable(objects)
                    Else
                        EchoString(ActEdt, xl.LastError, True)
                        MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation, "XL2CAD Error")
                    End If
                End Using
            Case "Direct"
                Using MyFileDialog As New SaveFileDialog()

                    MyFileDialog.Filter = "Excel OpenXML Spreadsheet (*.xlsx)|*.xlsx"
                    MyFileDialog.Title = "Select Spreadsheet"
                    ' The proposed name sits beside the drawing: plan.dwg becomes plan.xlsx, then
                    ' plan (Points).xlsx.
                    MyFileDialog.FileName = Path.ChangeExtension(FullName(ActEdt), ".xlsx").Replace(".xlsx", " (" & objects.TableName & ").xlsx")
                    If MyFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        ExcelXmlDriver.ExportTable(objects, MyFileDialog.FileName, objects.TableName, True)
                    End If
                End Using
        End Select
    End Sub
End Module
