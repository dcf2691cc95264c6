' Collects every layer of the active drawing into a DataTable, one row per layer, then exports
' that table to Excel. Layers are first gathered into a name-sorted dictionary inside one read
' transaction, so rows come out in name order. Each row also reads the layer's linetype record,
' its lineweight as text and its transparency. After the transaction closes, AppMod chooses
' between driving Excel through ExcelComDriver and writing an .xlsx file, picked in a save dialog,
' through ExcelXmlDriver; any other AppMod value builds the table and exports nothing.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Colors
Imports Teigha.Runtime
Imports Teigha.Geometry

Imports System.Data
Imports System.IO
Imports System.Windows.Forms

Public Module SecLayerReport
    Public Sub LayerExportSub()
        ' Rows are filled by column index below, so index 0 is Status and index 12 is Description;
        ' adding or reordering a column means shifting every NewRow index to match.
        Dim tblOut As New DataTable
        tblOut.TableName = "Layers"
        tblOut.Columns.Add("Status", GetType(Boolean))
        tblOut.Columns.Add("Name", GetType(String))
        tblOut.Columns.Add("On", GetType(Boolean))
        tblOut.Columns.Add("Freeze", GetType(Boolean))
        tblOut.Columns.Add("Lock", GetType(Boolean))
        tblOut.Columns.Add("Color", GetType(String))
        tblOut.Columns.Add("Linetype", GetType(String))
        tblOut.Columns.Add("Lineweight", GetType(String))
        tblOut.Columns.Add("Transparency", GetType(Integer))
        tblOut.Columns.Add("PlotStyle", GetType(String))
        tblOut.Columns.Add("Plot", GetType(Boolean))
        tblOut.Columns.Add("NewVP", GetType(String))
        tblOut.Columns.Add("Description", GetType(String))
        Dim myDocLyrTbl As LayerTable
        Dim myDocLinTbl As LinetypeTable
        Dim lyID As ObjectId
        Dim lyrDef As LayerTableRecord
        Dim NewRow As DataRow
        Using myTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Keys are layer names ordered by the default string comparer, which gives the sorted
            ' row order; Add throws if a name repeats.
            Dim lyeDct As SortedDictionary(Of String, ObjectId) = New SortedDictionary(Of String, ObjectId)
            myDocLyrTbl = myTrans.GetObject(ActDbs.LayerTableId, OpenMode.ForRead)
            ' IsUsed below is read from the usage data this generates.
            myDocLyrTbl.GenerateUsageData()
            myDocLinTbl = myTrans.GetObject(ActDbs.LinetypeTableId, OpenMode.ForRead)
            For Each lyID In myDocLyrTbl
                lyrDef = myTrans.GetObject(lyID, OpenMode.ForRead)
                lyeDct.Add(lyrDef.Name, lyrDef.ObjectId)
            Next
            For Each oneLayer As KeyValuePair(Of String, ObjectId) In lyeDct
                lyrDef = myTrans.GetObject(oneLayer.Value, OpenMode.ForRead)
                Dim lineTyp As LinetypeTableRecord = myTrans.GetObject(lyrDef.LinetypeObjectId, OpenMode.ForRead)
                NewRow = tblOut.Rows.Add()
                NewRow(0) = lyrDef.IsUsed
                NewRow(1) = lyrDef.Name
                NewRow(2) = Not lyrDef.IsOff
                NewRow(3) = lyrDef.IsFrozen
                NewRow(4) = lyrDef.IsLocked
                NewRow(5) = lyrDef.Color.ToString
                NewRow(6) = lineTyp.Name
                NewRow(7) = SupGenWeights.WeightToString(lyrDef.LineWeight, -1, True)
                If lyrDef.Transparency.IsByAlpha Then
                    ' The value is stored as percent transparent, the inverse of opacity alpha:
                    ' Alpha 51 gives 100 - 51/255*100 = 80, and Alpha 255 gives 0.
                    NewRow(8) = 100 - (lyrDef.Transparency.Alpha / 255 * 100)
                Else
                    ' Layers whose transparency is not set by alpha report 0.
                    NewRow(8) = 0
                End If
                NewRow(9) = lyrDef.PlotStyleName
                NewRow(10) = lyrDef.IsPlottable
                ' This Boolean is written into a String column, so it lands as text.
                NewRow(11) = lyrDef.ViewportVisibilityDefault
                NewRow(12) = lyrDef.Description
            Next
        End Using
        Select Case AppMod
            Case "ActiveX"
                Using myExcel As New ExcelComDriver(0, True)
                    If myExcel.Connected Then
                        myExcel.ExportTable(tblOut)
                    Else
                        EchoString(ActEdt, myExcel.LastError, True)
                        MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation, "XL2CAD Error")
                        Exit Sub
                    End If
                End Using
            Case "Direct"
                Using DlgFile As New SaveFileDialog
                    DlgFile.Filter = "Excel OpenXML Spreadsheet (*.xlsx)|*.xlsx"
                    DlgFile.Title = "Select Spreadsheet"
                    ' The suggested name is the drawing path with the table name added, e.g.
                    ' C:\j\plan.dwg becomes C:\j\plan (Layers).xlsx.
                    DlgFile.FileName = IO.Path.ChangeExtension(FullName(ActEdt), ".xlsx").Replace(".xlsx", " (" & tblOut.TableName & ").xlsx")
                    If DlgFile.ShowDialog = DialogResult.OK Then
                        ExcelXmlDriver.ExportTable(tblOut, DlgFile.FileName, tblOut.TableName, True)
                    End If
                End Using
        End Select
    End Sub
End Module
