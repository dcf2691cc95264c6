Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Collects every layer's settings into a table sorted by layer name, then sends it to Excel by the
''' route chosen in AppMod.
''' </summary>
Public Module SecLayerReport
    Sub LayerExportSub()
        'Define Datatable
        Dim dt As New DataTable
        dt.TableName = "Layers"
        ' Rows are filled by column index below, so adding or reordering columns here means
        ' shifting every nrow(n) index to match.
        dt.Columns.Add("Status", GetType(Boolean))
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("On", GetType(Boolean))
        dt.Columns.Add("Freeze", GetType(Boolean))
        dt.Columns.Add("Lock", GetType(Boolean))
        dt.Columns.Add("Color", GetType(String))
        dt.Columns.Add("Linetype", GetType(String))
        dt.Columns.Add("Lineweight", GetType(String))
        dt.Columns.Add("Transparency", GetType(Integer))
        dt.Columns.Add("PlotStyle", GetType(String))
        dt.Columns.Add("Plot", GetType(Boolean))
        dt.Columns.Add("NewVP", GetType(String))
        dt.Columns.Add("Description", GetType(String))


        'Open the Transaction
        Using trans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            'Define Dictionary
            Dim dictLayerNames As New SortedDictionary(Of String, ObjectId)
            'Open the Layer and Linetype Table
            Dim lyrTab As LayerTable = SupExtDatabase.ActDbs.LayerTableId.GetObject(OpenMode.ForRead)
            lyrTab.GenerateUsageData()
            Dim ltpTab As LinetypeTable = SupExtDatabase.ActDbs.LinetypeTableId.GetObject(OpenMode.ForRead)

            'Iterate through the Layer table and add to the Dictionary
            For Each id As ObjectId In lyrTab
                Dim ltr As LayerTableRecord = id.GetObject(OpenMode.ForRead)
                ' Layer names are unique within the layer table, so Add does not hit a duplicate
                ' key. The SortedDictionary yields the names in sorted order for the next loop.
                dictLayerNames.Add(ltr.Name, ltr.ObjectId)
            Next

            'Sort the Dictionary alphabetically and add each layer record to the datatable
            For Each kvp As KeyValuePair(Of String, ObjectId) In dictLayerNames
                'Get the layer table record and linetype
                Dim rcd As LayerTableRecord = kvp.Value.GetObject(OpenMode.ForRead)
                ' Only the linetype's name is exported, so its record is opened just to read it.
                Dim ltr As LinetypeTableRecord = rcd.LinetypeObjectId.GetObject(OpenMode.ForRead)

                'Add the records to the Datatable
                Dim nrow As DataRow = dt.Rows.Add
                nrow(0) = rcd.IsUsed
                nrow(1) = rcd.Name
                nrow(2) = rcd.IsOff
                nrow(3) = rcd.IsFrozen
                nrow(4) = rcd.IsLocked
                nrow(5) = rcd.Color.ToString
                nrow(6) = ltr.Name
                nrow(7) = SupGenWeights.WeightToString(CInt(rcd.LineWeight), -1, True)
                ' Alpha runs 0 to 255, with 255 fully opaque, and is turned into a transparency
                ' percentage. For example, alpha 255 gives 0 and alpha 0 gives 100. Layers not set
                ' by alpha get 0.
                If rcd.Transparency.IsByAlpha = True Then nrow(8) = 100 - (rcd.Transparency.Alpha / 255 * 100) Else nrow(8) = 0 'Convert the alpha value into a readable value
                nrow(9) = rcd.PlotStyleName
                nrow(10) = rcd.IsPlottable
                nrow(11) = rcd.ViewportVisibilityDefault
                nrow(12) = rcd.Description
            Next

        End Using

        'Send to Excel
        Select Case AppMod
            ' Writes into an Excel instance that is already running. If there is no connection,
            ' the driver's error is echoed and nothing is exported.
            Case "ActiveX"
                'Call Definition and Connection to an open version of Excel
                Using xltool As New ExcelComDriver(0, True)
                    'Check to see if the driver has an active COM connection
                    If xltool.Connected Then
                        'Run Subroutine
                        xltool.ExportTable(dt)
                    Else
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, xltool.LastError, True)
                        MsgBox("Excel Does Not Appear Ready", vbExclamation, "XL2CAD Error")
                    End If

                End Using

            Case "Direct"
                Using xltool As New SaveFileDialog
                    xltool.Filter = "Excel OpenXML Spreadsheet (*.xlsx)|*.xlsx"
                    xltool.Title = "Select Spreadsheet"
                    ' Suggests the drawing's own path with the table name added. For example,
                    ' C:\dwg\Plan.dwg becomes C:\dwg\Plan (Layers).xlsx.
                    xltool.FileName = (System.IO.Path.ChangeExtension(SupExtEditor.FullName(SupExtEditor.ActEdt()), ".xlsx")).Replace(".xlsx", " (" & dt.TableName & ").xlsx")
                    ' If the dialog is cancelled, no file is written.
                    If xltool.ShowDialog = DialogResult.OK Then
                        'Call the sub
                        ExcelXmlDriver.ExportTable(dt, xltool.FileName, dt.TableName, True)
                    End If
                End Using

        End Select
    End Sub
End Module
