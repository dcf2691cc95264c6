Imports ClosedXML.Excel

''' <summary>
''' Drawing data to Excel and back (TBC, TBE/TBH/TBR, TBL, TBP, TLI, TRP/TPE/TSE, TAE, TXA/TXL), through
''' the host stand-in with the EXCEL stand-in running under the test's HOME.
''' </summary>
Public Class JobsExcelDataTests

    Private Const DirectMode As String = "XL2CADDE|!check AccDir 1|!check UpdOpn 0|!check AnnUpd 0|!check PrpUpd 0|!click OK"

    ' Drawing text from lines joined by "|".
    Private Shared Function Dwg(lines As String) As String
        Return "STANDIN-DRAWING 1" & vbLf & lines.Replace("|", vbLf) & vbLf
    End Function

    ' Blocks DOOR (commented) and WIN, two DOOR inserts and one WIN insert.
    Private Shared ReadOnly Doors As String = Dwg("OBJECT BlockTableRecord 30|  Name = DOOR|  Comments = Front door|END|" &
        "OBJECT Line owner=30|  StartPoint = 0,0,0|  EndPoint = 1,0,0|END|OBJECT BlockTableRecord 40|  Name = WIN|END|" &
        "OBJECT Circle owner=40|  Center = 0,0,0|  Radius = 1|END|" &
        "OBJECT BlockReference 200|  Name = DOOR|END|OBJECT BlockReference 201|  Name = DOOR|  Position = 10,0,0|END|" &
        "OBJECT BlockReference 202|  Name = WIN|  Position = 20,0,0|END")

    ' Block TAG with tags NUM and DESC; insert 300 below insert 301.
    Private Shared ReadOnly Tags As String = Dwg("OBJECT BlockTableRecord 30|  Name = TAG|END|" &
        "OBJECT AttributeDefinition owner=30|  Tag = NUM|END|OBJECT AttributeDefinition owner=30|  Tag = DESC|  Position = 0,-3,0|END|" &
        "OBJECT BlockReference 300|  Name = TAG|END|OBJECT AttributeReference owner=300|  Tag = NUM|  TextString = 2|END|" &
        "OBJECT AttributeReference owner=300|  Tag = DESC|  TextString = Lower|END|" &
        "OBJECT BlockReference 301|  Name = TAG|  Position = 0,10,0|END|OBJECT AttributeReference owner=301|  Tag = NUM|  TextString = 1|END|" &
        "OBJECT AttributeReference owner=301|  Tag = DESC|  TextString = Upper|END")

    ' A workbook "book.xlsx" whose Sheet1 holds the rows (cells split at "|"); a cell "text{note}" gets that comment.
    Private Shared Function Book(h As Harness, ParamArray rows As String()) As String
        Dim file As String = Path.Combine(h.Work, "book.xlsx")
        Using wb As New XLWorkbook
            Dim ws As IXLWorksheet = wb.AddWorksheet("Sheet1")
            For r As Integer = 0 To rows.Length - 1
                Dim cells As String() = rows(r).Split("|"c)
                For c As Integer = 0 To cells.Length - 1
                    Dim t As String = cells(c), at As Integer = t.IndexOf("{")
                    If at >= 0 Then ws.Cell(r + 1, c + 1).Comment.AddText(t.Substring(at + 1).TrimEnd("}"c)) : t = t.Substring(0, at)
                    ws.Cell(r + 1, c + 1).SetValue(t)
                Next
            Next
            wb.SaveAs(file)
        End Using
        Return file
    End Function

    ' Runs the host on the drawing with the lines (a line holding "|" is several lines).
    Private Shared Function Host(h As Harness, dwg As String, ParamArray lines As String()) As String
        Return h.RunHost(dwg, String.Join("|", lines).Split("|"c))
    End Function

    ' Texts of n cells of the active sheet from (r, c), joined by " | ".
    Private Shared Function Row(xl As Object, r As Integer, c As Integer, n As Integer) As String
        Dim l As New List(Of String)
        For i As Integer = 0 To n - 1
            l.Add(CStr(xl.ActiveSheet.Cells(r, c + i).Text))
        Next
        Return String.Join(" | ", l)
    End Function

    ' The EXCEL a program started under this HOME (not the one given); waits for it.
    Private Shared Function OtherExcel(h As Harness, Optional known As System.Diagnostics.Process = Nothing) As Object
        For i As Integer = 1 To 150
            For Each p As System.Diagnostics.Process In System.Diagnostics.Process.GetProcessesByName("EXCEL")
                If known IsNot Nothing AndAlso p.Id = known.Id Then Continue For
                Try
                    If File.ReadAllText("/proc/" & p.Id & "/environ").Contains("HOME=" & h.Home & ChrW(0)) Then Return Harness.ExcelApp(p)
                Catch
                End Try
            Next
            Threading.Thread.Sleep(200)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub LayerReportActiveXWritesSortedLayersAtSelection()
        Dim h As New Harness
        Dim a As String = h.WriteFile("a.dwg", Dwg("OBJECT LayerTableRecord|  Name = Walls|  Color = 1|  IsFrozen = True|  Description = outer walls|END|" &
                                                   "OBJECT LayerTableRecord|  Name = Doors|  IsOff = True|END|OBJECT Line|  Layer = Walls|  EndPoint = 1,0,0|END"))
        Dim p = h.StartExcel(Book(h, "x"), "Sheet1!B2")
        Try
            Host(h, a, "XL2CADTRP", "QUIT")
            Dim xl As Object = Harness.ExcelApp(p)
            Assert.Equal("Status | Name | On | Freeze | Lock | Color", Row(xl, 2, 2, 6))
            Assert.Equal("0 | Doors | Walls", Row(xl, 3, 3, 1) & " | " & Row(xl, 4, 3, 1) & " | " & Row(xl, 5, 3, 1))
            Assert.Equal("False | Doors | False | False", Row(xl, 4, 2, 4))
            Assert.Equal("True | Walls | True | True | False | 1 | Continuous | Default | 0 | Normal | True | False | outer walls", Row(xl, 5, 2, 13))
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub LayerReportDirectWritesWorkbookNamedAfterDrawingAndOpensIt()
        Dim h As New Harness
        Dim a As String = h.WriteFile("a.dwg", Dwg("OBJECT LayerTableRecord|  Name = Walls|  Description = outer|END"))
        Dim xlsx As String = Path.Combine(h.Work, "a (Layers).xlsx")
        Try
            Dim output As String = Host(h, a, DirectMode, "XL2CADTRP", "!dump", "!file " & xlsx, "QUIT")
            Assert.Contains("a (Layers).xlsx", output)
            Using wb As New XLWorkbook(xlsx)
                Dim ws = wb.Worksheet("Layers")
                Assert.Equal("Description", ws.Cell(1, 13).GetString)
                Assert.Equal("Walls", ws.Cell(3, 2).GetString)
                Assert.Equal("outer", ws.Cell(3, 13).GetString)
            End Using
            ' The shell hands the workbook to Excel.
            Assert.Equal(xlsx, CStr(OtherExcel(h).ActiveWorkbook.FullName))
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub PointExportWritesVerticesOfSelectedObjects()
        Dim h As New Harness
        Dim a As String = h.WriteFile("a.dwg", Dwg("OBJECT Polyline 110|  Vertex = 1,2|  Vertex = 5,2|  Vertex = 5,7|END|OBJECT Line 111|  EndPoint = 9,9,0|END"))
        Dim p = h.StartExcel(Book(h, "x"), "Sheet1!A1")
        Try
            Host(h, a, "XL2CADTPE", "110", "QUIT")
            Dim xl As Object = Harness.ExcelApp(p)
            Assert.Equal("Vertex | XCoord | YCoord | ZCoord | ObjectId", Row(xl, 1, 1, 5))
            Assert.Equal("1 | 1 | 2 | 0 | 272", Row(xl, 2, 1, 5))
            Assert.Equal("3 | 5 | 7 | 0 | 272", Row(xl, 4, 1, 5))
            Assert.Equal("", Row(xl, 5, 1, 1))
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub SolidExportDirectWritesMassProperties()
        Dim h As New Harness
        Dim a As String = h.WriteFile("a.dwg", Dwg("OBJECT Solid3d 120|  Center = 10,0,0|  Size = 2,3,4|END|OBJECT Line 121|  EndPoint = 9,9,0|END"))
        Dim xlsx As String = Path.Combine(h.Work, "a (Solids).xlsx")
        Try
            Host(h, a, DirectMode, "XL2CADTSE", "ALL", "!file " & xlsx, "QUIT")
            Using wb As New XLWorkbook(xlsx)
                Dim ws = wb.Worksheet("Solids")
                Assert.Equal("288", ws.Cell(2, 1).GetString)
                Assert.Equal(52.0, ws.Cell(2, 3).GetDouble)
                Assert.Equal("10.000,0.000,0.000", ws.Cell(2, 4).GetString)
                Assert.Equal(24.0, ws.Cell(2, 10).GetDouble)
                Assert.True(ws.Cell(3, 1).IsEmpty)
            End Using
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub AnnoExportPutsTextGridIntoSheetNamedAfterDrawing()
        Dim h As New Harness
        ' Left-aligned texts of different lengths, the last one turned 90 degrees.
        Dim a As String = h.WriteFile("plan.dwg", Dwg("OBJECT DBText|  TextString = Item|  Position = 0,10,0|  Height = 2|END|" &
            "OBJECT DBText|  TextString = Qty|  Position = 20,10,0|  Height = 2|END|OBJECT DBText|  TextString = Bolt M8|  Position = 0,5,0|  Height = 2|END|" &
            "OBJECT DBText|  TextString = 42|  Position = 20,5,0|  Height = 2|END|OBJECT DBText|  TextString = Washer|  Position = 0,0,0|  Height = 2|END|" &
            "OBJECT DBText|  TextString = 7|  Position = 22,0,0|  Height = 2|  Rotation = 1.5707963267949|END"))
        Try
            ' ActiveX: a new Excel gets the sheet.
            Host(h, a, "XL2CADTAE", "Freetext", "ALL", "QUIT")
            Dim xl As Object = OtherExcel(h)
            Assert.Equal("plan", CStr(xl.ActiveSheet.Name))
            Assert.Equal("Item | Qty", Row(xl, 1, 1, 2))
            Assert.Equal("Bolt M8 | 42", Row(xl, 2, 1, 2))
            Assert.Equal("Washer | 7", Row(xl, 3, 1, 2))
            h.StopExcel()
            ' Direct: a workbook; the method answered last is the default now.
            Dim xlsx As String = Path.Combine(h.Work, "plan.xlsx")
            Host(h, a, DirectMode, "XL2CADTAE", "", "ALL", "!file " & xlsx, "QUIT")
            Using wb As New XLWorkbook(xlsx)
                Assert.Equal("Bolt M8", wb.Worksheet("Sheet1").Cell(2, 1).GetString)
                Assert.Equal("42", wb.Worksheet("Sheet1").Cell(2, 2).GetString)
            End Using
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub BlockCountWritesCountsOfSelectedInsertsDownFromSelection()
        Dim h As New Harness
        Dim a As String = h.WriteFile("a.dwg", Doors)
        Dim p = h.StartExcel(Book(h, "x"), "Sheet1!C3")
        Try
            Dim output As String = Host(h, a, "XL2CADTBC", "!click ObjSel", "200 201 202", "!check CntNam 1", "!dump", "!click Accept", "QUIT")
            Assert.Contains("(3) Objects Selected", output)
            Dim xl As Object = Harness.ExcelApp(p)
            Assert.Equal("2 | DOOR", Row(xl, 3, 3, 2))
            Assert.Equal("1 | WIN", Row(xl, 4, 3, 2))
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub AttributeExportWritesRowsTopDownWithHandleComments()
        Dim h As New Harness
        Dim a As String = h.WriteFile("a.dwg", Tags)
        Dim p = h.StartExcel(Book(h, "x"), "Sheet1!B2")
        Try
            Host(h, a, "XL2CADTBE", "300 301", "Yes", "QUIT")
            Dim xl As Object = Harness.ExcelApp(p)
            ' A second export over the same cells replaces the comments of the first.
            xl.ActiveSheet.Range("B2").Select()
            Assert.DoesNotContain("Excel Does Not Appear Ready", Host(h, a, "XL2CADTBE", "300 301", "Yes", "QUIT"))
            Assert.Equal("TAG", CStr(xl.ActiveSheet.Name))
            Assert.Equal("NUM | DESC", Row(xl, 2, 2, 2))
            Assert.Equal("1 | Upper", Row(xl, 3, 2, 2))
            Assert.Equal("2 | Lower", Row(xl, 4, 2, 2))
            Assert.Equal("301¦DESC", CStr(xl.ActiveSheet.Cells(3, 3).Comment.Text))
            Assert.Equal("300¦NUM", CStr(xl.ActiveSheet.Cells(4, 2).Comment.Text))
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub AttributeExportWithoutExcelSaysExcelIsNotReady()
        Dim h As New Harness
        Dim output As String = Host(h, h.WriteFile("a.dwg", Tags), "XL2CADTBE", "300 301", "Yes", "QUIT")
        Assert.Contains("Excel Does Not Appear Ready", output)
    End Sub

    <Fact>
    Public Sub AttributeExportRefusesInsertsOfTwoBlocks()
        Dim h As New Harness
        Dim output As String = Host(h, h.WriteFile("a.dwg", Doors), "XL2CADTBE", "ALL", "No", "!click OK", "QUIT")
        Assert.Contains("Select inserts of only one block type!", output)
    End Sub

    <Fact>
    Public Sub AttributeHighlightNamesTheInsertOfTheActiveCellsComment()
        Dim h As New Harness
        h.StartExcel(Book(h, "1{301¦NUM}"), "Sheet1!A1")
        Try
            Dim output As String = Host(h, h.WriteFile("a.dwg", Tags), "XL2CADTBH", "x", "QUIT")
            Assert.Contains("Object (301) Highlighted ... Press Any Key", output)
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub AttributeRecallWritesCellTextIntoCommentedAttributes()
        Dim h As New Harness
        Dim a As String = h.WriteFile("a.dwg", Tags)
        h.StartExcel(Book(h, "Top{301¦DESC}", "7{300¦NUM}", "plain"), "Sheet1!A1:A3")
        Try
            Host(h, a, "XL2CADTBR", "QSAVE", "QUIT")
            Dim saved As String = File.ReadAllText(a)
            Assert.Contains("TextString = Top", saved)
            Assert.Contains("TextString = 7", saved)
            Assert.DoesNotContain("TextString = Upper", saved)
            Assert.Contains("TextString = Lower", saved)
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub BlockListWritesPreviewNameAndCommentOfEveryBlock()
        Dim h As New Harness
        Dim p = h.StartExcel(Book(h, "x"), "Sheet1!B2")
        Try
            Host(h, h.WriteFile("a.dwg", Doors), "XL2CADTBL", "QUIT")
            Dim xl As Object = Harness.ExcelApp(p)
            Assert.Equal("Preview | Name | Comment", Row(xl, 2, 2, 3))
            Assert.Equal("DOOR | Front door", Row(xl, 3, 3, 2))
            Assert.Equal("WIN | ", Row(xl, 4, 3, 2))
            Assert.Equal(2, CInt(xl.ActiveSheet.Shapes.Count))
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub BlockPlaceInsertsOneBlockPerRowWithAttributesByHeader()
        Dim h As New Harness
        Dim a As String = h.WriteFile("a.dwg", Tags)
        h.StartExcel(Book(h, "Block|XCoord|YCoord|Layer|NUM|DESC", "TAG|5|6|Pipes|7|Valve", "TAG|8|9|Pipes|8|Tap"), "Sheet1!A1:F3")
        Try
            Dim output As String = Host(h, a, "XL2CADTBP", "!dump", "!set BlkNam [Block]", "!set BlkScl 2", "!set BlkRot 90", "!set BlkCol red", "!click Accept", "QSAVE", "QUIT")
            Dim saved As String = File.ReadAllText(a)
            Assert.Contains("Color = 1" & vbLf & "  Position = 5,6,0", saved)
            Assert.Contains("Position = 8,9,0", saved)
            Assert.Contains("TextString = Valve", saved)
            Assert.Contains("TextString = Tap", saved)
            Assert.Contains("Layer = Pipes", saved)
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub LayerImportCreatesLayersFromRowsAndRefusesWithoutExcel()
        Dim h As New Harness
        Dim a As String = h.WriteFile("a.dwg", Dwg("OBJECT LayerTableRecord|  Name = Pipes|  Color = 3|END"))
        Dim refused As String = Host(h, a, "XL2CADTLI", "!click OK", "!close", "QUIT")
        Assert.Contains("Microsoft Excel file does not appear to be running.", refused)
        h.StartExcel(Book(h, "Name|On|Freeze|Lock|Color|Description", "Pipes|Y|N|L|red|water", "Cables|N|F|N|0,0,255|power", "Gas|Y|N|L||gas"), "Sheet1!A1:F4")
        Try
            Dim output As String = Host(h, a, "XL2CADTLI", "!dump", "!click Accept", "QSAVE", "QUIT")
            Dim saved As String = File.ReadAllText(a)
            Assert.Contains("Name = Cables", saved)
            Assert.Contains("Description = water", saved)
            Assert.Contains("Description = power", saved)
            ' A blank colour cell leaves the new layer's colour as it was.
            Assert.Contains("Name = Gas" & vbLf & "  Color = 7", saved)
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub SessionAuditEndsUntitledExcelsAndListCloses()
        Dim h As New Harness
        Dim shown = h.StartExcel(Book(h, "x"), "Sheet1!A1")
        Dim psi = h.StartInfo(Path.Combine(Harness.OutDir, "excel", "Excel.exe"), "/automation")
        psi.FileName = Path.Combine(Harness.OutDir, "excel", "EXCEL")
        psi.RedirectStandardInput = False : psi.RedirectStandardOutput = False : psi.RedirectStandardError = False
        Dim hidden = System.Diagnostics.Process.Start(psi)
        ExcelClient.ExcelConnector.Connect(hidden.Id, 60000)
        Try
            Dim output As String = Host(h, h.WriteFile("a.dwg", Dwg("")), "XL2CADTXA", "XL2CADTXL", "!dump", "!select ItmBox 0", "!click OK", "QUIT")
            Assert.Contains("DS> Terminated (1) Untitled Excel Sessions", output)
            Assert.True(hidden.WaitForExit(10000))
            Assert.Contains("item 0 {" & shown.Id & "} book.xlsx - Excel", output)
            Assert.True(shown.WaitForExit(10000))
        Finally
            h.StopExcel()
        End Try
    End Sub
End Class
