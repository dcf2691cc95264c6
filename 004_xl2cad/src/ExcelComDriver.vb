' Drives a Microsoft Excel instance through late-bound COM calls. The constructor attaches to a
' running Excel or starts a new one, depending on NewSes, and every other member works on that
' application's active workbook, sheet, selection or active cell. Cell writes work by activating a
' cell and then setting ActiveCell properties, so CellActivate must come before CellSetString or
' CellSetRotation. ExportTable writes a DataTable from the selection's top-left cell, and
' RangeToFile runs a macro in the xl2cad.xla add-in that should leave a temp file behind. _ExlOpn
' records whether Excel should be quit, and Dispose uses it before releasing the COM reference.
Option Explicit On

Imports System.Data
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Autodesk.Windows
Imports Autodesk.AutoCAD.ApplicationServices

Public Class ExcelComDriver
    Implements IDisposable
    ''' <summary>
    ''' Holds the late-bound Excel.Application object. It stays Nothing when NewSes is 0 and no
    ''' Excel is running, or when NewSes has a value no constructor branch handles.
    ''' </summary>
    Private _ExlApp As Object = Nothing
    ''' <summary>
    ''' Holds the visibility asked for in the else-branch of the constructor. RangeToFile brings
    ''' Excel to the front only when this is True.
    ''' </summary>
    Private _ExlVis As Boolean = False
    Private _LstCol As Integer = 0
    Private _LstRow As Integer = 0
    Private _LstErr As String = ""
    ''' <summary>
    ''' True when the constructor created a new Excel instance, or when a caller set it through
    ''' ExcelOpened. Dispose quits Excel only in that case, so an Excel that was attached to is left
    ''' running.
    ''' </summary>
    Private _ExlOpn As Boolean = False
    Private _Disposed As Boolean = False

    Public Sub Activate()
        AppActivate(_ExlApp.Caption)
    End Sub

    Public Sub AutoFit()

        ' Every used column is widened first, so the row AutoFit below measures row heights with
        ' little wrapping before the columns are shrunk back to fit.
        For ColInd As Integer = 1 To _ExlApp.ActiveSheet.UsedRange.Columns.Count
            _ExlApp.ActiveSheet.UsedRange.Columns(ColInd).ColumnWidth = 100
        Next

        ' The used range stays selected afterwards, which changes what Rows, Columns and
        ' ExportTable read later.
        _ExlApp.ActiveSheet.UsedRange.Select()
        _ExlApp.ActiveSheet.UsedRange.Rows.AutoFit()
        _ExlApp.Selection.Columns.AutoFit()
    End Sub

    Public Function CheckSelection() As Boolean
        Dim RetVal As Boolean = False

        ' A single-cell selection is widened to the whole used range. Only then does it return
        ' True, so the caller knows the selection was replaced.
        If _ExlApp.Selection.Rows.Count = 1 And
            _ExlApp.Selection.Columns.Count = 1 Then
            _ExlApp.ActiveSheet.UsedRange.Select()
            RetVal = True
        End If

        Return RetVal
    End Function

    Public Sub CellActivate(ByVal RowInd As Integer, ByVal ColInd As Integer)
        ' Takes zero-based indices and adds 1 for Excel's one-based Cells, so (0, 0) activates A1.
        _ExlApp.ActiveWorkbook.ActiveSheet.Cells(RowInd + 1, ColInd + 1).Activate()
    End Sub

    Public Sub CellSetRotation(ByVal CelRot As Double)
        _ExlApp.ActiveCell.Orientation = CelRot
    End Sub

    Public Sub CellSetString(ByVal TxtStr As String)
        _ExlApp.ActiveCell.WrapText = True
        ' The "@" text format stores the string as typed, so a value such as "007" is not turned
        ' into the number 7.
        _ExlApp.ActiveCell.NumberFormat = "@"
        _ExlApp.ActiveCell.Value = TxtStr
    End Sub

    Public ReadOnly Property Columns() As Integer
        Get
            ' Counts the columns of the current selection, not of the used range.
            Return _ExlApp.Selection.Columns.Count
        End Get
    End Property

    Public Function Connected() As Boolean
        Return Not (_ExlApp Is Nothing)
    End Function

    Public Property ExcelOpened() As Boolean
        Set(ByVal value As Boolean)
            _ExlOpn = value
        End Set
        Get
            Return _ExlOpn
        End Get
    End Property

    Public Function ExportTable(ByVal DatTbl As DataTable) As Boolean
        Dim RetVal As Boolean

        Dim ColInd As Integer = 0
        ' Output is anchored at the selection's top-left cell. For a selection at C5 with two
        ' table columns, headers go to C5 and D5, and the first data row goes to C6 and D6.
        Dim RowInd As Integer = _ExlApp.Selection.Row
        Dim LinInd As Integer = _ExlApp.Selection.Column

        For Each ColItm As DataColumn In DatTbl.Columns
            _ExlApp.Cells(RowInd, LinInd + ColInd).Activate()
            _ExlApp.ActiveCell.WrapText = False
            _ExlApp.ActiveCell.HorizontalAlignment = -4108
            _ExlApp.ActiveCell.NumberFormat = "@"
            _ExlApp.ActiveCell.Value = ColItm.ColumnName
            _ExlApp.ActiveCell.Font.Bold = True
            ColInd += 1
        Next

        Dim intIdx As Integer = 1
        For Each rowItm As DataRow In DatTbl.Rows
            For colIdx As Integer = 0 To DatTbl.Columns.Count - 1
                _ExlApp.Cells(RowInd + intIdx, LinInd + colIdx).Activate()
                _ExlApp.ActiveCell.NumberFormat = "@"
                _ExlApp.ActiveCell.Value = rowItm(colIdx)
            Next
            intIdx += 1
        Next

        AutoFit()
        ' Returns True whenever no COM call threw. COM errors are not caught here and reach the
        ' caller.
        RetVal = True

        Return RetVal
    End Function

    Public Function FileClose() As Boolean
        Dim RetVal As Boolean

        ' Closes every workbook in this Excel instance, not just the active one.
        _ExlApp.Workbooks.Close()
        RetVal = True

        Return RetVal
    End Function

    Public Function FileName() As String
        Return _ExlApp.ActiveWorkbook.FullName
    End Function

    Public Function FileOpen(ByVal FilNam As String) As Boolean
        Dim RetVal As Boolean
        Dim FlsFnd As Boolean

        If (File.Exists(FilNam)) Then
            Try
                Dim Wrkboks As Object = _ExlApp.Workbooks
                For WbkNbr As Integer = 1 To Wrkboks.Count
                    ' The full paths are compared without regard to case, so a workbook that is
                    ' already open is activated rather than opened a second time.
                    If (Wrkboks(WbkNbr).FullName).ToUpper = FilNam.ToUpper Then
                        _ExlApp.Workbooks(WbkNbr).Activate()
                        FlsFnd = True

                        Exit For
                    End If
                Next

                If Not FlsFnd Then
                    If SupGenSystem.FileInUse(FilNam) = False Then
                        _ExlApp.Workbooks.Open(FilNam)
                    Else
                        ' The third argument of Workbooks.Open is ReadOnly, so a file that is in
                        ' use is opened read-only.
                        _ExlApp.Workbooks.Open(FilNam, , True)
                    End If
                End If

                ' A missing file returns False without touching Excel, and any COM failure while
                ' opening also gives False.
                RetVal = True
            Catch ex As Exception
                RetVal = False
            End Try
        Else
            RetVal = False
        End If

        Return RetVal
    End Function

    Public ReadOnly Property LastError() As String
        Get
            Return _LstErr
        End Get
    End Property

    Public Sub New(Optional ByVal NewSes As Integer = 0, Optional ByVal ShoVis As Boolean = True)
        ' NewSes 1 attaches to a running Excel or else creates one. NewSes 0 only attaches. NewSes
        ' -1 creates Excel with a blank workbook, and -2 creates it without one. Other values
        ' leave _ExlApp as Nothing.
        If NewSes = 1 Then
            Try
                _ExlApp = GetObject(, "Excel.Application")
            Catch ex As Exception
                _ExlApp = CreateObject("Excel.Application")
                _ExlApp.Visible = ShoVis
                _ExlOpn = True
            End Try
        Else
            Try
                If NewSes = 0 Then
                    _ExlApp = Marshal.GetActiveObject("Excel.Application")
                    _ExlOpn = False
                    _LstErr = ""

                ElseIf NewSes = -1 Then
                    _ExlApp = CreateObject("Excel.Application")
                    _ExlApp.Visible = ShoVis
                    _ExlApp.Workbooks.Add()
                    _ExlOpn = True
                    _LstErr = ""

                ElseIf NewSes = -2 Then
                    _ExlApp = CreateObject("Excel.Application")
                    _ExlApp.Visible = ShoVis
                    _ExlOpn = True
                    _LstErr = ""

                End If

            Catch ex As Exception
                ' When -1 or -2 fails, creation is tried once more with a new workbook. If that
                ' attempt also throws, the exception leaves the constructor after the Finally
                ' block runs.
                If Not NewSes = 0 Then
                    _ExlApp = CreateObject("Excel.Application")
                    _ExlApp.Workbooks.Add()
                    _ExlApp.Visible = ShoVis
                    _ExlOpn = True
                    _LstErr = ""
                End If

                ' _LstErr is filled only when no application object was obtained, which in
                ' practice means NewSes was 0 with no Excel running.
                If _ExlApp Is Nothing Then
                    _LstErr = ex.ToString
                End If

            Finally
                _ExlVis = ShoVis
            End Try
        End If
    End Sub

    Public Function RangeToFile(ByVal UseScl As Single) As String
        Dim RetVal As String = ""

        Dim TmpFil As String = Path.GetTempPath & "tempfile.tmp"
        Dim LspCmd As String = SupExtEditor.Prefix(SupExtEditor.ActEdt())
        Dim IsApLd As Boolean = False

        ' The fixed temp file is deleted first, so a stale file from an earlier call is never
        ' returned when the macro writes nothing.
        File.Delete(TmpFil)

        Dim xldylFil As String = My.Application.Info.DirectoryPath & "\xl2cad.xla"
        If File.Exists(xldylFil) Then
            Try
                Dim WrkBok As Object = _ExlApp.Workbooks
                For WbkNbr As Integer = 1 To WrkBok.Count
                    ' The add-in is detected by the end of its name, whatever its folder, so it is
                    ' not opened twice.
                    If (WrkBok(WbkNbr).FullName).ToUpper.EndsWith("XL2CAD.XLA") Then
                        IsApLd = True
                        Exit For
                    End If
                Next

                If Not IsApLd Then
                    _ExlApp.Workbooks.Open(xldylFil)
                End If

                If Not PriSupport.StySet Is Nothing Then AppSupport.DefaultsPut(PriSupport.StySet)
                ' When the TogApp registry default is set, Excel is brought forward for the macro
                ' and the editor window is activated again afterwards.
                If (SupExtRegistry.RegGetValue("XL2CAD", "Defaults", "TogApp", False) = True) AndAlso _ExlVis Then AppActivate(_ExlApp.Caption)

                _ExlApp.Run("xl2cad.xla!Process", TmpFil, LspCmd, UseScl, False)

                If SupExtRegistry.RegGetValue("XL2CAD", "Defaults", "TogApp", False) = True Then AppActivate(SupExtEditor.Caption(SupExtEditor.ActEdt()))
            Catch ex As Exception
                _LstErr = ex.ToString
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "Exception: " & ex.ToString, True)
            End Try

            ' Returns the temp path only when the macro produced the file. Otherwise it returns
            ' "", and the same happens after a caught exception.
            If File.Exists(TmpFil) Then RetVal = TmpFil
        Else
            ' Nothing is run in Excel, and "" is returned.
            MsgBox("Incomplete Install: XL2CAD.XLA File Missing", MsgBoxStyle.Critical, "XL2CAD")
        End If

        Return RetVal
    End Function

    Public ReadOnly Property Rows() As Integer
        Get
            Return _ExlApp.Selection.Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' The getter always returns "". The setter names the current selection and silently ignores
    ''' Excel's errors, such as an invalid name.
    ''' </summary>
    Public Property RangeName() As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)
            Try
                _ExlApp.Names.Add(value, _ExlApp.Selection)
            Catch
            End Try
        End Set
    End Property

    Public Sub SaveFile()
        ' Turning alerts off keeps prompts from blocking the call, and they are turned back on
        ' afterwards.
        _ExlApp.DisplayAlerts = False
        _ExlApp.ActiveWorkbook.Save()
        _ExlApp.DisplayAlerts = True
    End Sub

    Public Sub SaveFileAs(ByVal FilNam As String)
        _ExlApp.DisplayAlerts = False
        _ExlApp.ActiveWorkbook.SaveAs(FilNam)
        _ExlApp.DisplayAlerts = True
    End Sub

    Public Sub SetParaeters()
        If Not (_ExlApp Is Nothing) Then
            ' Turns off background error checking, so cells written with the "@" text format are
            ' not flagged as numbers stored as text.
            _ExlApp.ErrorCheckingOptions.BackgroundChecking = False
        End If
    End Sub

    Public Sub SheetAdd(ByVal ShtNam As String, Optional ByVal NumCol As Integer = 0)
        ' The new sheet is inserted and named in one statement.
        _ExlApp.ActiveWorkbook.Sheets.Add.Name = ShtNam
    End Sub

    Public Function ShowRange(ByVal RngNam As String) As Boolean
        Dim RetVal As Boolean = False

        Try
            ' Looking up an unknown name throws, and the handler below echoes a not-found message
            ' to the editor.
            Dim RngIns = _ExlApp.Names(RngNam)
            Dim RngAdr As String = RngIns.RefersTo

            ' Only names whose reference includes a sheet are handled. For example, "='Q1
            ' Data'!$A$1" gives 'Q1 Data', then doubled quotes are collapsed and the outer quotes
            ' removed, leaving Q1 Data.
            If RngAdr.StartsWith("=") AndAlso RngAdr.Contains("!") Then
                Dim CurSht As String = Split(SupExtStrings.Right(RngAdr, Len(RngAdr) - 1, ""), "!")(0)
                If CurSht.StartsWith("'") And CurSht.EndsWith("'") Then
                    CurSht = CurSht.Replace("''", "'")
                    CurSht = CurSht.Substring(1, CurSht.Length - 2)
                End If
                _ExlApp.Sheets(CurSht).Activate
                ' The sheet is activated first, because Excel can only select a range on the
                ' active sheet.
                _ExlApp.Names(RngNam).RefersToRange.Select
                RetVal = True
            End If
        Catch ex As Exception
            SupExtEditor.EchoString(SupExtEditor.ActEdt, vbCrLf & "DS> Range Name (" & RngNam & ") Not Found !!!", True)
        End Try

        Return RetVal
    End Function

    ' IDisposable
#Region " IDisposable Support "

    Protected Overridable Sub Dispose(ByVal Disposing As Boolean)
        'Disposes of its resources appropriately. If Disposing is true, 
        ' then Dispose has been called by the user and its managed 
        ' resources should be disposed of. If Disposing is false, then 
        ' Dispose has been called by the runtime from inside the 
        ' finalizer and you should not reference other objects.
        If Not Me._Disposed Then
            If Disposing Then  ' Important: release managed resources.
                If (Me._ExlOpn) Then
                    ' Alerts are turned off so that quitting discards unsaved changes without
                    ' prompting.
                    _ExlApp.DisplayAlerts = False
                    _ExlApp.Quit()
                End If

                If Not (_ExlApp Is Nothing) Then
                    Marshal.ReleaseComObject(_ExlApp)
                End If

                ' Collecting on both sides of WaitForPendingFinalizers lets pending COM wrappers
                ' be released, so the Excel process can exit.
                GC.Collect()
                GC.WaitForPendingFinalizers()
                GC.Collect()

                Me._ExlOpn = False
                _ExlApp = Nothing
            End If

        End If

        ' Marking the object disposed makes a second Dispose call do nothing.
        Me._Disposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
