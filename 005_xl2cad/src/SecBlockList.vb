' Builds an Excel table of the active drawing's blocks, one row each with a preview picture, the
' block name and the block comment. The first phase reads the names, comments and preview icons
' inside a transaction. It also records the longest name and the longest comment, which later set
' the column widths. The second phase attaches to Excel or starts it, then writes a header row and
' the data rows from the selected cell. The Finally block restores Excel's settings, releases the
' COM object and disposes the cached bitmaps.
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports Teigha.DatabaseServices

Module SecBlockList

    Sub ProcessSub()

        ' j is the column offset from BegCol (0 preview, 1 name, 2 comment) and Cnt is the row
        ' offset from BegRow, where 0 is the header.
        Dim j As Integer = 0
        Dim Cnt As Integer = 0
        Dim BegRow As Integer
        Dim BegCol As Integer

        '****** Read from Dwg
        Dim BlockTmp As New Dictionary(Of String, String)
        ' Blocks without an icon get no entry here, so the later ContainsKey check decides whether
        ' that row gets a picture.
        Dim BlockTmp_preViewIcon As New Dictionary(Of String, Bitmap)
        ' Both values are character counts that size the Name and Comment columns.
        Dim maxLength As Integer = 0
        Dim maxLength_s As Integer = 0

        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BlockList_tmp As List(Of String) = BlockList(ActDbs, False, False)
            For Each BlockName As String In BlockList_tmp
                Dim tmpBtr As BlockTableRecord = BlockRecByName(ActDbs, BlockName, OpenMode.ForRead)
                BlockTmp.Add(tmpBtr.Name, tmpBtr.Comments)
                Dim tmpIcon As Bitmap = tmpBtr.PreviewIcon
                If tmpIcon IsNot Nothing Then BlockTmp_preViewIcon.Add(tmpBtr.Name, tmpIcon)
                maxLength = Math.Max(maxLength, tmpBtr.Name.Length)
                maxLength_s = Math.Max(maxLength_s, tmpBtr.Comments.Length)
            Next
            tr.Commit()
        End Using


        '******* Write to Excel
        Dim XlObj As Object = Nothing
        Dim savedCalc As Object = Nothing
        Try
            XlObj = ExcelStart()
            ' Output starts at the selected cell: BegRow holds its row and BegCol its column.
            BegRow = CInt(XlObj.Selection.Row)
            BegCol = CInt(XlObj.Selection.Column)
            ' The current calculation mode is saved and set to manual here, and the Finally
            ' block restores the saved mode.
            savedCalc = XlObj.Calculation
            XlObj.Calculation = -4135
            XlObj.ScreenUpdating = False
            XlObj.Interactive = False
            XlObj.DisplayAlerts = False
            ' j is still 0, so the header starts at the selected cell itself.
            XlObj.Cells(BegRow, (BegCol + j)).Activate()

            With XlObj.ActiveCell
                .WrapText = False
                .HorizontalAlignment = -4108  'xlCenter   
                .NumberFormat = "@"
                .Font.Bold = True
                .Value = "Preview"
                .ColumnWidth = 9
            End With


            j += 1
            XlObj.Cells(BegRow, (BegCol + j)).Activate()
            With XlObj.ActiveCell
                .WrapText = False
                .HorizontalAlignment = -4108  'xlCenter   
                .NumberFormat = "@"
                .Font.Bold = True
                .Value = "Name"
                ' A longest name of 20 characters gives a width of 24.
                .ColumnWidth = maxLength * 1.2
                .VerticalAlignment = -4160
            End With

            j += 1
            XlObj.Cells(BegRow, (BegCol + j)).Activate()
            With XlObj.ActiveCell
                .WrapText = False
                .HorizontalAlignment = -4108  'xlCenter   
                .NumberFormat = "@"
                .Font.Bold = True
                .Value = "Comment"
                ' The width is at least the header length, so the column stays visible when every
                ' comment is empty.
                .ColumnWidth = Math.Max(maxLength_s, "Comment".Length)
                .VerticalAlignment = -4160
            End With

            j += 1
            ' Setting Cnt to 1 puts the first data row directly below the header.
            Cnt += 1

            ' One temp path serves every icon, because each Save overwrites the file before
            ' AddPicture reads it.
            Dim fileName As String = Path.GetTempPath & "tempfile.png"

            For Each kvp As KeyValuePair(Of String, String) In BlockTmp

                'Insert image and name
                j = 0

                If BlockTmp_preViewIcon.ContainsKey(kvp.Key) Then
                    Dim BlkIcn As Bitmap = BlockTmp_preViewIcon(kvp.Key)
                    BlkIcn.Save(fileName, Imaging.ImageFormat.Png)

                    XlObj.Cells(BegRow + Cnt, BegCol + j).Activate()

                    ' The image is scaled to 75% of its pixel size and centred in the cell. For a
                    ' 32-pixel icon the image is 24 wide and its left edge is cell Left + Width/2
                    ' - 12. It sits 2 points below the cell top.
                    XlObj.ActiveSheet.Shapes.AddPicture(fileName, False, True, XlObj.ActiveCell.Left + XlObj.ActiveCell.Width / 2 - BlkIcn.Width * 0.75 / 2, XlObj.ActiveCell.Top + 2, BlkIcn.Width * 0.75, BlkIcn.Height * 0.75)


                    ' A 32-pixel icon gives a row height of 28.8, which holds the 24-high image
                    ' plus its 2-point offset.
                    XlObj.ActiveCell.RowHeight = BlkIcn.Height * 0.9
                End If
                ' j advances even without an icon, so the name always lands in the second column.
                j += 1


                XlObj.Cells(BegRow + Cnt, BegCol + j).Activate()
                With XlObj.ActiveCell
                    .HorizontalAlignment = -4131  'xlLeft   
                    .NumberFormat = "@"
                    .Value = kvp.Key
                End With

                j += 1
                XlObj.Cells(BegRow + Cnt, BegCol + j).Activate()
                With XlObj.ActiveCell
                    .HorizontalAlignment = -4131  'xlLeft   
                    .NumberFormat = "@"
                    .Value = kvp.Value
                End With

                j += 1
                If 0 = 1 And Cnt > 5 Then
                    MsgBox("Demo version will only process 5 rows!", MsgBoxStyle.Exclamation, "XL2CAD")
                    Exit For
                End If

                Cnt += 1
            Next

            ' This selects column 1 of the row below the table, whatever BegCol was.
            XlObj.Cells(BegRow + Cnt, 1).Activate()
        Catch ex As System.Exception
            ' Errors are echoed to the editor instead of being rethrown, and the Finally block
            ' still restores Excel.
            Call EchoString(ActEdt, ex.ToString, True)
        Finally
            If XlObj IsNot Nothing Then
                XlObj.DisplayAlerts = True
                XlObj.Interactive = True
                ' savedCalc stays Nothing if the failure came before the calculation mode was
                ' read.
                If savedCalc IsNot Nothing Then XlObj.Calculation = savedCalc
                XlObj.ScreenUpdating = True
                ExcelStop(XlObj)
            End If
            For Each bmp As Bitmap In BlockTmp_preViewIcon.Values
                bmp.Dispose()
            Next

        End Try


    End Sub

    '*** Connect to Excel, Create Excel and Workbook if not excising 
    Private Function ExcelStart() As Object
        Dim xlObj As Object = Nothing
        Try
            ' GetObject with no path attaches to a running Excel and throws if none exists. The
            ' Catch then starts a visible instance with a new workbook, so Selection is available.
            xlObj = GetObject(, "Excel.Application")
        Catch ex As Exception
            xlObj = CreateObject("Excel.Application")
            xlObj.Application.Visible = True
            xlObj.Workbooks.Add()
        End Try
        Return xlObj
    End Function

    '*** Disconnect from Excel
    Private Sub ExcelStop(ByVal RelObj As Object)
        ' UserControl = True leaves Excel open under the user's control once the reference is
        ' released.
        RelObj.UserControl = True
        Marshal.ReleaseComObject(RelObj)
        Marshal.FinalReleaseComObject(RelObj)
        RelObj = Nothing
        ' Collecting before and after WaitForPendingFinalizers lets leftover COM wrappers
        ' finalize, and DoEvents then pumps pending messages.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        DoEvents()
    End Sub


End Module
