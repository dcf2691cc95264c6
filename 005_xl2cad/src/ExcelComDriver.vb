' Drives Microsoft Excel through late-bound COM so that the host editor can open workbooks, write
' cells, export tables and hand a selected range to the xl2cad.xla macro. The constructor chooses
' how a session is obtained and records in the opened flag whether this object started Excel.
' Dispose uses that flag to decide whether to quit Excel, and always releases the COM reference.
' Most methods act on whatever Excel currently treats as the active workbook, sheet, cell or
' selection, so their effect depends on the order of calls. For example, CellActivate picks the
' cell that CellSetString then writes.
Imports System.IO
Imports System.Runtime.InteropServices

Public Class ExcelComDriver : Implements IDisposable
#Region "   INITIALIZATION"
    ''' <summary>
    ''' Held as Object so that every Excel call is late-bound, and Nothing until a session is
    ''' obtained.
    ''' </summary>
    Private _ExlApp As Object = Nothing
    Private _ExlVis As Boolean = False
    Private _LstCol As Integer = 0
    Private _LstRow As Integer = 0
    Private _LstErr As String = ""
    Private _ExlOpn As Boolean = False
    ''' <summary>
    ''' NewSes selects the mode: 1 reuses a running Excel or launches one, 0 only attaches, -1
    ''' launches with a new blank workbook, and -2 launches with no workbook. Any other value leaves
    ''' no session.
    ''' </summary>
    Public Sub New(Optional NewSes As Integer = 0, Optional ShoVis As Boolean = True)
        If NewSes = 1 Then
            Try ' Reclaim Current Open EXCEL Session 
                _ExlApp = GetObject(, "Excel.Application")
            Catch ex As Exception ' Launch a New Session 
                _ExlApp = CreateObject("Excel.Application")
                _ExlApp.Visible = ShoVis
                _ExlOpn = True
            End Try
            ' Mode 1 returns here. Dispose quits a session launched this way unless ExcelOpened is
            ' set False, and never one that was reclaimed.
            _ExlVis = ShoVis
            Exit Sub ' !!!
        End If
        Try
            ' If no Excel is running, this throws, and the handler below leaves _ExlApp as Nothing
            ' with the exception text in LastError.
            If NewSes = 0 Then ' Connect to running EXCEL Session 
                _ExlApp = Marshal.GetActiveObject("Excel.Application")
                _ExlOpn = False : _LstErr = ""
                Exit Sub '      !!!
            End If

            If NewSes = -1 Then ' User Visible New Session 
                _ExlApp = CreateObject("Excel.Application")
                _ExlApp.Visible = ShoVis
                _ExlApp.Workbooks.Add()
                _ExlOpn = True : _LstErr = ""
                Exit Sub '      !!!
            End If
            If NewSes = -2 Then ' User Invisible New Session 
                _ExlApp = CreateObject("Excel.Application")
                _ExlApp.Visible = ShoVis
                _ExlOpn = True : _LstErr = ""
            End If
        Catch ex As Exception
            ' A failed launch in mode -1 or -2 gets one more attempt, which also adds a blank
            ' workbook.
            If NewSes <> 0 Then
                _ExlApp = CreateObject("Excel.Application")
                _ExlApp.Workbooks.Add()
                _ExlApp.Visible = ShoVis
                _ExlOpn = True : _LstErr = ""
            End If
            If _ExlApp Is Nothing Then _LstErr = ex.ToString
        Finally
            _ExlVis = ShoVis
        End Try
    End Sub
    Private _Disposed As Boolean = False
    Protected Overridable Overloads Sub Dispose(Disposing As Boolean)
        If Not _Disposed Then
            If Disposing Then
                ' Quits only sessions this object launched, with alerts off so unsaved workbooks
                ' give no prompt that would block Quit.
                If _ExlOpn Then
                    _ExlApp.DisplayAlerts = False
                    _ExlApp.Quit()
                End If
                If _ExlApp IsNot Nothing Then _
                   Marshal.ReleaseComObject(_ExlApp)
                ' Forces collection and finalization so that leftover runtime-callable wrappers
                ' release Excel and the process can exit.
                GC.Collect() : GC.WaitForPendingFinalizers() : GC.Collect()
                _ExlOpn = False : _ExlApp = Nothing
            End If
        End If
        ' Set on every call, so later calls do nothing even when Disposing was False.
        _Disposed = True
    End Sub
#End Region
#Region "   PROPERTIES"
    Public ReadOnly Property LastError As String
    Get
        Return _LstErr
    End Get
    End Property
    Public Property ExcelOpened As Boolean
    Get
        Return _ExlOpn
    End Get
    Set(value As Boolean)
        _ExlOpn = value
    End Set
    End Property
    ''' <summary>
    ''' The getter always returns an empty string. Setting a value names the current selection, and
    ''' any Excel error, such as an invalid name, is ignored.
    ''' </summary>
    Public Property RangeName As String
    Get
        Return ""
    End Get
    Set(value As String)
        Try
            _ExlApp.Names.Add(value, _ExlApp.Selection)
        Catch
        End Try
    End Set
    End Property
#End Region
#Region "   METHODS"
    Public Overloads Sub Dispose() _
       Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' True for any mode that obtained an application object. It does not show whether a workbook
    ''' is open.
    ''' </summary>
    Public Function Connected() As Boolean
        Return (_ExlApp IsNot Nothing)
    End Function
    Public Sub Activate()
        AppActivate(_ExlApp.Caption)
    End Sub
    Public Function FileClose() As Boolean
        _ExlApp.Workbooks.Close()
        Return True
    End Function
    Public Function FileName() As String ' Active Workbook 
        Return _ExlApp.ActiveWorkbook.FullName
    End Function

    ''' <summary>
    ''' Returns False if the file is missing or any Excel call throws. A workbook that is already
    ''' open is activated rather than opened a second time.
    ''' </summary>
    Public Function FileOpen(FilNam As String) As Boolean '' Open File 
        If Not File.Exists(FilNam) Then Return False ' Make Sure Exists 
        Try
            Dim Docs As Object = _ExlApp.Workbooks
            Dim DocCnt As Integer = Docs.Count
            Dim IndFil As Integer
            Dim CurFil As String
            Dim Exits As Boolean = False '               Check For Already Open File 
            For IndFil = 1 To DocCnt
                CurFil = Docs(IndFil).FullName
                ' Full paths are compared without regard to case, to match Windows file names.
                If CurFil.ToUpper = FilNam.ToUpper Then
                    _ExlApp.Workbooks(IndFil).Activate()
                    Exits = True
                    Exit For
                End If
            Next
            If Exits = False Then
                If SupGenSystem.FileInUse(FilNam) = False Then
                    _ExlApp.Workbooks.Open(FilNam)
                Else
                    ' The third argument of Workbooks.Open is ReadOnly, so a file reported as in
                    ' use is opened read-only.
                    _ExlApp.Workbooks.Open(FilNam, , True)
                End If
            End If
            Return True
        Catch Exp As Exception
        End Try
        Return False
    End Function
    Public Sub CellActivate(RowInd As Integer, ColInd As Integer)
        ' Indices are zero-based here and Excel's are one-based, so (0, 0) activates A1 and (2, 1)
        ' activates B3.
        _ExlApp.ActiveWorkbook.ActiveSheet.Cells(RowInd + 1, ColInd + 1).Activate()
    End Sub
    Public Sub CellSetRotation(CelRot As Double)
        _ExlApp.ActiveCell.Orientation = CelRot
    End Sub
    Public Sub CellSetString(TxtStr As String)
        _ExlApp.ActiveCell.WrapText = True
        ' Text format makes Excel keep the string as typed, so "007" stays "007" and is not turned
        ' into a number or date.
        _ExlApp.ActiveCell.NumberFormat = "@"
        _ExlApp.ActiveCell.Value = TxtStr
    End Sub
    Public Sub SaveFile()
        ' Alerts are suppressed so that overwrite or format prompts cannot stall an automated
        ' save.
        _ExlApp.DisplayAlerts = False
        _ExlApp.ActiveWorkbook.Save()
        _ExlApp.DisplayAlerts = True
    End Sub
    Public Sub SaveFileAs(FilNam As String)
        _ExlApp.DisplayAlerts = False
        _ExlApp.ActiveWorkbook.SaveAs(FilNam)
        _ExlApp.DisplayAlerts = True
    End Sub
    Public Sub SetParaeters()
        If _ExlApp Is Nothing Then Exit Sub
        _ExlApp.ErrorCheckingOptions.BackgroundChecking = False
    End Sub
    Public Sub SheetAdd(ShtNam As String, Optional NumCol As Integer = 0)
        ' Excel inserts the new sheet before the active one and makes it active. A duplicate name
        ' raises an Excel error that is not caught here.
        Dim Newsht As Object = _ExlApp.ActiveWorkbook.Sheets.Add()
        Newsht.Name = ShtNam
    End Sub
    Public Function ShowRange(RngNam As String) As Boolean
        ShowRange = False
        Dim RngRef As String
        Dim RefVal As String
        Dim SplRes As Array
        Try
            ' RefersTo has a form like ='My Sheet'!$A$1:$B$2. Without both "=" and "!", the
            ' function returns False.
            RngRef = _ExlApp.Names(RngNam).RefersTo
            If RngRef.StartsWith("=") = True AndAlso RngRef.Contains("!") = True Then
                SplRes = Split(SupExtStrings.Right(RngRef, Len(RngRef) - 1, ""), "!")
                RefVal = SplRes(0)

                ' For 'It''s'!$A$1 the sheet part 'It''s' first becomes 'It's', and then the outer
                ' quotes are stripped to give It's.
                If RefVal.StartsWith("'") And RefVal.EndsWith("'") Then ' Does Name Have Leading Apostrophe Or More Embedded Apostrophes 
                    RefVal = RefVal.Replace("''", "'")
                    RefVal = RefVal.Substring(1, RefVal.Length - 2)
                End If
                ' The sheet must be active before the range can be selected.
                _ExlApp.Sheets(RefVal).Activate()
                _ExlApp.Names(RngNam).RefersToRange.Select()
                Return True
            End If
        Catch Exp As Exception
            ' Any failure, including an unknown name, is echoed to the active editor and the
            ' function returns False.
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), vbCrLf & "DS> Range Name (" & RngNam & ") Not Found !!!", True)
        End Try
    End Function
#End Region
#Region "   SELECTION"
    Public ReadOnly Property Columns As Integer
    Get
        Return _ExlApp.Selection.Columns.Count
    End Get
    End Property
    Public ReadOnly Property Rows As Integer
    Get
        Return _ExlApp.Selection.Rows.Count
    End Get
    End Property
    Public Sub AutoFit()
        Dim ColInd As Integer
        ' Widening every used column first lets the row autofit size wrapped text against wide
        ' columns. The column autofit then shrinks each column to its contents. The used range is
        ' left selected.
        For ColInd = 1 To _ExlApp.ActiveSheet.UsedRange.Columns.Count
            _ExlApp.ActiveSheet.UsedRange.Columns(ColInd).ColumnWidth = 100
        Next
        _ExlApp.ActiveSheet.UsedRange.Select()
        _ExlApp.ActiveSheet.UsedRange.Rows.AutoFit()
        _ExlApp.Selection.Columns.AutoFit()
    End Sub
    Public Function CheckSelection() As Boolean
        CheckSelection = False
        ' A single-cell selection is treated as no selection and widened to the used range. A
        ' larger selection is kept and the function returns False.
        If _ExlApp.Selection.Rows.Count = 1 And _ExlApp.Selection.Columns.Count = 1 Then
            _ExlApp.ActiveSheet.UsedRange.Select()
            CheckSelection = True
        End If
    End Function
    Public Function ExportTable(DatTbl As DataTable) As Boolean
        Dim BasRow, BasCol As Integer
        ' The header row starts at the top-left cell of the selection. With C5 selected, 2 columns
        ' and 3 rows, headers fill C5:D5 and data fills C6:D8.
        BasRow = _ExlApp.Selection.Row : BasCol = _ExlApp.Selection.Column : Dim ColNum As Integer = 0
        Dim Coldat As DataColumn
        For Each Coldat In DatTbl.Columns
            _ExlApp.Cells(BasRow, BasCol + ColNum).Activate
            _ExlApp.ActiveCell.WrapText = False
            _ExlApp.ActiveCell.HorizontalAlignment = -4108 ' xlCenter
            _ExlApp.ActiveCell.NumberFormat = "@"
            _ExlApp.ActiveCell.Value = Coldat.ColumnName
            _ExlApp.ActiveCell.Font.Bold = True
            ColNum = ColNum + 1
        Next
        Dim RowDat As DataRow
        Dim RowInd As Integer = 1
        Dim ColInd As Integer
        For Each RowDat In DatTbl.Rows
            For ColInd = 0 To DatTbl.Columns.Count - 1
                _ExlApp.Cells(BasRow + RowInd, BasCol + ColInd).Activate()
                ' Every data cell is formatted as text before it is written, so values keep their
                ' string form.
                _ExlApp.ActiveCell.NumberFormat = "@"
                _ExlApp.ActiveCell.Value = RowDat.Item(ColInd)
            Next
            RowInd = RowInd + 1
        Next
        AutoFit()
        Return True
    End Function
    Public Function RangeToFile(UseScl As Single) As String

        Dim ExlTmp As String = ""
        ' One fixed temporary path is shared by every call.
        Dim TmpFil As String = Path.GetTempPath & "tempfile.tmp"
        Dim CurEdt As String = SupExtEditor.Prefix(SupExtEditor.ActEdt())
        Dim FndIns As Boolean = False

        ' The old output is removed first, so that the existence check at the end reflects only
        ' this macro run.
        File.Delete(TmpFil)
        Dim XlaFil As String = My.Application.Info.DirectoryPath & "\xl2cad.xla"
        If File.Exists(XlaFil) Then

            Try
                Dim WrkBks As Object = _ExlApp.Workbooks
                Dim NumBok As Integer = WrkBks.Count
                Dim IndBok As Integer
                Dim WrkNam As String
                For IndBok = 1 To NumBok
                    WrkNam = WrkBks(IndBok).FullName
                    ' The add-in counts as loaded if any open workbook's full name ends with
                    ' XL2CAD.XLA, in any case.
                    If WrkNam.ToUpper.EndsWith("XL2CAD.XLA") Then
                        FndIns = True
                        Exit For
                    End If
                Next
                If FndIns = False Then
                    _ExlApp.Workbooks.Open(XlaFil)
                End If

                If PriSupport.StySet IsNot Nothing Then AppSupport.DefaultsPut(PriSupport.StySet)
                ' When the TogApp registry flag is set, Excel is brought forward during the run if
                ' the session is visible, and focus returns to the editor afterwards.
                If SupExtRegistry.RegGetValue("XL2CAD", "Defaults", "TogApp", False) = True AndAlso _ExlVis Then AppActivate(_ExlApp.Caption)
                ' The macro receives the temporary path, the active editor's prefix, the scale and
                ' False. The file it writes is the output this function returns.
                _ExlApp.Run("xl2cad.xla!Process", TmpFil, CurEdt, UseScl, False)
                If SupExtRegistry.RegGetValue("XL2CAD", "Defaults", "TogApp", False) = True Then AppActivate(SupExtEditor.Caption(SupExtEditor.ActEdt()))
            Catch Exp As Exception
                _LstErr = Exp.ToString
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "Exception: " & Exp.ToString, True)
            End Try
            ' Returns the temporary path only if the macro created the file. Otherwise it returns
            ' an empty string, which is also the result when the add-in is missing.
            If File.Exists(TmpFil) Then ExlTmp = TmpFil
        Else
            MsgBox("Incomplete Install: XL2CAD.XLA File Missing", MsgBoxStyle.Critical, "XL2CAD")
        End If
        Return ExlTmp
    End Function
#End Region
End Class
