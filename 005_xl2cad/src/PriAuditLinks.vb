Imports Teigha.DatabaseServices
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports System.IO

''' <summary>
''' This dialog marks spreadsheet ranges with the XL2CAD_ prefix that no scanned block uses, and
''' deletes the marked ones from the active workbook.
''' </summary>
Public Class PriAuditLinks
#Region "Primary User Interface"
    '****************************************************************************************************************************************
    '****************************************************************************************************************************************
    Private ObjKey As String = "AuditLinks"
    ''' <summary>
    ''' This deletes every checked range that still exists as an XL2CAD_ name in the active
    ''' workbook.
    ''' </summary>
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        Try
            ' This counts the deleted names for the closing reminder. Deletions only persist once
            ' the workbook is saved in Excel.
            Dim DelCnt As Integer = 0
            'OPEN EXCEL
            Dim XlsApl As Object : XlsApl = GetObject(, "Excel.Application")
            'BUILD EXCEL RANGE NAME LIST
            Dim XlsLst As New List(Of String)
            ' The name list is rebuilt from the workbook when OK is pressed. A checked row whose
            ' name has left the workbook since the last refresh is skipped instead of being passed
            ' to Delete.
            Dim XlsCnt As Integer = XlsApl.ActiveWorkbook.Names.Count
            'TEST FOR NAMED RANGES
            If XlsCnt > 0 Then
                'POPULATE RANGE NAME LIST IF NAMED RANGES FOUND
                For I As Integer = 1 To XlsCnt
                    'VERIFY RANGE NAME
                    Dim XlsNam As String = XlsApl.ActiveWorkbook.Names(I).Name
                    'POPULATE NAMED RANGES
                    If XlsNam.StartsWith("XL2CAD_") Then XlsLst.Add(XlsNam)
                Next
                'LOOP THROUGH RANGE GRID
                For I As Integer = 0 To XlsGrd.RowCount - 1
                    'TEST BOOLEAN FLAG
                    If XlsGrd.Item(0, I).Value = True Then
                        'LOAD RANGE NAME
                        Dim RngNam As String = XlsGrd.Item(1, I).Value
                        'DELETE RANGE NAME IF VERIFIED
                        If XlsLst.Contains(RngNam) Then XlsApl.ActiveWorkbook.Names(RngNam).Delete() : DelCnt += 1
                    End If
                Next
            End If
            'DESTROY EXCEL
            XlsApl = Nothing

            'ECHO RESULTS
            If DelCnt > 0 Then EchoString(ActEdt, "DS> Save Excel Spreadsheet to Commit (" & DelCnt.ToString & ") Deleted Ranges !!!", True)

            ' The form closes only after a run that raised no error.
            Me.Close()
        Catch ex As System.Exception
            ' Any COM failure lands here, such as no running Excel or no active workbook. Names
            ' deleted before the failure stay deleted, no count is echoed, and the dialog stays
            ' open.
            MsgBox("Excel Does Not Appear Ready", vbExclamation, Me.Text)
        End Try
    End Sub
    ''' <summary>
    ''' This scans the current drawing for linked inserts and unmarks the ranges they use.
    ''' </summary>
    Private Sub DwgCur_Click(sender As System.Object, e As System.EventArgs) Handles DwgCur.Click
        'RESET CAD GRID
        Me.DwgGrd.Rows.Clear()

        'RELOAD AND CHECK XLS GRID
        XlsRef_Click(Nothing, Nothing)
        ' Every refreshed range starts checked for deletion, and the scan below clears the check
        ' on each range a block uses. Only unused ranges stay marked, so the refresh must run
        ' before the check-all, and both must run before the scan.
        XlsAll_Click(Nothing, Nothing)

        'CREATE FILTER
        Dim FtrLst As New List(Of TypedValue)
        FtrLst.Add(New TypedValue(DxfCode.Start, "INSERT"))
        ' Only block inserts that carry extended data registered to DSTP_XL2CAD pass this filter.
        FtrLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSTP_XL2CAD"))
        Dim CadFlt As New SelectionFilter(FtrLst.ToArray)
        'QUERY ACTIVE DRAWING
        Dim CadSel As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(FtrLst.ToArray))

        'VERIFY OBJECT SELECTION (AND NO CANCEL OPERATION)
        If CadSel.Value Is Nothing = False Then
            'ACTIVATE PROGRESS BAR
            ProgressInit(ActEdt, "Evaluating:", CadSel.Value.Count)
            'BUILD TRANSACTION LAYER
            Using CadTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                'LOOP THROUGH CAD SELECTION
                For Each CadId In CadSel.Value.GetObjectIds

                    'LOAD ITERATION ENTITY
                    Dim CadEnt As Entity = CadId.GetObject(OpenMode.ForRead)
                    'LOAD RANGE NAME
                    Dim XlsDta As Array = CadEnt.GetXDataForApplication("DSTP_XL2CAD").AsArray
                    ' The range name is taken from the fifth value of this application's extended
                    ' data. Index 0 of that buffer holds the application name entry.
                    Dim XlsVal As TypedValue = XlsDta(4)
                    ' Unlike the file scan, this adds one drawing row per insert, so a range used
                    ' by several blocks is listed several times.
                    Dim XlsNam As String = XlsVal.Value

                    'CLEAR CHECK IF RANGE NAME FOUND
                    For J As Integer = 0 To XlsGrd.RowCount - 1
                        'TEST FOR MATCHED NAMED RANGE
                        If XlsGrd.Item(1, J).Value = XlsNam Then XlsGrd.Item(0, J).Value = False : Exit For
                    Next
                    'UPDATE CAD GRID
                    Me.DwgGrd.Rows.Add(XlsNam)

                    'BUMP PROGRESS BAR
                    ProgressBump(ActEdt)
                Next
                'COMMIT TRANSACTIONS
                CadTrn.Commit()
            End Using
            'RESET PROGRESS BAR
            ProgressStop(ActEdt)

            'SORT CAD GRID
            Me.DwgGrd.Sort(Me.DwgGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        End If

    End Sub
    ''' <summary>
    ''' This reads each chosen file into a side database without opening it in the editor, and
    ''' gathers range names from XL2CAD_ block inserts on layouts.
    ''' </summary>
    Private Sub DwgSel_Click(sender As System.Object, e As System.EventArgs) Handles DwgSel.Click
        'LOAD OPENFILEDIALOG
        Dim DncWnd As New OpenFileDialog
        'SET OPENFILEDIALOG FILTER
        DncWnd.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
        'SET OPENFILEDIALOG TITLE
        DncWnd.Title = "Select Drawing Files"
        'ALLOW MULTIPLE FILES TO BE SELECTED
        DncWnd.Multiselect = True
        'IS OPENFILEDIALOG VALIDATED
        If DncWnd.ShowDialog = DialogResult.OK Then
            'RESET CAD GRID
            Me.DwgGrd.Rows.Clear()

            'BUILD CAD LIST
            Dim CadLst As New List(Of String)

            'ACTIVATE PROGRESS BAR
            ProgressInit(ActEdt, "Evaluating: ", DncWnd.FileNames.Length)
            'LOOP THOUGH SELECTED FILES
            For Each SelFil In DncWnd.FileNames
                'VERIFY ACAD VERSION
                If DwgVersInt(SelFil) > DwgVersMax() Then
                    'PROMPT USER
                    EchoString(ActEdt, "[" & Path.GetFileName(SelFil) & "] Incompatible Drawing!", True)
                Else
                    'INITIATE SELECTED DATABASE
                    Using SelDbs As New Database(False, True)

                        'BUILD TRANSACTION LAYER
                        Using SelTrn As Transaction = SelDbs.TransactionManager.StartTransaction

                            'OPEN SELECTED DRAWING
                            SelDbs.ReadDwgFile(SelFil, FileShare.ReadWrite, False, Nothing)

                            'OPEN BLOCK TABLE
                            Using SelBlc As BlockTable = SelDbs.BlockTableId.GetObject(OpenMode.ForRead)
                                'LOOP THROUGH LAYOUT
                                For Each SelBtr As ObjectId In SelBlc
                                    'OPEN BLOCK RECORD
                                    Dim SelBrc As BlockTableRecord = SelTrn.GetObject(SelBtr, OpenMode.ForRead)
                                    'VERIFY FORMAL LAYOUT
                                    If SelBrc.IsLayout = True Then
                                        'OPEN LAYOUT OBJECT
                                        For Each SelEid As ObjectId In SelBrc
                                            'OPEN ITERATION ENTITY
                                            Dim SelEnt As Entity = SelTrn.GetObject(SelEid, OpenMode.ForRead)
                                            'VERIFY ITERATION ENTITY IS A BLOCK REFERENCE
                                            If TypeOf SelEnt Is BlockReference Then
                                                'OPEN ITERATION BLOCK REFERENCE
                                                Dim SelBkr As BlockReference = SelEnt
                                                'OPEN BLOCK TABLE RECORD
                                                Dim SelBkt As BlockTableRecord = SelTrn.GetObject(SelBkr.BlockTableRecord, OpenMode.ForRead)
                                                'TEST FOR NON-DYNAMIC XLS LINK BLOCK
                                                If SelBkt.Name.StartsWith("XL2CAD_") Then
                                                    ' XData returns the extended data of every
                                                    ' registered application, so a matching string from
                                                    ' any application is collected, not only from
                                                    ' DSTP_XL2CAD.
                                                    Using SelXdt As ResultBuffer = SelEnt.XData
                                                        'VERIFY RESULT BUFFER EXISTS
                                                        If SelXdt Is Nothing = False Then
                                                            For Each SelTyp As TypedValue In SelXdt
                                                                Dim SelCod As Short = SelTyp.TypeCode
                                                                Dim SelVal As Object = SelTyp.Value
                                                                'LOCATE EXCEL DATA
                                                                If SelCod = DxfCode.ExtendedDataAsciiString Then
                                                                    ' The prefix test ignores case, but the stored name
                                                                    ' keeps its own case. Duplicates are skipped, so
                                                                    ' each range appears once however many blocks or
                                                                    ' files use it.
                                                                    If SelVal.ToUpper.StartsWith("XL2CAD_") AndAlso CadLst.Contains(SelVal) = False Then CadLst.Add(SelVal.ToString)
                                                                End If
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
                End If

                'BUMP PROGRESS BAR
                ProgressBump(ActEdt)
            Next
            'RESET PROGRESS BAR
            ProgressStop(ActEdt)

            'TEST RANGE LIST
            If CadLst.Count > 0 Then

                'RELOAD AND CHECK EXCEL LIST
                XlsRef_Click(Nothing, Nothing)
                ' The Excel grid is reloaded only when links were found. Otherwise both grids are
                ' left as they are.
                XlsAll_Click(Nothing, Nothing)

                'CLEAR CHECK IF RANGE NAME FOUND
                For Each CadRng In CadLst
                    For J As Integer = 0 To XlsGrd.RowCount - 1
                        'TEST FOR MATCHED NAMED RANGE
                        If XlsGrd.Item(1, J).Value = CadRng Then XlsGrd.Item(0, J).Value = False : Exit For
                    Next
                    'UPDATE CAD GRID
                    Me.DwgGrd.Rows.Add(CadRng)
                Next

            Else
                'NO XL2CAD RANGES FOUND
                MsgBox("No XL2CAD Links Found!", vbExclamation, Me.Text)

            End If
        End If

    End Sub
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) = True Then SetDark(Me)
        ' With KeyPreview on, the form receives Escape before the focused control does.
        Me.KeyPreview = True
    End Sub
    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible = True Then
            'RELOCATE IF OUTSIDE SCREEN
            Dim OnScr As Boolean = False
            For Each Scr As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
                ' The window counts as on screen only if it fits wholly inside one screen's
                ' working area. A window spanning two monitors is recentred.
                If Scr.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then OnScr = True : Exit For
            Next
            If OnScr = False Then Me.CenterToParent()
        End If
    End Sub
    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ' ObjKey selects the help topic for this dialog.
        ShowHelp(ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' The grid is rebuilt with every row unchecked. If Excel fails, it is left empty.
    ''' </summary>
    Private Sub XlsRef_Click(sender As System.Object, e As System.EventArgs) Handles XlsRef.Click
        'RESET EXCEL GRID
        XlsGrd.Rows.Clear()
        ' Excel's Names collection is indexed from 1.
        Try
            'OPEN EXCEL
            Dim XlsApl As Object : XlsApl = GetObject(, "Excel.Application")
            'SCAN EXCEL NAMED RANGES
            Dim XlsCnt As Integer = XlsApl.ActiveWorkbook.Names.Count
            'TEST FOR NAMED RANGES
            If XlsCnt > 0 Then
                'LOOP THROUGH NAMED RANGES
                For I As Integer = 1 To XlsCnt
                    'VERIFY RANGE NAME
                    Dim XlsNam As String = XlsApl.ActiveWorkbook.Names(I).Name
                    'POPULATE NAMED RANGES
                    If XlsNam.StartsWith("XL2CAD_") Then
                        'UPDATE EXCEL LIST
                        XlsGrd.Rows.Add(False, XlsNam)
                    End If
                Next
            End If
            'DESTROY EXCEL
            XlsApl = Nothing
        Catch ex As System.Exception
            MsgBox("Excel Does Not Appear Ready", vbExclamation, Me.Text)
        End Try
        'SORT XLS GRID
        Me.XlsGrd.Sort(Me.XlsGrd.Columns(1), System.ComponentModel.ListSortDirection.Ascending)

    End Sub
    Private Sub XlsAll_Click(sender As System.Object, e As System.EventArgs) Handles XlsAll.Click
        'LOOP THROUGH EXCEL GRID
        For I As Integer = 0 To XlsGrd.RowCount - 1
            'SET CHECK TO TRUE
            XlsGrd.Item(0, I).Value = True
        Next
    End Sub
    Private Sub XlsNon_Click(sender As System.Object, e As System.EventArgs) Handles XlsNon.Click
        'LOOP THROUGH EXCEL GRID
        For I As Integer = 0 To XlsGrd.RowCount - 1
            'SET CHECK TO FALSE
            XlsGrd.Item(0, I).Value = False
        Next
    End Sub
#End Region
End Class
