' Exports mass properties of user-selected 3D solids to Excel. The user picks solids through a
' selection filter. Each solid is read inside a transaction, and its handle, change count, area,
' volume and six point or vector triples become one row of a ten-column DataTable named "Solids".
' AppMod then decides whether that table goes to a live Excel session through ExcelComDriver or to
' an .xlsx file chosen in a save dialog through ExcelXmlDriver.
Imports System.IO
Imports System.Globalization
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports System.Windows.Forms

Public Module SecSolidExport
    Public Sub SolidExportSub()

        EchoString(ActEdt, "DS> Select Solids to Export ...", True)

        ' little filter rigamarole ...
        Dim filterlist As New List(Of TypedValue)
        ' DxfCode.Start matches the entity type name, so only 3DSOLID entities can be picked,
        ' which is what lets each selected id be read as a Solid3d below.
        filterlist.Add(New TypedValue(DxfCode.Start, "3DSOLID"))
        Dim filter As New SelectionFilter(filterlist.ToArray())

        ' Do the selection
        Dim res As PromptSelectionResult = ActEdt.GetSelection(filter)
        ' A cancelled or failed selection ends the command before any table or export is built.
        If res.Status <> PromptStatus.OK Then Return

        ' build the table
        Dim dt = New DataTable()
        dt.TableName = "Solids"
        ' Rows are filled by column index 0 to 9, so this column order must match the row
        ' assignments below.
        dt.Columns.Add("ObjectId", GetType(String))
        dt.Columns.Add("Changes", GetType(Integer))
        dt.Columns.Add("Area", GetType(Double))
        dt.Columns.Add("Centroid", GetType(String))
        dt.Columns.Add("ExtMin", GetType(String))
        dt.Columns.Add("ExtMax", GetType(String))
        dt.Columns.Add("Moments", GetType(String))
        dt.Columns.Add("Products", GetType(String))
        dt.Columns.Add("Radii", GetType(String))
        dt.Columns.Add("Volume", GetType(Double))

        ' Start a transaction
        Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction()

            ' Cycle through the selected solids
            For Each id As ObjectId In res.Value.GetObjectIds()

                ' attempt a read opening
                Dim oSolid As Teigha.DatabaseServices.Solid3d = id.GetObject(OpenMode.ForRead)

                ' load up some data
                Dim row As DataRow = dt.Rows.Add()
                ' The handle is stored as the decimal string of its numeric value, not in hex
                ' form.
                row(0) = oSolid.ObjectId.Handle.Value.ToString()
                row(1) = oSolid.NumChanges
                row(2) = oSolid.Area
                ' F3 with the invariant culture gives three decimals and no group separator, so
                ' 1234.5 becomes "1234.500" inside a comma-joined triple.
                row(3) = oSolid.MassProperties.Centroid.X.ToString("F3", CultureInfo.InvariantCulture) & _
                         "," & oSolid.MassProperties.Centroid.Y.ToString("F3", CultureInfo.InvariantCulture) & _
                         "," & oSolid.MassProperties.Centroid.Z.ToString("F3", CultureInfo.InvariantCulture)
                ' The extents, moments, products and radii triples use the same F3 comma-joined
                ' format as the centroid.
                row(4) = oSolid.MassProperties.Extents.MinPoint.X.ToString("F3", CultureInfo.InvariantCulture) & _
                         "," & oSolid.MassProperties.Extents.MinPoint.Y.ToString("F3", CultureInfo.InvariantCulture) & _
                         "," & oSolid.MassProperties.Extents.MinPoint.Z.ToString("F3", CultureInfo.InvariantCulture)
                row(5) = oSolid.MassProperties.Extents.MaxPoint.X.ToString("F3", CultureInfo.InvariantCulture) & _
                         "," & oSolid.MassProperties.Extents.MaxPoint.Y.ToString("F3", CultureInfo.InvariantCulture) & _
                         "," & oSolid.MassProperties.Extents.MaxPoint.Z.ToString("F3", CultureInfo.InvariantCulture)
                row(6) = oSolid.MassProperties.MomentsOfIntertia.X.ToString("F3", CultureInfo.InvariantCulture) & _
                         "," & oSolid.MassProperties.MomentsOfIntertia.Y.ToString("F3", CultureInfo.InvariantCulture) & _
                         "," & oSolid.MassProperties.MomentsOfIntertia.Z.ToString("F3", CultureInfo.InvariantCulture)
                row(7) = oSolid.MassProperties.ProductsOfIntertia.X.ToString("F3", CultureInfo.InvariantCulture) & _
                         "," & oSolid.MassProperties.ProductsOfIntertia.Y.ToString("F3", CultureInfo.InvariantCulture) & _
                         "," & oSolid.MassProperties.ProductsOfIntertia.Z.ToString("F3", CultureInfo.InvariantCulture)
                row(8) = oSolid.MassProperties.RadiiOfGyration.X.ToString("F3", CultureInfo.InvariantCulture) & _
                         "," & oSolid.MassProperties.RadiiOfGyration.Y.ToString("F3", CultureInfo.InvariantCulture) & _
                         "," & oSolid.MassProperties.RadiiOfGyration.Z.ToString("F3", CultureInfo.InvariantCulture)
                row(9) = oSolid.MassProperties.Volume
            Next
        End Using

        ' Any AppMod value other than "ActiveX" or "Direct" builds the table but exports nothing.
        Select Case AppMod
            Case "ActiveX"
                Using xlApp As New ExcelComDriver(0, True)
                    ' When the driver is not connected, its LastError goes to the command line and
                    ' a message box tells the user.
                    If xlApp.Connected Then
                        xlApp.ExportTable(dt)
                    Else
                        EchoString(ActEdt, xlApp.LastError, True)
                        MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation, "XL2CAD Error")
                    End If
                End Using
            Case "Direct"
                Using dialog As New SaveFileDialog()
                    dialog.Filter = "Excel OpenXML Spreadsheet (*.xlsx)|*.xlsx"
                    dialog.Title = "Select Spreadsheet"
                    ' The suggested name is the editor's FullName with its extension swapped and
                    ' the table name appended, so a FullName of "Plan.dwg" becomes "Plan
                    ' (Solids).xlsx".
                    dialog.FileName = Path.ChangeExtension(ActEdt.FullName(), ".xlsx").Replace(".xlsx", " (" & dt.TableName & ").xlsx")

                    ' export getting file name from user
                    If dialog.ShowDialog() = DialogResult.OK Then
                        ' Nothing is written unless the dialog returns OK; the table name is
                        ' passed along with the chosen file.
                        ExcelXmlDriver.ExportTable(dt, dialog.FileName, dt.TableName, True)
                    End If
                End Using
        End Select

    End Sub

End Module
