Option Explicit On
Option Infer Off

''' <summary>
''' Lists picked drawings (name in grid column 0, folder in column 1). On OK it writes a heading row
''' and one row per drawing into the active Excel sheet, starting at the selected cell. Options
''' persist under XL2CAD\DwgCatalog.
''' </summary>
Public Class SecDwgCatalog

    ' **** SUBROUTINE ****
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Accept.Click

        ' i is the column offset from the selected cell and restarts at 0 for each drawing. j is
        ' the row offset, where 0 is the heading row. x and y are the selected cell's row and
        ' column.
        Dim i As Integer
        Dim j As Integer
        Dim x As Integer
        Dim y As Integer

        If (PrcGrd.RowCount > 0) Then

            Dim Cnt As Integer = PrcGrd.RowCount
            If (False And (Cnt > 5)) Then
                MsgBox("Demo version will only process 5 rows!", MsgBoxStyle.Exclamation, Text)
                Cnt = 5
            End If

            ' Get The Excel Object
            Dim oApp As Object = Nothing
            Dim Prg As Boolean = False
            Dim Cal As Object = Nothing
            ' Any exception is echoed to the editor, the Excel object is still released in
            ' Finally, and the dialog closes either way.
            Try
                ' Get The Excel Application
                oApp = ExcelStart()

                ' Get The Current Selection
                x = CInt(oApp.Selection.Row)
                ' Row and Column of a multi-cell selection give its top-left cell, so the catalog
                ' starts there.
                y = CInt(oApp.Selection.Column)

                ' Got It So Start Modifying It Directly
                Cal = oApp.Calculation
                oApp.Calculation = -4135
                ' With calculation set to manual (-4135, xlCalculationManual) and screen updating,
                ' interaction and alerts off, the per-cell writes below run without recalculating
                ' or redrawing. The calculation mode saved here comes back further down, on the
                ' success path, and in the Catch block when an exception occurs.
                oApp.ScreenUpdating = False
                oApp.Interactive = False
                oApp.DisplayAlerts = False

                ' Preview Column (If Not None)
                If (PrvScl.Text <> "None") Then

                    ' Activate First Cell So We Start At
                    ' Row = Selected Row And Column = Selected Column + I
                    oApp.Cells(x, y + i).Activate()

                    ' Make Sure Wrap Text Is Turned Off
                    ' And Pilot The Column For Text
                    oApp.ActiveCell.WrapText = False
                    ' -4108 is xlCenter; headings are centered.
                    oApp.ActiveCell.HorizontalAlignment = -4108
                    ' "@" is Excel's Text format, so values are kept as written rather than
                    ' converted to numbers or dates.
                    oApp.ActiveCell.NumberFormat = "@"

                    ' Put In Our Heading Text
                    oApp.ActiveCell.Font.Bold = True
                    oApp.ActiveCell.Value = "Preview"
                    oApp.ActiveCell.ColumnWidth = 18

                    ' Bump The I Variable To The Next Column
                    i = i + 1

                End If

                ' File Name Column (If Checked)
                If (IncFil.Checked) Then

                    ' Activate First Cell So We Start At
                    ' Row = Selected Row And Column = Selected Column + I
                    oApp.Cells(x, y + i).Activate()

                    ' Make Sure Wrap Text Is Turned Off
                    ' And Pilot The Column For Text
                    oApp.ActiveCell.WrapText = False
                    oApp.ActiveCell.HorizontalAlignment = -4108
                    oApp.ActiveCell.NumberFormat = "@"

                    ' Put In Our Heading Text
                    oApp.ActiveCell.Font.Bold = True
                    oApp.ActiveCell.Value = "File Name"
                    oApp.ActiveCell.ColumnWidth = 32

                    ' Bump The I Variable To The Next Column
                    i = i + 1

                End If

                ' Version Column (If Checked)
                If (IncVer.Checked) Then

                    ' Activate First Cell So We Start At
                    ' Row = Selected Row And Column = Selected Column + I
                    oApp.Cells(x, y + i).Activate()

                    ' Make Sure Wrap Text Is Turned Off
                    ' And Pilot The Column For Text
                    oApp.ActiveCell.WrapText = False
                    oApp.ActiveCell.HorizontalAlignment = -4108
                    oApp.ActiveCell.NumberFormat = "@"

                    ' Put In Our Heading Text
                    oApp.ActiveCell.Font.Bold = True
                    oApp.ActiveCell.Value = "Version"
                    oApp.ActiveCell.ColumnWidth = 7

                    ' Bump The I Variable To The Next Column
                    i = i + 1

                End If

                ' File Size Column (If Checked)
                If (IncSiz.Checked) Then

                    ' Activate First Cell So We Start At
                    ' Row = Selected Row And Column = Selected Column + I
                    oApp.Cells(x, y + i).Activate()

                    ' Make Sure Wrap Text Is Turned Off
                    ' And Pilot The Column For Text
                    oApp.ActiveCell.WrapText = False
                    oApp.ActiveCell.HorizontalAlignment = -4108
                    oApp.ActiveCell.NumberFormat = "@"

                    ' Put In Our Heading Text
                    oApp.ActiveCell.Font.Bold = True
                    oApp.ActiveCell.Value = "File Size"
                    oApp.ActiveCell.ColumnWidth = 9

                    ' Bump The I Variable To The Next Column
                    i = i + 1

                End If

                ' Date/Time Column (If Checked)
                If (IncDat.Checked) Then

                    ' Activate First Cell So We Start At
                    ' Row = Selected Row And Column = Selected Column + I
                    oApp.Cells(x, y + i).Activate()

                    ' Make Sure Wrap Text Is Turned Off
                    ' And Pilot The Column For Text
                    oApp.ActiveCell.WrapText = False
                    oApp.ActiveCell.HorizontalAlignment = -4108
                    oApp.ActiveCell.NumberFormat = "@"

                    ' Put In Our Heading Text
                    oApp.ActiveCell.Font.Bold = True
                    oApp.ActiveCell.Value = "Date/Time"
                    oApp.ActiveCell.ColumnWidth = 12

                    ' Bump The I Variable To The Next Column
                    i = i + 1

                End If

                ' Bump Down Past The Header...
                j = j + 1

                ' Setup And Start The Progress Box
                ProgressInit(ActEdt(), "Processing: ", Cnt)
                Prg = True

                ' Write All The Rows To The Excel Sheet
                Dim k As Integer, Nam As String, Dir As String, Fil As String
                ' Each row visits the columns in the same order and under the same checks as the
                ' headings above, so values land under their headings. A change to one block needs
                ' the same change in the other.
                For k = 0 To (Cnt - 1)

                    ' Reset The I Variable
                    i = 0

                    ' Get The Directory And File Name
                    Dir = CStr(PrcGrd.Item(1, k).Value)
                    ' The full path is rebuilt from the folder and name: "C:\Dwg" and "A.dwg" give
                    ' "C:\Dwg\A.dwg".
                    Nam = CStr(PrcGrd.Item(0, k).Value)
                    Fil = Dir & "\" & Nam

                    ' Preview Column (If Not None)
                    If (PrvScl.Text <> "None") Then

                        ' Get The Scale
                        Dim Scl As Single = CSng(PrvScl.Text)

                        ' Activate First Cell So We Start At
                        '   Row = Selected Row + J And Column = Selected Column + I
                        oApp.Cells(x + j, y + i).Activate()

                        Dim Wth As Short, Hit As Short
                        Dim Fln As String = System.IO.Path.GetTempPath() & "tempfile.png"

                        ' Get The Image And Draw To Image And Insert The Image
                        Using Bmp As System.Drawing.Bitmap = DwgThumbImage(Fil)
                            ' A drawing with no thumbnail leaves its preview cell empty and its
                            ' row height unchanged, but the column is still skipped so later
                            ' values stay aligned.
                            If Not (Bmp Is Nothing) Then
                                ' Both sides are multiplied by the chosen scale: a 180x130
                                ' thumbnail at "0.5" gives a 90x65 bitmap.
                                Using BmpScl As New System.Drawing.Bitmap(CInt(CSng(Bmp.Width * Scl)),
                                                                          CInt(CSng(Bmp.Height * Scl)))
                                    Using BmpGrf As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(BmpScl)
                                        BmpGrf.InterpolationMode =
                                            System.Drawing.Drawing2D.InterpolationMode.HighQualityBilinear
                                        BmpGrf.DrawImage(Bmp, New System.Drawing.Rectangle(0, 0, BmpScl.Width, BmpScl.Height),
                                                         0, 0, Bmp.Width, Bmp.Height, System.Drawing.GraphicsUnit.Pixel)
                                    End Using
                                    Wth = CShort(BmpScl.Width)
                                    Hit = CShort(BmpScl.Height)
                                    ' The saved PNG feeds AddPicture below, which embeds a copy
                                    ' (LinkToFile False, SaveWithDocument True), so the one temp
                                    ' file is reused for every row. The picture is sized at 0.75
                                    ' points per pixel (72/96): a 90x65 px thumbnail becomes
                                    ' 67.5x48.75 pt. It sits 2 points below the cell top, and the
                                    ' row height becomes 0.9 of the pixel height (58.5 for 65 px).
                                    BmpScl.Save(Fln, System.Drawing.Imaging.ImageFormat.Png)
                                End Using

                                ' Add The Image To The Spreadsheet
                                oApp.ActiveSheet.Shapes.AddPicture(Fln, False, True,
                                    oApp.ActiveCell.Left + (oApp.ActiveCell.Width / 2) - (Wth * 0.75 / 2),
                                    oApp.ActiveCell.Top + 2, (Wth * 0.75), (Hit * 0.75))

                                ' Size The Row To Fit The Image
                                oApp.ActiveCell.RowHeight = Hit * 0.9

                            End If
                        End Using

                        ' Bump The I Variable To The Next Column
                        i = i + 1

                    End If

                    ' File Name Column (If Checked)
                    If (IncFil.Checked) Then

                        ' Activate First Cell so We Start At
                        '   Row = Selected Row + J and Column = Selected Column + I
                        oApp.Cells(x + j, y + i).Activate()

                        ' Align The Cell And Format It As Text
                        oApp.ActiveCell.HorizontalAlignment = -4131
                        ' -4131 is xlLeft.
                        oApp.ActiveCell.NumberFormat = "@"
                        oApp.ActiveCell.Value = Fil

                        ' Bump The I Variable To The Next Column
                        i = i + 1

                    End If

                    ' Version Column (If Checked)
                    If (IncVer.Checked) Then

                        ' Activate First Cell so We Start At
                        '   Row = Selected Row + J and Column = Selected Column + I
                        oApp.Cells(x + j, y + i).Activate()

                        ' Align The Cell And Format It As Text
                        oApp.ActiveCell.HorizontalAlignment = -4152
                        ' -4152 is xlRight.
                        oApp.ActiveCell.NumberFormat = "@"
                        oApp.ActiveCell.Value = DwgVersStr(Fil)

                        ' Bump The I Variable To The Next Column
                        i = i + 1

                    End If

                    ' File Size Column (If Checked)
                    If (IncSiz.Checked) Then

                        ' Activate First Cell so We Start At
                        '   Row = Selected Row + J and Column = Selected Column + I
                        oApp.Cells(x + j, y + i).Activate()

                        ' Align The Cell And Format It As Text
                        oApp.ActiveCell.HorizontalAlignment = -4152
                        oApp.ActiveCell.NumberFormat = "@"
                        ' FileLen / 1024 is a Double that the format rounds to whole KB with group
                        ' separators: 1536000 bytes gives "1,500KB". A file under 512 bytes rounds
                        ' to 0, which "#" prints as nothing, leaving just "KB".
                        oApp.ActiveCell.Value = Format(FileLen(Fil) / 1024, "###,###,###") & "KB"

                        ' Bump The I Variable To The Next Column
                        i = i + 1

                    End If

                    ' Date/Time Column (If Checked)
                    If (IncDat.Checked) Then

                        ' Activate First Cell so We Start At
                        '   Row = Selected Row + J and Column = Selected Column + I
                        oApp.Cells(x + j, y + i).Activate()

                        ' Align The Cell And Format It As Text
                        oApp.ActiveCell.HorizontalAlignment = -4131
                        oApp.ActiveCell.NumberFormat = "@"
                        ' Written as text in the current culture's date and time format, so Excel
                        ' does not treat it as a date value.
                        oApp.ActiveCell.Value = System.IO.File.GetLastWriteTime(Fil).ToString

                        ' Bump The I Variable To The Next Column
                        i = i + 1

                    End If

                    ' Bump The Progress And Bump Down The Rows
                    ProgressBump(ActEdt())
                    ' j advances once per drawing, so grid row k goes to sheet row x + k + 1.
                    j = j + 1

                Next

                ProgressStop(ActEdt())

                ' Unselect The Last Cell
                oApp.Cells(x + j, 1).Activate()

                ' Set Our Changes Back To Visible
                oApp.DisplayAlerts = True
                oApp.Interactive = True
                oApp.Calculation = Cal
                oApp.ScreenUpdating = True

            Catch ex As Exception
                EchoString(ActEdt(), ex.ToString, True)
                If (Prg) Then ProgressStop(ActEdt())
                If Not (oApp Is Nothing) Then
                    oApp.DisplayAlerts = True
                    oApp.Interactive = True
                    If Cal IsNot Nothing Then oApp.Calculation = Cal
                    oApp.ScreenUpdating = True
                End If
            Finally
                ' Discard The Object
                ExcelStop(oApp)
            End Try

            ' Bye Bye...
            Close()

        Else
            ' Nothing To Do...
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    ' **** SUBROUTINE ****
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Cancel.Click

        Close()
    End Sub

    ' **** SUBROUTINE ****
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
        Handles Me.FormClosing

        ' Runs on every close (OK, Cancel, Escape or the window box). The keys must match those
        ' read in MainForm_Load.
        RegPutValue("XL2CAD", "DwgCatalog", "IncDat", IncDat.Checked)
        RegPutValue("XL2CAD", "DwgCatalog", "IncFil", IncFil.Checked)
        RegPutValue("XL2CAD", "DwgCatalog", "IncSiz", IncSiz.Checked)
        RegPutValue("XL2CAD", "DwgCatalog", "IncVer", IncVer.Checked)
        RegPutValue("XL2CAD", "DwgCatalog", "PrvScl", PrvScl.Text)

        ' Bye Bye...
    End Sub

    ' **** SUBROUTINE ****
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles Me.KeyDown

        ' Handle <ESC> To Quit
        If (e.KeyCode = Keys.Escape) Then
            ' Reaches here only because KeyPreview is set in MainForm_Load; otherwise the focused
            ' control would take the key.
            Close()
        End If

    End Sub

    ' **** SUBROUTINE ****
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Me.Load

        ' Go Dark If Need Be...
        If DarkTheme(ActEdt()) Then SetDark(Me)

        ' Set The Controls
        IncDat.Checked = CBool(RegGetValue("XL2CAD", "DwgCatalog", "IncDat", True))
        ' Defaults of all columns on and preview "None" apply when nothing is stored.
        IncFil.Checked = CBool(RegGetValue("XL2CAD", "DwgCatalog", "IncFil", True))
        IncSiz.Checked = CBool(RegGetValue("XL2CAD", "DwgCatalog", "IncSiz", True))
        IncVer.Checked = CBool(RegGetValue("XL2CAD", "DwgCatalog", "IncVer", True))
        PrvScl.Text = CStr(RegGetValue("XL2CAD", "DwgCatalog", "PrvScl", "None"))

        ' Preview The Escape Key
        KeyPreview = True

        ' All Done So...
        ' Bye Bye...

    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) _
        Handles Me.VisibleChanged

        If (Visible) Then

            ' Look For A Monitor That Holds The Form...
            Dim Fin As Boolean = False
            For Each Loc As System.Windows.Forms.Screen In
                System.Windows.Forms.Screen.AllScreens()
                ' The whole form must fit in one working area, so a form straddling two monitors
                ' is also recentred.
                If Loc.WorkingArea.Contains(New System.Drawing.Rectangle(Left, Top, Width, Height)) Then
                    Fin = True
                    Exit For
                End If
            Next

            ' If NOT Found On Any Monitor Then Center It...
            If Not (Fin) Then CenterToParent()

        End If

    End Sub

    ' **** SUBROUTINE ****
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ShoHlp.Click

        ShowHelp(ActEdt(), "SecDwgCatalog")
    End Sub

    ' **** SUBROUTINE ****
    Private Sub ThrOpn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TbrOpn.Click

        ' Pick The Drawings
        Dim OpnDlg As New System.Windows.Forms.OpenFileDialog

        OpnDlg.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
        OpnDlg.Title = "Add Files"
        OpnDlg.Multiselect = True

        If (OpnDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then

            Dim Fil As String, Pth As String
            For Each Loc As String In OpnDlg.FileNames
                Pth = System.IO.Path.GetDirectoryName(Loc)
                Fil = System.IO.Path.GetFileName(Loc)
                ' Duplicates are kept; picking the same file twice gives two catalog rows.
                PrcGrd.Rows.Add(Fil, Pth)
            Next Loc

        End If

    End Sub

    ' **** SUBROUTINE ****
    Private Sub TbrNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles TbrNew.Click

        ' Clear The Selection
        PrcGrd.Rows.Clear()

    End Sub

    ' **** FUNCTION ****
    Private Function ExcelStart() As Object

        ' Initialize
        ExcelStart = Nothing
        ' GetObject with no path attaches to a running Excel. If none is running it throws, and a
        ' new visible instance with a fresh workbook is started so the writes have an active
        ' sheet.
        Try
            ' Use The Existing Instance OF Excel
            ExcelStart = GetObject(, "Excel.Application")
        Catch ex As Exception
            ' Create A New Instance Of Excel
            ExcelStart = CreateObject("Excel.Application")
            ExcelStart.Application.Visible = True
            ExcelStart.Workbooks.Add()
        End Try
    End Function

    ' **** SUBROUTINE ****
    Private Sub ExcelStop(ByVal RelObj As Object)

        ' Nothing To Release
        If (RelObj Is Nothing) Then Exit Sub

        ' Release The Object
        RelObj.UserControl = True
        ' UserControl = True keeps Excel open for the user once this last reference is released.
        Marshal.ReleaseComObject(RelObj)
        Marshal.FinalReleaseComObject(RelObj)
        RelObj = Nothing

        ' Try To Free As Much As Possible
        System.GC.Collect()
        ' The collect, wait, collect sequence lets finalizers of COM wrappers run and then frees
        ' what they held.
        System.GC.WaitForPendingFinalizers()
        System.GC.Collect()
        DoEvents()

        ' And Finished
    End Sub


End Class
