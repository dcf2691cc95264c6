' Prompts the user to pick drawing entities, collects the 3D points of each one into a table named
' "Points", and hands that table to Excel. Each point row records a per-entity vertex number, its
' X, Y and Z, and the owning entity's handle. The table is filled inside a read transaction, which
' is closed before any export starts. The AppMod setting then chooses between sending the table to
' Excel through the COM driver or writing it to an .xlsx file the user picks.
Imports Autodask = Autodesk
Imports ADB = Autodesk.AutoCAD.DatabaseServices
Imports ADG = Autodesk.AutoCAD.Geometry

Module SecPointExport

    Public Sub PointExportSub()


        'Get vertices from entities
        EchoString(ActEdt, "DS> Select Objects to Export ...", True)
        ' The single DxfCode.Start entry of "*" matches any entity type, so the filter accepts
        ' every selected object.
        Dim lTVs As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        With lTVs
            'could also filter for points and text here
            .Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(ADB.DxfCode.Start, "*"))
        End With
        'turn list into array
        Dim mTVs As Autodesk.AutoCAD.DatabaseServices.TypedValue() = lTVs.ToArray
        'Fetch a SelectionFilter object
        Dim _sf As Autodask.AutoCAD.EditorInput.SelectionFilter = New Autodesk.AutoCAD.EditorInput.SelectionFilter(mTVs)
        'Fetch a PromptSelectionResult object
        Dim _res As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = ActEdt.GetSelection(_sf)
        ' If the selection is cancelled or fails, this block is skipped and nothing is exported.
        If _res.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

            Dim dtPoints As New DataTable : dtPoints.TableName = "Points"
            dtPoints.Columns.Add("Vertex", GetType(Integer))
            dtPoints.Columns.Add("XCoord", GetType(Double))
            dtPoints.Columns.Add("YCoord", GetType(Double))
            dtPoints.Columns.Add("ZCoord", GetType(Double))
            dtPoints.Columns.Add("ObjectId", GetType(String))

            Using t As ADB.Transaction = ActDbs.TransactionManager.StartTransaction
                For Each _id As ADB.ObjectId In _res.Value.GetObjectIds()
                    ' Numbering restarts at 1 for every entity, so a Vertex value is unique only
                    ' together with its ObjectId.
                    Dim Pcount As Integer = 1
                    Dim _ent As ADB.Entity = _id.GetObject(ADB.OpenMode.ForRead)
                    Dim PtList As List(Of ADG.Point3d) = Points(_ent, 0)

                    For Each pt As ADG.Point3d In PtList
                        Dim row As DataRow = dtPoints.Rows.Add()
                        row(0) = Pcount
                        row(1) = pt.X
                        row(2) = pt.Y
                        row(3) = pt.Z
                        ' Stores the handle's numeric value as decimal text, not the hexadecimal
                        ' form AutoCAD displays.
                        row(4) = _ent.ObjectId.Handle.Value.ToString
                        Pcount += 1
                    Next
                Next
            End Using

            'work with xl driver (ado etc)
            Select Case AppMod
                ' An AppMod value other than "ActiveX" or "Direct" builds the table but exports
                ' nothing.
                Case "ActiveX"
                    Using xlX As New ExcelComDriver(0, True)
                        If xlX.Connected Then
                            xlX.ExportTable(dtPoints)
                        Else
                            EchoString(ActEdt, xlX.LastError, True)
                            MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation, "XL2CAD Error")
                        End If
                    End Using
                Case "Direct"
                    Using dSaveFile As New Windows.Forms.SaveFileDialog
                        With dSaveFile
                            .Filter = "Excel OpenXML Spreadsheet (*.xlsx)|*.xlsx"
                            .Title = "Select Spreadsheet"
                            ' Suggests a name beside the drawing, so "C:\work\plan.dwg" becomes
                            ' "C:\work\plan (Points).xlsx".
                            .FileName = System.IO.Path.ChangeExtension(FullName(ActEdt), ".xlsx").Replace(".xlsx", " (" & dtPoints.TableName & ").xlsx")
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                'to new workbook
                                ExcelXmlDriver.ExportTable(dtPoints, .FileName, dtPoints.TableName, True)
                            End If
                        End With
                    End Using
            End Select    'end select for active X or direct
        End If            'end status ok

    End Sub
End Module
