' Compares workbook names in the running Excel instance that begin with "XL2CAD_" against the
' XL2CAD links found in drawings, then deletes the workbook names the user leaves ticked. XlsRef
' fills the Excel grid, where column 0 is a tick box and column 1 is the name. DwgCur and DwgSel
' fill the drawing grid, either from blocks selected in the current drawing or from DWG files on
' disk. Each of them refreshes the Excel grid, ticks every row and then unticks the names a
' drawing uses, so only unused names stay marked for deletion. Accept deletes the ticked names,
' and Excel is reached by late binding through GetObject.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime

Public Class PriAuditLinks
    ''' <summary>
    ''' Passed to ShowHelp as the help topic key for this form.
    ''' </summary>
    Dim ObjKey As String = "AuditLinks"

    '* Form Event Handlers

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' A failure anywhere while reaching Excel ends in the message box, and the form stays
        ' open; names deleted before the failure stay deleted.
        Try

            Dim NamCnt As Integer = 0

            Dim ExcApp As Object = GetObject(, ("Excel.Application"))

            ' Rebuilt from the workbook at accept time, so a ticked grid row whose name has since
            ' left the workbook is skipped instead of reaching Delete.
            Dim ExcNam As New List(Of String)

            Dim NamNbr As Integer = ExcApp.ActiveWorkbook.Names.Count

            If NamNbr > 0 Then

                ' The Excel Names collection is indexed from 1.
                For i1 = 1 To NamNbr

                    Dim excRngNam As String = ExcApp.ActiveWorkbook.Names(i1).Name

                    If excRngNam.StartsWith("XL2CAD_") Then ExcNam.Add(excRngNam)

                Next

                ' Grid rows are indexed from 0, unlike the Excel collection above.
                For i1 = 0 To XlsGrd.RowCount - 1

                    If XlsGrd.Item(0, i1).Value = True Then

                        Dim RngNam As String = XlsGrd.Item(1, i1).Value

                        If ExcNam.Contains(RngNam) Then

                            ' Changes only the open workbook in memory, which is why the echo
                            ' below asks the user to save.
                            ExcApp.ActiveWorkbook.Names(RngNam).Delete()

                            NamCnt += 1

                        End If

                    End If

                Next

            End If

            ExcApp = Nothing

            ' Reported only when at least one name was deleted.
            If NamCnt > 0 Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Save Excel Spreadsheet to Commit (" & NamCnt.ToString & ") Deleted Ranges !!!", True)

            Me.Close()

        Catch ex As Exception

            MsgBox("Excel Does Not Appear Ready", vbExclamation, Me.Text)

        End Try

    End Sub

    Private Sub DwgCur_Click(sender As Object, e As EventArgs) Handles DwgCur.Click

        ' The drawing grid is cleared and the Excel grid is reloaded fully ticked, so each name
        ' starts as a deletion candidate until a drawing is shown to use it.
        DwgGrd.Rows.Clear()

        XlsRef_Click(Nothing, Nothing)

        XlsAll_Click(Nothing, Nothing)

        Dim SelTyp As New List(Of TypedValue)

        ' Matches block references that carry xdata registered under DSTP_XL2CAD.
        SelTyp.Add(New TypedValue(CInt(DxfCode.Start), "INSERT"))

        SelTyp.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "DSTP_XL2CAD"))

        Dim SelFlt As New SelectionFilter(SelTyp.ToArray)

        Dim PmtSelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFlt)

        ' A cancelled or empty selection leaves Value as Nothing, and the Excel grid is left
        ' refreshed with every row ticked.
        If PmtSelRes.Value Is Nothing Then

            Exit Sub

        Else

            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating:", PmtSelRes.Value.Count)

            Using AcTra As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                For Each AcEntId As ObjectId In PmtSelRes.Value.GetObjectIds

                    ' Takes the range name from the fifth xdata value returned for DSTP_XL2CAD.
                    Dim Rng As String = CType(CType(AcEntId.GetObject(OpenMode.ForRead), Entity).GetXDataForApplication("DSTP_XL2CAD").AsArray(4).Value, String)

                    For i1 = 0 To XlsGrd.RowCount - 1

                        ' Only the first row with an exactly equal name is unticked.
                        If XlsGrd.Item(1, i1).Value = Rng Then

                            XlsGrd.Item(0, i1).Value = False

                            Exit For

                        End If

                    Next

                    ' One row is added per selected block, so a name used by three blocks appears
                    ' three times, including names the workbook no longer has.
                    DwgGrd.Rows.Add(Rng)

                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                Next

                AcTra.Commit()

            End Using

            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

            DwgGrd.Sort(DwgGrd.Columns.Item(0), System.ComponentModel.ListSortDirection.Ascending)

        End If

    End Sub

    Private Sub DwgSel_Click(sender As Object, e As EventArgs) Handles DwgSel.Click

        Dim CadOpn As New OpenFileDialog

        CadOpn.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"

        CadOpn.Title = "Select Drawing Files"

        CadOpn.Multiselect = True

        If CadOpn.ShowDialog = DialogResult.OK Then

            DwgGrd.Rows.Clear()

            Dim NamRng As New List(Of String)

            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", CadOpn.FileNames.Length)

            For Each CadFil As String In CadOpn.FileNames

                ' Files whose version number is above DwgVersMax are reported and skipped, but
                ' they still bump the progress bar.
                If SupExtEditor.DwgVersInt(CadFil) <= SupExtEditor.DwgVersMax() Then

                    ' A database with no default content and no document, used only to read each
                    ' file without opening it in the editor.
                    Using Dbs As New Database(False, True)

                        Using AcTra As Transaction = Dbs.TransactionManager.StartTransaction

                            ' FileShare.ReadWrite lets the file be read while another process has
                            ' it open.
                            Dbs.ReadDwgFile(CadFil, IO.FileShare.ReadWrite, False, Nothing)

                            Using BlkTbl As BlockTable = Dbs.BlockTableId.GetObject(OpenMode.ForRead)

                                For Each BlkTblId As ObjectId In BlkTbl

                                    Dim BlkTblRec As BlockTableRecord = AcTra.GetObject(BlkTblId, OpenMode.ForRead)

                                    ' Only model space and layout blocks are scanned, so
                                    ' references nested inside other block definitions are not
                                    ' found.
                                    If BlkTblRec.IsLayout Then

                                        For Each BlkEntId As ObjectId In BlkTblRec

                                            Dim BlkEnt As Entity = AcTra.GetObject(BlkEntId, OpenMode.ForRead)

                                            If TypeOf BlkEnt Is BlockReference Then

                                                Dim BlkRef As BlockReference = CType(BlkEnt, BlockReference)

                                                ' Here a link is found by its block definition name
                                                ' prefix, not by the DSTP_XL2CAD application name
                                                ' used for the current drawing.
                                                If CType(AcTra.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Name.StartsWith("XL2CAD_") Then

                                                    Using BlkXrd As ResultBuffer = BlkEnt.XData

                                                        If Not BlkXrd Is Nothing Then

                                                            For Each rb As TypedValue In BlkXrd

                                                                ' Every string value (code 1000) in the reference's
                                                                ' xdata, from any application, is checked. The
                                                                ' prefix test ignores case but the duplicate test
                                                                ' does not, so "xl2cad_A" and "XL2CAD_A" are both
                                                                ' kept.
                                                                Select Case rb.TypeCode

                                                                    Case 1000 ' DXF: Strings value

                                                                        If rb.Value.ToUpper.StartsWith("XL2CAD_") Then

                                                                            If Not NamRng.Contains(rb.Value) Then NamRng.Add(rb.Value.ToString)

                                                                        End If

                                                                End Select

                                                            Next

                                                        End If

                                                    End Using

                                                End If

                                            End If

                                        Next

                                    End If

                                Next

                            End Using

                        End Using

                    End Using

                Else

                    'Skip Layout Block on Incompatible File Version !!!

                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "[" & IO.Path.GetFileName(CadFil) & "] Incompatible Drawing!", True)

                End If

                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

            Next

            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

            ' The Excel grid is refreshed only when links were found; otherwise it keeps its
            ' earlier state and ticks.
            If NamRng.Count > 0 Then

                XlsRef_Click(Nothing, Nothing)

                XlsAll_Click(Nothing, Nothing)

                For Each Rng As String In NamRng

                    For i1 = 0 To XlsGrd.RowCount - 1

                        ' The comparison is exact and case-sensitive, so a name found with
                        ' different case leaves its Excel row ticked.
                        If XlsGrd.Item(1, i1).Value = Rng Then

                            XlsGrd.Item(0, i1).Value = False

                            Exit For

                        End If

                    Next

                    ' Names are added once each, in the order they were first found, and the
                    ' drawing grid is not sorted here.
                    DwgGrd.Rows.Add(Rng)

                Next

            Else

                MsgBox("No XL2CAD Links Found!", vbExclamation, Me.Text)

            End If

        End If

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then

            Me.Close()

        End If

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then

            SupExtControls.SetDark(Me)

        End If

        ' Lets the form see Escape before the focused control does, which the KeyDown handler
        ' relies on.
        Me.KeyPreview = True

    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

        If Me.Visible = True Then

            Dim ScrFnd As Boolean = False

            For Each scr As Screen In Screen.AllScreens

                ' The whole form must fit inside one screen's working area. A form that spans two
                ' monitors or sits partly off screen is recentred.
                If scr.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then

                    ScrFnd = True

                    Exit For

                End If

            Next

            If ScrFnd = False Then Me.CenterToParent()

        End If

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

    Private Sub XlsAll_Click(sender As Object, e As EventArgs) Handles XlsAll.Click

        For i1 = 0 To XlsGrd.RowCount - 1

            XlsGrd.Item(0, i1).Value = True

        Next

    End Sub

    Private Sub XlsNon_Click(sender As Object, e As EventArgs) Handles XlsNon.Click

        For i1 = 0 To XlsGrd.RowCount - 1

            XlsGrd.Item(0, i1).Value = False

        Next

    End Sub

    Private Sub XlsRef_Click(sender As Object, e As EventArgs) Handles XlsRef.Click

        ' The grid is cleared before the Try, so if Excel is not reachable the grid stays empty.
        XlsGrd.Rows.Clear()

        Try

            Dim ExcApp As Object = GetObject(, ("Excel.Application"))

            Dim ExcNamCnt As Integer = ExcApp.ActiveWorkbook.Names.Count

            If ExcNamCnt > 0 Then

                For i1 = 1 To ExcNamCnt

                    Dim excRngNam As String = ExcApp.ActiveWorkbook.Names(i1).Name

                    ' Rows start unticked; the callers above tick them all afterwards.
                    If excRngNam.StartsWith("XL2CAD_") Then XlsGrd.Rows.Add(False, excRngNam)

                Next

            End If

            ExcApp = Nothing

        Catch ex As Exception

            MsgBox("Excel Does Not Appear Ready", vbExclamation, Me.Text)

        End Try

        ' Sorts by the name column, and runs even after the Excel failure message.
        XlsGrd.Sort(XlsGrd.Columns.Item(1), System.ComponentModel.ListSortDirection.Ascending)

    End Sub

End Class
