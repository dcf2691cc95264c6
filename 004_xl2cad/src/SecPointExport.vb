' Exports the points of user-selected objects to Excel. SupExtEntity.Points supplies each object's
' points, which go into a table with one row per point. Vertex numbers restart at 1 for each
' object, and each row carries the object's handle. Depending on AppMod, the table goes either
' over a COM connection to a running Excel or into an .xlsx file picked in a save dialog.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Module SecPointExport
    Sub PointExportSub()

        'Initial Message
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Objects to Export ...", True)

        'Define Selection Set
        Dim tyvalasb As New List(Of TypedValue)
        ' A start filter of "*" matches every entity type, so the selection itself decides what is
        ' exported.
        tyvalasb.Add(New TypedValue(DxfCode.Start, "*"))
        Dim filALVOTO As New Autodesk.AutoCAD.EditorInput.SelectionFilter(tyvalasb.ToArray)
        ' Any status other than OK, such as a cancelled prompt, ends the command without building
        ' or exporting a table.
        Dim pSelALVOTO As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(filALVOTO)

        'Identify Annotation Entities
        If pSelALVOTO.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

            'Prepare the Datatable
            Dim dt As New DataTable
            ' The table name also serves as the sheet name and as the suffix of the default file
            ' name.
            dt.TableName = "Points"
            dt.Columns.Add("Vertex", GetType(Integer))
            dt.Columns.Add("XCoord", GetType(Double))
            dt.Columns.Add("YCoord", GetType(Double))
            dt.Columns.Add("ZCoord", GetType(Double))
            dt.Columns.Add("ObjectId", GetType(String))

            'Open a Transaction
            Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                'Iterate Through the Selection Set
                For Each occurance As Autodesk.AutoCAD.DatabaseServices.ObjectId In pSelALVOTO.Value.GetObjectIds
                    'Initialize the vertex count
                    Dim vtx As Integer = 1

                    ' vtx is reset for each object, so an object with three points gives rows 1, 2
                    ' and 3, and the next object starts again at 1.
                    Dim ent As Entity = occurance.GetObject(OpenMode.ForRead)
                    Dim colPoints As List(Of Point3d) = SupExtEntity.Points(ent, 0)

                    For Each pt As Point3d In colPoints
                        Dim nrow As DataRow = dt.Rows.Add
                        nrow(0) = vtx
                        nrow(1) = pt.X
                        nrow(2) = pt.Y
                        nrow(3) = pt.Z
                        ' The handle's numeric value is stored as a decimal string, so rows from
                        ' the same object share this value.
                        nrow(4) = ent.ObjectId.Handle.Value.ToString

                        vtx += 1
                    Next
                Next
            End Using

            'Send to Excel
            Select Case AppMod
                ' Any AppMod value other than "ActiveX" or "Direct" leaves the table unexported.
                Case "ActiveX"
                    'Call Definition and Connection to an open version of Excel
                    Using xltool As New ExcelComDriver(0, True)
                        'Check to see if the driver has an active COM connection
                        If xltool.Connected Then
                            'Run Subroutine
                            xltool.ExportTable(dt)
                        Else
                            ' The driver's own error goes to the command line, and the message box
                            ' gives the user a visible notice.
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, xltool.LastError, True)
                            MsgBox("Excel Does Not Appear Ready", vbExclamation, "XL2CAD Error")
                        End If

                    End Using

                Case "Direct"
                    Using xltool As New SaveFileDialog
                        xltool.Filter = "Excel OpenXML Spreadsheet (*.xlsx)|*.xlsx"
                        xltool.Title = "Select Spreadsheet"
                        ' The drawing path has its extension swapped to .xlsx and the table name
                        ' inserted, so plan.dwg becomes plan (Points).xlsx.
                        xltool.FileName = (System.IO.Path.ChangeExtension(SupExtEditor.FullName(SupExtEditor.ActEdt()), ".xlsx")).Replace(".xlsx", " (" & dt.TableName & ").xlsx")
                        If xltool.ShowDialog = DialogResult.OK Then
                            'Call the sub
                            ExcelXmlDriver.ExportTable(dt, xltool.FileName, dt.TableName, True)
                        End If
                    End Using

            End Select
        End If

    End Sub
End Module
