' Collects every layer of the active drawing into a DataTable, one row per layer in name order,
' and sends it to Excel. Layer records are read inside one transaction: they are first gathered
' into a sorted dictionary keyed by name, then walked in that order to fill thirteen columns.
' After the transaction closes, the value of AppMod picks the output. "ActiveX" goes to a live
' Excel session through ExcelComDriver, and "Direct" writes an .xlsx file chosen in a save dialog
' through ExcelXmlDriver.
Imports System.IO
Imports System.Data
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices

Public Module SecLayerReport


    Public Sub LayerExportSub()

        ' Column order matters here, because the rows below are filled by index: index 0 is Status
        ' and index 12 is Description.
        Dim LayerDataTable As New DataTable
        Dim LayerDataRow As DataRow
        With LayerDataTable
            .TableName = "Layers"
            .Columns.Add("Status", GetType(Boolean))
            .Columns.Add("Name", GetType(String))
            .Columns.Add("On", GetType(Boolean))
            .Columns.Add("Freeze", GetType(Boolean))
            .Columns.Add("Lock", GetType(Boolean))
            .Columns.Add("Color", GetType(String))
            .Columns.Add("Linetype", GetType(String))
            .Columns.Add("Lineweight", GetType(String))
            .Columns.Add("Transparency", GetType(Integer))
            .Columns.Add("PlotStyle", GetType(String))
            .Columns.Add("Plot", GetType(Boolean))
            .Columns.Add("NewVP", GetType(String))
            .Columns.Add("Description", GetType(String))
        End With

        '------------------------------------------------------------
        ' Loop through database and put layer names in a SortedDictionary
        Using objTrans = ActDbs.TransactionManager.StartTransaction
            ' Create a sorted dictionary so that we can sort alphabetically
            Dim sd As New SortedDictionary(Of String, ObjectId)

            ' Get the LayerTable and LineTypeTable for the active database
            Dim lt As LayerTable
            lt = ActDbs.LayerTableId.GetObject(OpenMode.ForRead)
            ' This must run before IsUsed is read for the Status column, since a layer record's
            ' used flag is only filled in by this call.
            lt.GenerateUsageData()
            Dim ltt As LinetypeTable
            ltt = ActDbs.LinetypeTableId.GetObject(OpenMode.ForRead)

            ' Add all the layers to the sorted dictionary
            For Each lid As ObjectId In lt
                Dim ltr As LayerTableRecord
                ltr = lid.GetObject(OpenMode.ForRead)
                ' Keys sort by the default string comparer, which sets the row order of the
                ' report, and Add throws if a key repeats.
                sd.Add(ltr.Name, ltr.ObjectId)
            Next

            ' Add the layer data to the datatable
            For Each akp As KeyValuePair(Of String, ObjectId) In sd
                Dim ltr As LayerTableRecord
                ltr = akp.Value.GetObject(OpenMode.ForRead)

                Dim ltt2 As LinetypeTableRecord
                ' The layer record holds only the linetype's ObjectId, so the linetype record is
                ' opened to get the name for column 6.
                ltt2 = ltr.LinetypeObjectId.GetObject(OpenMode.ForRead)

                ' Rows.Add() appends an empty row, which the index assignments then fill in column
                ' order.
                LayerDataRow = LayerDataTable.Rows.Add()
                LayerDataRow(0) = ltr.IsUsed
                LayerDataRow(1) = ltr.Name
                LayerDataRow(2) = Not ltr.IsOff
                LayerDataRow(3) = ltr.IsFrozen
                LayerDataRow(4) = ltr.IsLocked
                LayerDataRow(5) = ltr.Color.ToString
                LayerDataRow(6) = ltt2.Name
                LayerDataRow(7) = WeightToString(ltr.LineWeight, -1, True)
                ' Alpha runs from 0 to 255 and is shown as a percentage where 255 means opaque:
                ' alpha 255 gives 100 - 100 = 0, and alpha 0 gives 100. Layers whose transparency
                ' is not set by alpha get 0.
                If ltr.Transparency.IsByAlpha = True Then _
                    LayerDataRow(8) = 100.0 - (ltr.Transparency.Alpha / 255.0 * 100) _
                Else LayerDataRow(8) = 0
                LayerDataRow(9) = ltr.PlotStyleName
                LayerDataRow(10) = ltr.IsPlottable
                ' This Boolean goes into the String column NewVP and is stored as its text.
                LayerDataRow(11) = ltr.ViewportVisibilityDefault
                LayerDataRow(12) = ltr.Description
            Next
        End Using
        '------------------------------------------------------------

        Select Case AppMod
            Case "ActiveX"
                Using oExcel As New ExcelComDriver(0, True)
                    ' When no Excel connection was made, the driver's last error is echoed to the
                    ' command line and the user gets a message box; nothing is exported.
                    If oExcel.Connected = True Then

                        oExcel.ExportTable(LayerDataTable)
                    Else
                        EchoString(ActEdt, oExcel.LastError, True)
                        MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation, "XL2CAD Error")
                    End If
                End Using
            Case "Direct"
                Using f As New SaveFileDialog
                    f.Filter = "Excel OpenXML Spreadsheet (*.xlsx)|*.xlsx"
                    f.Title = "Select Spreadsheet"
                    ' The default name is derived from the drawing path: plan.dwg becomes
                    ' plan.xlsx and then plan (Layers).xlsx. Replace acts on every ".xlsx" in the
                    ' string.
                    f.FileName = Path.ChangeExtension(FullName(ActEdt), ".xlsx") _
                        .Replace(".xlsx", " (" & LayerDataTable.TableName & ").xlsx")

                    ' The file is written only when the user confirms the dialog, and the table
                    ' name doubles as the sheet name.
                    If f.ShowDialog = DialogResult.OK = True Then ExcelXmlDriver.ExportTable(LayerDataTable, f.FileName, LayerDataTable.TableName, True)
                End Using

        End Select

    End Sub

End Module
