' Collects mass properties of user-selected 3D solids into a DataTable and sends it to Excel. The
' table is filled inside one transaction, one row per solid. It is then handed to either a COM
' driver or a file-based driver, depending on AppSupport.AppMod. A cancelled selection skips
' everything, and an AppMod other than "ActiveX" or "Direct" builds the table but exports nothing.
Imports System.Data
Imports System.Globalization
Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module SecSolidExport

    Sub SolidExportSub()

        SupExtEditor.ActEdt.EchoString("DS> Select Solids to Export ...", True)

        Dim FltLst As New List(Of TypedValue)
        ' DXF code 0 limits the interactive prompt to 3DSOLID entities.
        FltLst.Add(New TypedValue(0, "3DSOLID"))
        Dim FltObj As New SelectionFilter(FltLst.ToArray)
        Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(FltObj)

        If SelRes.Status = PromptStatus.OK Then

            Dim SrcDtb As New DataTable With {.TableName = "Solids"}

            ' Columns are filled by index below, so their order here must match the DstRow indexes
            ' 0 to 9.
            SrcDtb.Columns.Add("ObjectId", GetType(String))
            SrcDtb.Columns.Add("Changes", GetType(Integer))
            SrcDtb.Columns.Add("Area", GetType(Double))
            SrcDtb.Columns.Add("Centroid", GetType(String))
            SrcDtb.Columns.Add("ExtMin", GetType(String))
            SrcDtb.Columns.Add("ExtMax", GetType(String))
            SrcDtb.Columns.Add("Moments", GetType(String))
            SrcDtb.Columns.Add("Products", GetType(String))
            SrcDtb.Columns.Add("Radii", GetType(String))
            SrcDtb.Columns.Add("Volume", GetType(Double))

            ' The transaction is never committed; it only scopes the read-only opens.
            Using SolTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                For Each SolId As ObjectId In SelRes.Value.GetObjectIds

                    Dim SolObj As Solid3d = SolId.GetObject(OpenMode.ForRead)

                    Dim DstRow As DataRow = SrcDtb.Rows.Add()

                    ' Handle.Value is a Long, so the handle is written in decimal rather than as
                    ' hexadecimal text.
                    DstRow(0) = CStr(SolObj.ObjectId.Handle.Value)
                    DstRow(1) = CInt(SolObj.NumChanges)
                    DstRow(2) = CDbl(SolObj.Area)
                    ' Points are written as X,Y,Z with three decimals. A point is the decimal
                    ' mark and there is no group separator, so 1234.5 becomes "1234.500".
                    DstRow(3) = CStr(SolObj.MassProperties.Centroid.X.ToString("F3", CultureInfo.InvariantCulture) & "," & SolObj.MassProperties.Centroid.Y.ToString("F3", CultureInfo.InvariantCulture) & "," & SolObj.MassProperties.Centroid.Z.ToString("F3", CultureInfo.InvariantCulture))
                    DstRow(4) = CStr(SolObj.MassProperties.Extents.MinPoint.X.ToString("F3", CultureInfo.InvariantCulture) & "," & SolObj.MassProperties.Extents.MinPoint.Y.ToString("F3", CultureInfo.InvariantCulture) & "," & SolObj.MassProperties.Extents.MinPoint.Z.ToString("F3", CultureInfo.InvariantCulture))
                    DstRow(5) = CStr(SolObj.MassProperties.Extents.MaxPoint.X.ToString("F3", CultureInfo.InvariantCulture) & "," & SolObj.MassProperties.Extents.MaxPoint.Y.ToString("F3", CultureInfo.InvariantCulture) & "," & SolObj.MassProperties.Extents.MaxPoint.Z.ToString("F3", CultureInfo.InvariantCulture))
                    DstRow(6) = CStr(SolObj.MassProperties.MomentsOfIntertia.X.ToString("F3", CultureInfo.InvariantCulture) & "," & SolObj.MassProperties.MomentsOfIntertia.Y.ToString("F3", CultureInfo.InvariantCulture) & "," & SolObj.MassProperties.MomentsOfIntertia.Z.ToString("F3", CultureInfo.InvariantCulture))
                    DstRow(7) = CStr(SolObj.MassProperties.ProductsOfIntertia.X.ToString("F3", CultureInfo.InvariantCulture) & "," & SolObj.MassProperties.ProductsOfIntertia.Y.ToString("F3", CultureInfo.InvariantCulture) & "," & SolObj.MassProperties.ProductsOfIntertia.Z.ToString("F3", CultureInfo.InvariantCulture))
                    DstRow(8) = CStr(SolObj.MassProperties.RadiiOfGyration.X.ToString("F3", CultureInfo.InvariantCulture) & "," & SolObj.MassProperties.RadiiOfGyration.Y.ToString("F3", CultureInfo.InvariantCulture) & "," & SolObj.MassProperties.RadiiOfGyration.Z.ToString("F3", CultureInfo.InvariantCulture))
                    DstRow(9) = CDbl(SolObj.MassProperties.Volume)

                Next

            End Using

            Select Case AppSupport.AppMod
                Case "ActiveX"
                    ' A connection failure is reported twice: on the command line with the
                    ' driver's last error, and in a message box.
                    Using ExlDrv As New ExcelComDriver(0, True)
                        If ExlDrv.Connected Then
                            ExlDrv.ExportTable(SrcDtb)
                        Else
                            SupExtEditor.ActEdt.EchoString(ExlDrv.LastError, True)
                            MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "XL2CAD Error")
                        End If
                    End Using
                Case "Direct"
                    Using ExlSav As New SaveFileDialog
                        ExlSav.Filter = "Excel OpenXML Spreadsheet (*.xlsx)|*.xlsx"
                        ExlSav.Title = "Select Spreadsheet"
                        ' Suggests the path from FullName with the extension swapped and the table
                        ' name inserted, so a path ending in "Plan.dwg" becomes "Plan
                        ' (Solids).xlsx". Replace acts on every ".xlsx" in the path.
                        ExlSav.FileName = Path.ChangeExtension(FullName(SupExtEditor.ActEdt), ".xlsx").Replace(".xlsx", " (" & SrcDtb.TableName & ").xlsx")
                        ' Cancelling the dialog discards the table without writing anything.
                        If ExlSav.ShowDialog() = DialogResult.OK Then
                            ExcelXmlDriver.ExportTable(SrcDtb, ExlSav.FileName, SrcDtb.TableName, True)
                        End If
                    End Using
            End Select

        End If

    End Sub

End Module
