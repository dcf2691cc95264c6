' Lists every layer of the active drawing as rows of a DataTable and hands that table to Excel.
' Layer records are read inside one read-only transaction, sorted by name and copied into plain
' values. Only after the transaction closes is the table sent out. Depending on AppSupport.AppMod,
' it goes either through a live Excel session or through a save dialog and an .xlsx writer.
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports IcDb = Teigha.DatabaseServices
Imports IcEd = IntelliCAD.EditorInput
Imports IcGe = Teigha.Geometry

Public Module SecLayerReport

    Public Sub LayerExportSub()
        'Collect Export Data
        Dim LayerTable As New DataTable
        LayerTable.TableName = "Layers"
        LayerTable.Columns.Add("Status", GetType(Boolean))
        LayerTable.Columns.Add("Name", GetType(String))
        LayerTable.Columns.Add("On", GetType(Boolean))
        LayerTable.Columns.Add("Freeze", GetType(Boolean))
        LayerTable.Columns.Add("Lock", GetType(Boolean))
        LayerTable.Columns.Add("Color", GetType(String))
        LayerTable.Columns.Add("Linetype", GetType(String))
        LayerTable.Columns.Add("Lineweight", GetType(String))
        LayerTable.Columns.Add("Transparency", GetType(Integer))
        LayerTable.Columns.Add("PlotStyle", GetType(String))
        LayerTable.Columns.Add("Plot", GetType(Boolean))
        LayerTable.Columns.Add("NewVP", GetType(String))
        LayerTable.Columns.Add("Description", GetType(String))
        ' The transaction is never committed; everything is opened ForRead, so letting it roll
        ' back on dispose loses nothing.
        Using SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            'Store Sorted Keys
            Dim SrtTbl As New SortedDictionary(Of String,IcDb.ObjectId)
            'Layers
            Dim TblObj As IcDb.ObjectId = SupExtDatabase.ActDbs.LayerTableId
            Dim LayTbl As IcDb.LayerTable = TblObj.GetObject(IcDb.OpenMode.ForRead)
            TblObj = SupExtDatabase.ActDbs.LinetypeTableId
            Dim LtpTbl As IcDb.LinetypeTable = TblObj.GetObject(IcDb.OpenMode.ForRead)
            For Each TblObj in LayTbl
                Dim LayEnt As IcDb.LayerTableRecord = TblObj.GetObject(IcDb.OpenMode.ForRead)
                SrtTbl.Add(LayEnt.Name, LayEnt.ObjectId)                
            Next 
            For Each TblVal As KeyValuePair(Of String,IcDb.ObjectId) In SrtTbl
                TblObj = TblVal.Value
                Dim LayTblRcd As IcDb.LayerTableRecord = TblObj.GetObject(IcDb.OpenMode.ForRead)
                TblObj = LayTblRcd.LinetypeObjectId
                ' Each layer holds only the id of its linetype, so the linetype record is opened
                ' to get a readable name for the row.
                Dim LinTblRcd As IcDb.LinetypeTableRecord = TblObj.GetObject(IcDb.OpenMode.ForRead)
                Dim DatRow As DataRow = LayerTable.Rows.Add
                DatRow(0) = LayTblRcd.IsUsed
                DatRow(1) = LayTblRcd.Name
                DatRow(2) = LayTblRcd.IsOff
                DatRow(3) = LayTblRcd.IsFrozen
                DatRow(4) = LayTblRcd.IsLocked
                DatRow(5) = LayTblRcd.Color.ToString
                DatRow(6) = LinTblRcd.Name
                DatRow(7) = SupGenWeights.WeightToString(CInt(LayTblRcd.LineWeight), -1, True)
                If LayTblRcd.Transparency.IsByAlpha Then
                    ' Alpha runs from 0 to 255, with 255 opaque, so this gives a transparency
                    ' percent: Alpha 255 gives 0, Alpha 0 gives 100, and Alpha 204 gives 100 - 80
                    ' = 20.
                    DatRow(8) = (100 - ((LayTblRcd.Transparency.Alpha / 255) * 100))
                Else
                    ' Transparency set ByLayer or ByBlock carries no alpha, so it is written as 0,
                    ' the same as opaque.
                    DatRow(8) = 0
                End If
                DatRow(9) = LayTblRcd.PlotStyleName
                DatRow(10) = LayTblRcd.IsPlottable
                DatRow(11) = LayTblRcd.ViewportVisibilityDefault                        
                DatRow(12) = LayTblRcd.Description            
		Next
        End Using
        'Output Data
        Select Case AppSupport.AppMod
            Case "ActiveX"
                Using ExcComObj As New ExcelComDriver(0, True)
                    If ExcComObj.Connected Then
                        ExcComObj.ExportTable(LayerTable)
                    Else
                        'Display Error
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, ExcComObj.LastError, True)
                        MsgBox("Excel Does Not Appear Ready",
                            MsgBoxStyle.Exclamation, "XL2CAD Error")
                    End If
                End Using
            Case "Direct"
                Using SavDlg As New SaveFileDialog
                    SavDlg.Filter = "Excel OpenXML Spreadsheet (*.xlsx)|*.xlsx"
                    SavDlg.Title = "Select Spreadsheet"
                    ' The default name comes from the drawing path: C:\Work\plan.dwg becomes
                    ' C:\Work\plan.xlsx and then C:\Work\plan (Layers).xlsx.
                    SavDlg.FileName = Path.ChangeExtension( _
                        SupExtEditor.FullName(SupExtEditor.ActEdt), ".xlsx").Replace(".xlsx", _
                        " (" & LayerTable.TableName & ").xlsx")
                    If SavDlg.ShowDialog = DialogResult.OK Then
                        ExcelXmlDriver.ExportTable(LayerTable, SavDlg.FileName, LayerTable.TableName, True)
                    End If
                End Using
        End Select
    End Sub


End Module
