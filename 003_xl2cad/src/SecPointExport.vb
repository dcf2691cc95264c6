' Exports the points of user-selected entities as rows of a DataTable and sends the table to
' Excel. The user picks objects, and each one is read in a read-only transaction and turned into a
' list of 3D points by SupExtEntity.Points. Each point becomes one row, tagged with a per-entity
' vertex number and the entity's handle. Output then follows AppSupport.AppMod, going either to a
' live Excel session or to an .xlsx file chosen in a save dialog.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports IcApp = IntelliCAD.ApplicationServices.Core.Application
Imports IcDb = Teigha.DatabaseServices
Imports IcEd = IntelliCAD.EditorInput
Imports IcGe = Teigha.Geometry


Module SecPointExport

    Public Sub PointExportSub()
        'Selection Prompt
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Objects to Export ...", True)
        'define a filter for selecting entities of any type
        Dim TypFil As New List(Of IcDb.TypedValue)
        ' DXF group 0 is the entity type, and the wildcard "*" matches every type, so the filter
        ' accepts any selected object.
        TypFil.Add(New IcDb.TypedValue(0, "*"))
        'run filter
        Dim SelFil As New IcEd.SelectionFilter(TypFil.ToArray)
        Dim SelSet As IcEd.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFil)
        ' If the user cancels, the status is not OK and the routine ends with no table and no
        ' output.
        If SelSet.Status = IcEd.PromptStatus.OK Then
            'Collect Export Data
            Dim PntTbl As New DataTable
            PntTbl.TableName = "Points"
            PntTbl.Columns.Add("Vertex",GetType(Integer))
            PntTbl.Columns.Add("XCoord",GetType(Double))
            PntTbl.Columns.Add("YCoord",GetType(Double))
            PntTbl.Columns.Add("ZCoord",GetType(Double))    
	    	PntTbl.Columns.Add("ObjectId",GetType(String)) 
            Using SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each TvrObj As IcDb.ObjectId In SelSet.Value.GetObjectIds
                    ' Numbering restarts at 1 for each entity: two entities with 3 and 2 points
                    ' give rows numbered 1, 2, 3, 1, 2.
                    Dim LwpVer As Integer = 1
                    Dim DbjEnt As IcDb.Entity = TvrObj.GetObject(IcDb.OpenMode.ForRead)
                    Dim PolVer As List(Of IcGe.Point3d) = SupExtEntity.Points(DbjEnt, 0)
                    For Each LpvVer As IcGe.Point3d In PolVer
                        Dim DatRow As DataRow = PntTbl.Rows.Add
                        DatRow(0) = LwpVer
                        DatRow(1) = LpvVer.X
                        DatRow(2) = LpvVer.Y
                        DatRow(3) = LpvVer.Z
						' Handle.Value is numeric, so this column holds the handle in decimal, not
						' in the hexadecimal form the CAD program displays.
						DatRow(4) =  DbjEnt.ObjectId.Handle.Value.ToString 
                        LwpVer += 1
                    Next
                Next    
            End Using
            'Output Data
            Select Case AppSupport.AppMod
                Case "ActiveX"
                    Using ExcComObj As New ExcelComDriver(0, True)
                        If ExcComObj.Connected Then
                            ExcComObj.ExportTable(PntTbl)
                        Else
                            'Display Error
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, ExcComObj.LastError, True)
                            MsgBox("Excel Does Not Appear Ready",
                            MsgBoxStyle.Exclamation, "XL2CAD Error")
                        End If
                    End Using
                ' The Direct path offers a default file name built from the drawing path, such as
                ' plan (Points).xlsx next to plan.dwg, and writes nothing if the dialog is
                ' cancelled.
                Case "Direct"
                    Using SavDlg As New SaveFileDialog
                        SavDlg.Filter = "Excel OpenXML Spreadsheet (*.xlsx)|*.xlsx"
                        SavDlg.Title = "Select Spreadsheet"
                        SavDlg.FileName = Path.ChangeExtension( _
                        SupExtEditor.FullName(SupExtEditor.ActEdt), ".xlsx").Replace(".xlsx", _
                        " (" & PntTbl.TableName & ").xlsx")
                        If SavDlg.ShowDialog = DialogResult.OK Then
                            ExcelXmlDriver.ExportTable(PntTbl, SavDlg.FileName, PntTbl.TableName, True)
                        End If
                    End Using
            End Select
        End If
    End Sub

End Module
