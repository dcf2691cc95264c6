' Catalogues AutoCAD drawings into the active Excel worksheet, one row per drawing, through a
' dialog whose grid holds each file's name and folder. The Accept handler attaches to Excel
' through late-bound COM calls, writes a bold header row at the current selection, and then fills
' one row per grid entry. Each checked option adds a column: a scaled thumbnail preview, full
' path, drawing version, size or last write time. Checkbox states and the preview scale are read
' from the registry on load and written back on close. The Excel helpers at the end obtain the
' Excel instance and release it after every run, whether it succeeds or fails.
Imports System.IO
Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class SecDwgCatalog

    ''' <summary>
    ''' Headers and data share one column order (preview, file, version, size, date), so a column's
    ''' offset is the count of enabled options before it. Excel's interactive state is suspended
    ''' while writing and restored on both the success and the error path.
    ''' </summary>
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        Dim Rows As Integer
        Dim Cols As Integer

        ' An empty grid shows a message and never touches Excel.
        If PrcGrd.RowCount > 0 Then
            Rows = PrcGrd.RowCount
            'This limits the demo version to processing 5 drawings at a time. 
            If 0 And Rows > 5 Then
                MsgBox("Demo version will only process 5 rows!", MsgBoxStyle.Exclamation, Me.Text)
                Rows = 5
            End If
            Dim r As Integer = 0
            Dim xlApp As Object = Nothing
            Dim PrgOn As Boolean = False
            Dim CalMod As Object = Nothing
            Try
                xlApp = ExcelStart()
                ' The current selection is the top-left anchor: headers go in its row, and data
                ' starts one row below it.
                Dim nextRow As Integer = xlApp.Selection.Row
                Dim nextCol As Integer = xlApp.Selection.Column
                ' The calculation mode is saved here and put back on success and in the Catch.
                CalMod = xlApp.Calculation
                ' Screen updates, user input and alerts are also turned off until the last row is
                ' written, and all of them are turned back on later.
                xlApp.Calculation = -4135
                xlApp.ScreenUpdating = False
                xlApp.Interactive = False
                xlApp.DisplayAlerts = False
                Dim wid As Int16
                Dim hgt As Int16

                ' Cols starts at the Integer default of 0, and each enabled header takes the next
                ' offset from the anchor column.
                If PrvScl.Text <> "None" Then
                    'Title next column
                    xlApp.Cells(nextRow, nextCol + Cols).Activate()
                    xlApp.ActiveCell.WrapText = False
                    xlApp.ActiveCell.HorizontalAlignment = -4108
                    xlApp.ActiveCell.NumberFormat = "@"
                    xlApp.ActiveCell.Font.Bold = True
                    xlApp.ActiveCell.Value = "Preview"
                    xlApp.ActiveCell.ColumnWidth = 18
                    Cols += 1
                End If
                If IncFil.Checked Then
                    'Title next column
                    xlApp.Cells(nextRow, nextCol + Cols).Activate()
                    xlApp.ActiveCell.WrapText = False
                    xlApp.ActiveCell.HorizontalAlignment = -4108
                    xlApp.ActiveCell.NumberFormat = "@"
                    xlApp.ActiveCell.Font.Bold = True
                    xlApp.ActiveCell.Value = "File Name"
                    xlApp.ActiveCell.ColumnWidth = 32
                    Cols += 1
                End If
                If IncVer.Checked Then
                    'Title next column
                    xlApp.Cells(nextRow, nextCol + Cols).Activate()
                    xlApp.ActiveCell.WrapText = False
                    xlApp.ActiveCell.HorizontalAlignment = -4108
                    xlApp.ActiveCell.NumberFormat = "@"
                    xlApp.ActiveCell.Font.Bold = True
                    xlApp.ActiveCell.Value = "Version"
                    xlApp.ActiveCell.ColumnWidth = 7
                    Cols += 1
                End If
                If IncSiz.Checked Then
                    'Title next column
                    xlApp.Cells(nextRow, nextCol + Cols).Activate()
                    xlApp.ActiveCell.WrapText = False
                    xlApp.ActiveCell.HorizontalAlignment = -4108
                    xlApp.ActiveCell.NumberFormat = "@"
                    xlApp.ActiveCell.Font.Bold = True
                    xlApp.ActiveCell.Value = "File Size"
                    xlApp.ActiveCell.ColumnWidth = 9
                    Cols += 1
                End If
                If IncDat.Checked Then
                    'Title next column
                    xlApp.Cells(nextRow, nextCol + Cols).Activate()
                    xlApp.ActiveCell.WrapText = False
                    xlApp.ActiveCell.HorizontalAlignment = -4108
                    xlApp.ActiveCell.NumberFormat = "@"
                    xlApp.ActiveCell.Font.Bold = True
                    xlApp.ActiveCell.Value = "Date/Time"
                    xlApp.ActiveCell.ColumnWidth = 12
                    Cols += 1
                End If
                'Process files
                r += 1
                ProgressInit(ActEdt, "Processing: ", Rows)
                PrgOn = True
                For y As Integer = 0 To Rows - 1
                    ' Reset for each row so each data cell lines up under the header written for
                    ' the same option.
                    Cols = 0
                    ' Grid column 1 holds the folder and column 0 holds the file name, matching
                    ' the order in which the open dialog adds rows.
                    Dim DwgPath As String = PrcGrd.Item(1, y).Value
                    Dim DwgFile As String = PrcGrd.Item(0, y).Value
                    Dim File As String = DwgPath & "\" & DwgFile
                    If PrvScl.Text <> "None" Then
                        ' CSng throws on text that is not a number, and the Catch below reports
                        ' it, which ends the run.
                        Dim PrvSclF As Single = CSng(PrvScl.Text)
                        xlApp.Cells(nextRow + r, nextCol + Cols).Activate()
                        ' The same temporary PNG path is overwritten for every drawing, because
                        ' Excel takes its own copy when the picture is added.
                        Dim PrvFSpc As String = Path.GetTempPath & "tempfile.png"
                        Using dwgImage As Bitmap = DwgThumbImage(File)
                            ' With no thumbnail the cell stays empty, but the preview column is
                            ' still consumed, so the later columns keep their alignment.
                            If dwgImage IsNot Nothing Then
                                Using newImage As New Bitmap(CInt(dwgImage.Width * PrvSclF), CInt(dwgImage.Height * PrvSclF))
                                    Using g As Graphics = Graphics.FromImage(newImage)
                                        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
                                        g.DrawImage(dwgImage,
                                                    New Rectangle(0, 0, newImage.Width, newImage.Height),
                                                    0, 0, dwgImage.Width, dwgImage.Height, GraphicsUnit.Pixel)
                                    End Using
                                    wid = CType(newImage.Width, Int16)
                                    hgt = CType(newImage.Height, Int16)
                                    newImage.Save(PrvFSpc, System.Drawing.Imaging.ImageFormat.Png)
                                End Using
                                ' The picture is sized at 0.75 of its pixel size and centred in
                                ' the cell; for example, scale 2 on a 100x50 thumbnail gives
                                ' 200x100 pixels, inserted 150 points wide and 75 high.
                                xlApp.ActiveSheet.Shapes.AddPicture(PrvFSpc, False, True, xlApp.ActiveCell.Left + (xlApp.ActiveCell.Width / 2) - (wid * 0.75 / 2), xlApp.ActiveCell.Top + 2, wid * 0.75, hgt * 0.75)
                                ' In that example the row height becomes 90, leaving room below
                                ' the 75-point picture, which starts 2 points below the cell top.
                                xlApp.ActiveCell.RowHeight = hgt * 0.9 'from pixels to points
                            End If
                        End Using
                        Cols += 1
                    End If

                    If IncFil.Checked Then
                        xlApp.Cells(nextRow + r, nextCol + Cols).Activate()
                        xlApp.ActiveCell.HorizontalAlignment = -4131
                        xlApp.ActiveCell.NumberFormat = "@"
                        xlApp.ActiveCell.Value = File
                        Cols += 1
                    End If
                    If IncVer.Checked Then
                        xlApp.Cells(nextRow + r, nextCol + Cols).Activate()
                        xlApp.ActiveCell.HorizontalAlignment = -4152
                        xlApp.ActiveCell.NumberFormat = "@"
                        xlApp.ActiveCell.Value = DwgVersStr(File)
                        Cols += 1
                    End If
                    If IncSiz.Checked Then
                        xlApp.Cells(nextRow + r, nextCol + Cols).Activate()
                        xlApp.ActiveCell.HorizontalAlignment = -4152
                        xlApp.ActiveCell.NumberFormat = "@"
                        ' Bytes are divided by 1024 and shown with thousands separators; for
                        ' example, 1,536,000 bytes gives "1,500KB".
                        xlApp.ActiveCell.Value = Format(FileLen(File) / 1024, "###,###,###") & "KB"
                        Cols += 1
                    End If
                    If IncDat.Checked Then
                        xlApp.Cells(nextRow + r, nextCol + Cols).Activate()
                        xlApp.ActiveCell.HorizontalAlignment = -4131
                        xlApp.ActiveCell.NumberFormat = "@"
                        ' The text number format set just above keeps Excel from converting the
                        ' date string into a date value.
                        xlApp.ActiveCell.Value = System.IO.File.GetLastWriteTime(File).ToString()
                        Cols += 1
                    End If
                    ProgressBump(ActEdt)
                    r = r + 1
                Next y
                ProgressStop(ActEdt)
                ' Leaves the cursor in column 1 of the first row after the catalogue, ready for
                ' the next run.
                xlApp.Cells(nextRow + r, 1).Activate()
                xlApp.DisplayAlerts = True
                xlApp.Interactive = True
                xlApp.Calculation = CalMod
                xlApp.ScreenUpdating = True
            Catch ex As Exception
                ' The full exception text is echoed. The progress bar is stopped only if it was
                ' started, and Excel's state is restored only if Excel was obtained.
                EchoString(ActEdt, ex.ToString, True)
                If PrgOn Then ProgressStop(ActEdt)
                If xlApp IsNot Nothing Then
                    xlApp.DisplayAlerts = True
                    xlApp.Interactive = True
                    If CalMod IsNot Nothing Then xlApp.Calculation = CalMod
                    xlApp.ScreenUpdating = True
                End If
            Finally
                ' Runs after both success and failure, handing Excel back to the user.
                ExcelStop(xlApp)
            End Try
            ' The dialog closes after every run, including a failed one.
            Close()
        Else
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saving on FormClosing covers the Accept, Cancel and Escape exits alike.
        RegPutValue("XL2CAD", "DwgCatalog", "IncDat", IncDat.Checked)
        RegPutValue("XL2CAD", "DwgCatalog", "IncFil", IncFil.Checked)
        RegPutValue("XL2CAD", "DwgCatalog", "IncSiz", IncSiz.Checked)
        RegPutValue("XL2CAD", "DwgCatalog", "IncVer", IncVer.Checked)
        RegPutValue("XL2CAD", "DwgCatalog", "PrvScl", PrvScl.Text)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me)
        ' On the first run all four columns default to on and the preview to "None".
        IncDat.Checked = CBool(RegGetValue("XL2CAD", "DwgCatalog", "IncDat", True))
        IncFil.Checked = CBool(RegGetValue("XL2CAD", "DwgCatalog", "IncFil", True))
        IncSiz.Checked = CBool(RegGetValue("XL2CAD", "DwgCatalog", "IncSiz", True))
        IncVer.Checked = CBool(RegGetValue("XL2CAD", "DwgCatalog", "IncVer", True))
        PrvScl.Text = CStr(RegGetValue("XL2CAD", "DwgCatalog", "PrvScl", "None"))
        ' Lets the form's KeyDown handler see Escape before the focused control does.
        Me.KeyPreview = True
    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Dim OnScreen As Boolean = False
            ' The form counts as on screen only when its whole rectangle fits inside one screen's
            ' working area; otherwise it is centred on its parent.
            For Each scr As Screen In Screen.AllScreens
                If scr.WorkingArea.Contains(New Drawing.Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
                    OnScreen = True
                    Exit For
                End If
            Next
            If Not OnScreen Then Me.CenterToParent()
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, "SecDwgCatalog")
    End Sub

    Private Sub ThrOpn_Click(sender As Object, e As System.EventArgs) Handles TbrOpn.Click
        'Open one ore more drawings
        Dim OFD As OpenFileDialog = New OpenFileDialog()
        OFD.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
        OFD.Title = "Add Files"
        OFD.Multiselect = True
        If OFD.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each filename As String In OFD.FileNames
                Dim Pth As String = System.IO.Path.GetDirectoryName(filename)
                Dim dwg As String = System.IO.Path.GetFileName(filename)
                PrcGrd.Rows.Add(dwg, Pth)
            Next
        End If
    End Sub

    Private Sub TbrNew_Click(sender As Object, e As System.EventArgs) Handles TbrNew.Click
        ' Clears the list so a new catalogue can be built.
        PrcGrd.Rows.Clear()
    End Sub
    'Excel Support Methods
    Private Function ExcelStart() As Object
        ExcelStart = Nothing
        Try
            ' GetObject attaches to an Excel instance that is already running, so the catalogue
            ' goes into that instance's active sheet and selection.
            ExcelStart = GetObject(, "Excel.Application")
        Catch ex As Exception
            ' When no instance is running, GetObject throws, and a new instance is started and
            ' shown with a fresh workbook, so that Selection and ActiveSheet exist.
            ExcelStart = CreateObject("Excel.Application")
            ExcelStart.Application.Visible = True
            ExcelStart.Workbooks.Add()
        End Try
    End Function

    Private Sub ExcelStop(RelObj As Object)
        ' UserControl is set to True before release so that Excel stays open under the user's
        ' control after this code drops its reference.
        RelObj.UserControl = True
        Marshal.ReleaseComObject(RelObj)
        Marshal.FinalReleaseComObject(RelObj)
        RelObj = Nothing
        ' Collecting, waiting for finalizers and collecting again clears leftover COM wrappers,
        ' and DoEvents then processes pending window messages.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        DoEvents()
    End Sub

End Class
