' Lists the block definitions that BlockList returns for the active drawing in Excel, as a table
' of preview image, name and comment that starts at the currently selected cell. The first pass
' reads each definition inside a transaction and fills two dictionaries keyed by block name. It
' also tracks the longest name and the longest comment, which later set the column widths. The
' second pass gets Excel through ExcelStart and writes a header row, then one row per block. The
' Finally block restores Excel's settings, hands Excel back through ExcelStop and disposes the
' icons.
Option Explicit On

Imports System.Drawing
Imports Autodesk.AutoCAD.DatabaseServices
'------------------------------------------
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application

Module SecBlockList
    Sub ProcessSub()
        Dim NamLen As Integer = 0
        Dim CmtLen As Integer = 0
        Dim BlkDic As New Dictionary(Of String, String)   ' key:Blockname; value:Comments 
        Dim PrvDic As New Dictionary(Of String, Bitmap)  ' key:Blockname; value:PreviewIcon 
        ' The transaction is needed only to open the block records for reading, so committing it
        ' changes nothing in the drawing.
        Using trn As Transaction = ActDbs.TransactionManager.StartTransaction()
            For Each BlkNam As String In BlockList(ActDbs(), False, False)
                Dim BlkDef As BlockTableRecord = BlockRecByName(ActDbs(), BlkNam, OpenMode.ForRead)
                ' Dictionary.Add throws if a name repeats, which would end the collection pass
                ' with an unhandled exception.
                BlkDic.Add(BlkDef.Name, BlkDef.Comments)
                Dim BlkIcon As Bitmap = BlkDef.PreviewIcon
                If BlkIcon IsNot Nothing Then
                    ' Blocks with no preview icon get no entry here, so their Preview cell stays
                    ' empty later.
                    PrvDic.Add(BlkDef.Name, BlkIcon)
                End If
                NamLen = Math.Max(NamLen, BlkDef.Name.Length)
                CmtLen = Math.Max(CmtLen, BlkDef.Comments.Length)  ' find max comment length
            Next
            trn.Commit()
        End Using
        '-----------------------------------
        '   Write to Excel
        '-----------------------------------
        Dim EXC = Nothing
        Dim CalMod = Nothing
        Dim xlRow As Integer, xlCol As Integer
        ' Both offsets start at 0, so the header sits on the selected row and the data starts one
        ' row below it, in columns xlCol to xlCol+2.
        Dim RowOff As Integer, ColOff As Integer
        Try
            EXC = ExcelStart()
            '   Store current cell references
            xlRow = EXC.Selection.Row
            xlCol = EXC.Selection.Column
            ' Recalculation, redraw, input and alerts are off while writing. The Finally block
            ' always turns them back on, even after an error; calculation goes back to the mode
            ' saved here.
            CalMod = EXC.Calculation
            EXC.Calculation = -4135  ' xlCalculationManual
            EXC.ScreenUpdating = False
            EXC.Interactive = False
            EXC.DisplayAlerts = False
            '===================
            '   Write Header
            '===================
            EXC.Cells(xlRow, xlCol + ColOff).Activate()
            EXC.ActiveCell.WrapText = False
            EXC.ActiveCell.HorizontalAlignment = -4108  ' xlCenter
            EXC.ActiveCell.NumberFormat = "@"  ' Text
            EXC.ActiveCell.Font.Bold = True
            EXC.ActiveCell.Value = "Preview"
            EXC.ActiveCell.ColumnWidth = 9
            '
            ColOff += 1
            EXC.Cells(xlRow, xlCol + ColOff).Activate()
            EXC.ActiveCell.WrapText = False
            EXC.ActiveCell.HorizontalAlignment = -4108  ' xlCenter
            EXC.ActiveCell.NumberFormat = "@"  ' Text
            EXC.ActiveCell.Font.Bold = True
            EXC.ActiveCell.Value = "Name"
            ' Width scales with the longest name, so a longest name of 10 characters gives a width
            ' of 12.
            EXC.ActiveCell.ColumnWidth = NamLen * 1.2
            EXC.ActiveCell.VerticalAlignment = -4160  ' xlTop
            '
            ColOff += 1
            EXC.Cells(xlRow, xlCol + ColOff).Activate()
            EXC.ActiveCell.WrapText = False
            EXC.ActiveCell.HorizontalAlignment = -4108  ' xlCenter
            EXC.ActiveCell.NumberFormat = "@"  ' Text
            EXC.ActiveCell.Font.Bold = True
            EXC.ActiveCell.Value = "Comment"
            ' If every comment is empty, the width falls back to the 7 characters of the header
            ' text.
            EXC.ActiveCell.ColumnWidth = Math.Max(CmtLen, "Comment".Length)
            EXC.ActiveCell.VerticalAlignment = -4160  ' xlTop
            ColOff += 1
            RowOff += 1
            '
            Dim tmpImgFile As String = System.IO.Path.GetTempPath() & "tempfile.png"
            For Each row As KeyValuePair(Of String, String) In BlkDic
                ' Each data row restarts at the Preview column.
                ColOff = 0
                '=========================
                '   Write Preview Image
                '=========================
                If PrvDic.ContainsKey(row.Key) Then
                    Dim PrvImg As Bitmap = PrvDic(row.Key)
                    ' Every icon is written to the same temp file. AddPicture embeds a copy
                    ' (LinkToFile False, SaveWithDocument True), so the next row can overwrite the
                    ' file.
                    PrvImg.Save(tmpImgFile, System.Drawing.Imaging.ImageFormat.Png)
                    EXC.Cells(xlRow + RowOff, xlCol + ColOff).Activate()
                    ' The picture is scaled to 75% and centred across the cell. For a 32-pixel
                    ' icon it is 24 points wide, placed at the cell's midpoint minus 12 and 2
                    ' points below the cell top.
                    EXC.ActiveSheet.Shapes.AddPicture(tmpImgFile, False, True, EXC.ActiveCell.Left + EXC.ActiveCell.Width / 2 - PrvImg.Width * 0.75 / 2, EXC.ActiveCell.Top + 2, PrvImg.Width * 0.75, PrvImg.Height * 0.75)
                    ' At 90% of the icon height, a 32-pixel icon gives a row height of 28.8, which
                    ' holds the 24-point picture plus its 2-point top offset.
                    EXC.ActiveCell.RowHeight = PrvImg.Height * 0.9
                End If
                ColOff += 1
                '=====================
                '   Write Block Name
                '=====================
                EXC.Cells(xlRow + RowOff, xlCol + ColOff).Activate()
                EXC.ActiveCell.HorizontalAlignment = -4131  ' xlLeft
                EXC.ActiveCell.NumberFormat = "@"  ' Text
                EXC.ActiveCell.Value = row.Key
                ColOff += 1
                '=====================
                '   Write Comment
                '=====================
                EXC.Cells(xlRow + RowOff, xlCol + ColOff).Activate()
                EXC.ActiveCell.HorizontalAlignment = -4131  ' xlLeft
                EXC.ActiveCell.NumberFormat = "@"  ' Text
                EXC.ActiveCell.Value = row.Value
                ColOff += 1
                RowOff += 1
            Next
            ' Activates the cell in column A of the row just below the last block written.
            EXC.Cells(xlRow + RowOff, 1).Activate() ' move to first row next to to data
        Catch ex As System.Exception
            EchoString(ActEdt(), ex.ToString, True)
        Finally
            If EXC IsNot Nothing Then
                EXC.DisplayAlerts = True
                EXC.Interactive = True
                ' If the failure came before the calculation mode was read, the mode is left as it
                ' is.
                If CalMod IsNot Nothing Then EXC.Calculation = CalMod
                EXC.ScreenUpdating = True
                ExcelStop(EXC)
            End If
            ' Icons are disposed whether or not the Excel writing succeeded.
            For Each Icon As Bitmap In PrvDic.Values
                Icon.Dispose()
            Next
            PrvDic.Clear()
        End Try
    End Sub
    '---------------------------
    Private Function ExcelStart()
        '---------------------------
        ' Setup the Excel session
        '---------------------------
        ' getobject and if fails then createobject
        Dim Relobj = Nothing
        Try
            ' GetObject attaches to an Excel instance that is already running and throws if there
            ' is none.
            Relobj = GetObject(, "Excel.Application")
        Catch ex As Exception
            ' A new instance is made visible and given a workbook, so the caller has an active
            ' selection to read.
            Relobj = CreateObject("Excel.Application", "")
            Relobj.Application.Visible = True
            Relobj.Workbooks.Add()
        End Try
        Return Relobj
    End Function
    '---------------------------
    Private Sub ExcelStop(ByVal RelObj)
        '---------------------------
        ' Release AppExcel
        '---------------------------
        RelObj.UserControl = True
        System.Runtime.InteropServices.Marshal.ReleaseComObject(RelObj)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(RelObj)
        RelObj = Nothing
        ' Collecting twice, with finalizers run in between, clears any remaining runtime-callable
        ' wrappers so the COM reference is actually let go.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        DoEvents()
    End Sub
End Module
