Imports ClosedXML.Excel

''' <summary>
''' Batch jobs on drawings on disk (TBA, TBS, TDC, TTE, TFR), through the host stand-in and their dialogs.
''' </summary>
Public Class JobsBatchTests

    ' Block DOOR with tags WIDTH and MAT; two inserts, the second without MAT.
    Private Const DoorDwg As String = "STANDIN-DRAWING 1
Version = AC1032
OBJECT BlockTableRecord 20
  Name = DOOR
END
OBJECT AttributeDefinition 21 owner=20
  Tag = WIDTH
  Height = 1
END
OBJECT AttributeDefinition 22 owner=20
  Tag = MAT
  Height = 1
END
OBJECT BlockReference 30
  Name = DOOR
  Position = 10,20,0
END
OBJECT AttributeReference 31 owner=30
  Tag = WIDTH
  TextString = 900
  Height = 1
END
OBJECT AttributeReference 32 owner=30
  Tag = MAT
  TextString = Oak
  Height = 1
END
OBJECT BlockReference 33
  Name = DOOR
  Position = 5,6,1
END
OBJECT AttributeReference 34 owner=33
  Tag = WIDTH
  TextString = 800
  Height = 1
END
"

    Private Shared Function Text(wks As IXLWorksheet, row As Integer, col As Integer) As String
        Return wks.Cell(row, col).GetString()
    End Function

    <Fact>
    Public Sub BulkAttributeExportWritesOneSheetPerBlockAndSkipsLockedReadOnlyAndNewer()
        Dim h As New Harness
        Dim a As String = h.WriteFile("a.dwg", DoorDwg)
        Dim b As String = h.WriteFile("b.dwg", DoorDwg)
        h.WriteFile("b.dwl", "")
        Dim c As String = h.WriteFile("c.dwg", DoorDwg)
        File.SetAttributes(c, FileAttributes.ReadOnly)
        Dim d As String = h.WriteFile("d.dwg", DoorDwg.Replace("AC1032", "AC1040"))
        Dim lst As String = h.WriteFile("list.txt", String.Join(vbLf, {a, b, c, d, Path.Combine(h.Work, "missing.dwg")}))
        ' A stale export is kept as a backup.
        h.WriteFile("a (Attrib).xlsx", "old")

        Dim output As String = h.RunHost(Nothing, "XL2CADTBA", "!click AddLst", "!file " & lst, "!dump", "!click OK", "QUIT")
        Assert.Contains("row 4 " & Path.Combine(h.Work, "missing.dwg"), output)

        Using wb As New XLWorkbook(Path.Combine(h.Work, "a (Attrib).xlsx"))
            Dim ws As IXLWorksheet = wb.Worksheet("DOOR")
            Assert.Equal(1, wb.Worksheets.Count)
            Assert.Equal({"XCOORD", "YCOORD", "ZCOORD", "WIDTH", "MAT"}, Enumerable.Range(1, 5).Select(Function(i) Text(ws, 1, i)).ToArray)
            Assert.Equal({"10", "20", "0", "900", "Oak"}, Enumerable.Range(1, 5).Select(Function(i) Text(ws, 2, i)).ToArray)
            Assert.Equal({"5", "6", "1", "800", ""}, Enumerable.Range(1, 5).Select(Function(i) Text(ws, 3, i)).ToArray)
        End Using
        Assert.Equal("old", File.ReadAllText(Path.Combine(h.Work, "a (Attrib).xlsx.bak")))
        For Each n In {"b", "c", "d"}
            Assert.False(File.Exists(Path.Combine(h.Work, n & " (Attrib).xlsx")), n)
        Next
    End Sub

    <Fact>
    Public Sub TableExportWritesEveryTableToASheetNamedByItsHandle()
        Dim h As New Harness
        Dim t As String = h.WriteFile("t.dwg", "STANDIN-DRAWING 1
OBJECT Table 40
  RowHeight = 1
  RowHeight = 1
  ColumnWidth = 5
  ColumnWidth = 5
  Cell = Item
  Cell = Qty
  Cell = Bolt
  Cell = M12
END
OBJECT BlockTableRecord 50
  Name = TB
END
OBJECT Table 51 owner=50
  RowHeight = 1
  ColumnWidth = 5
  Cell = Inner
END
")
        Dim n As String = h.WriteFile("n.dwg", "STANDIN-DRAWING 1
OBJECT Line
  EndPoint = 1,1,0
END
")
        h.RunHost(Nothing, "XL2CADTTE", "!click AddFil", "!file " & t, "!click AddFil", "!file " & n, "!click OK", "QUIT")

        Using wb As New XLWorkbook(Path.Combine(h.Work, "t (Tables).xlsx"))
            ' Handles 40 and 51 (hex) name the sheets in decimal; the table inside block TB counts too.
            Dim ws As IXLWorksheet = wb.Worksheet(CStr(&H40))
            Assert.Equal({"Item", "Qty", "Bolt", "M12"}, {Text(ws, 1, 1), Text(ws, 1, 2), Text(ws, 2, 1), Text(ws, 2, 2)})
            Assert.Equal("Inner", Text(wb.Worksheet(CStr(&H51)), 1, 1))
            Assert.Equal(2, wb.Worksheets.Count)
        End Using
        Assert.False(File.Exists(Path.Combine(h.Work, "n (Tables).xlsx")))
    End Sub

    <Fact>
    Public Sub PathReplaceRewritesLinkDataKeepsBackupAndDate()
        Dim h As New Harness
        Dim f As String = h.WriteFile("f.dwg", "STANDIN-DRAWING 1
Version = AC1024
OBJECT DBDictionary 60 key=DSXLTOOL3EXP
END
OBJECT Xrecord 61 owner=60 key=R1
  Data = 301 C:\Data\b.xlsx
  Data = 301 E:\Other\c.xlsx
  Data = 301 C:\DataOld\s.xlsx
END
OBJECT BlockTableRecord 20
  Name = XL2CAD_1
END
OBJECT BlockReference 30
  Name = XL2CAD_1
  XData = 1001 DSTP_XL2CAD
  XData = 1000 c:\data\sub\t.xlsx
END
OBJECT DBText 40
  TextString = linked
  XData = 1001 DSTP_XLIMPORT
  XData = 1000 C:\Data\n.xlsx
END
OBJECT DBText 41
  TextString = other
  XData = 1001 OTHER
  XData = 1000 C:\Data\n.xlsx
END
")
        Dim old As String = File.ReadAllText(f)
        Dim stamp As New Date(2020, 1, 2, 3, 4, 5)
        File.SetLastWriteTime(f, stamp)
        Dim newer As String = h.WriteFile("new.dwg", "STANDIN-DRAWING 1
Version = AC1040
")
        ' A drawing whose links all lie outside the old folder is left as it is.
        Dim other As String = h.WriteFile("g.dwg", "STANDIN-DRAWING 1
Version = AC1024
OBJECT DBDictionary 60 key=DSXLTOOL3EXP
END
OBJECT Xrecord 61 owner=60 key=R1
  Data = 301 E:\Other\c.xlsx
END
")
        Dim untouched As String = File.ReadAllText(other)
        Dim output As String = h.RunHost(Nothing, "XL2CADTFR", "!click AddFiles", "!file " & f, "!click AddFiles", "!file " & newer,
                                         "!click AddFiles", "!file " & other,
                                         "!set PthOld C:\Data", "!set PthNew D:\Share", "!check DwgBak 1", "!check PreDat 1",
                                         "!click StartStop", "!close", "QUIT")
        Assert.Contains("[new.dwg] Incompatible Drawing!", output)

        Dim saved As String = File.ReadAllText(f)
        Assert.Contains("Data = 301 D:\Share\b.xlsx", saved)
        Assert.Contains("Data = 301 E:\Other\c.xlsx", saved)
        Assert.Contains("Data = 301 C:\DataOld\s.xlsx", saved)
        Assert.Contains("XData = 1000 D:\Share\sub\t.xlsx", saved)
        Assert.Contains("XData = 1000 D:\Share\n.xlsx", saved)
        Assert.Contains("XData = 1000 C:\Data\n.xlsx", saved)
        Assert.Contains("Version = AC1032", saved)
        Assert.Equal(old, File.ReadAllText(Path.Combine(h.Work, "f.bak")))
        Assert.Equal(stamp, File.GetLastWriteTime(f))
        Assert.Equal(untouched, File.ReadAllText(other))
        Assert.False(File.Exists(Path.Combine(h.Work, "g.bak")))
    End Sub

    ' An Excel workbook with one sheet, open in the EXCEL stand-in with a cell selected.
    Private Shared Function StartBook(h As Harness, selection As String) As System.Diagnostics.Process
        Dim book As String = Path.Combine(h.Work, "book.xlsx")
        Using wb As New XLWorkbook
            wb.Worksheets.Add("Sheet1")
            wb.SaveAs(book)
        End Using
        Return h.StartExcel(book, selection)
    End Function

    ' Saves what the EXCEL stand-in holds and ends it.
    Private Shared Function SaveBook(h As Harness, excel As System.Diagnostics.Process) As XLWorkbook
        Dim saved As String = Path.Combine(h.Work, "saved.xlsx")
        Try
            Harness.ExcelApp(excel).ActiveWorkbook.SaveAs(saved)
        Finally
            h.StopExcel()
        End Try
        Return New XLWorkbook(saved)
    End Function

    <Fact>
    Public Sub BlockScanAppendsEachInsertToTheSheetOfItsBlock()
        Dim h As New Harness
        Dim a As String = h.WriteFile("a.dwg", DoorDwg)
        Dim w As String = h.WriteFile("w.dwg", "STANDIN-DRAWING 1
OBJECT BlockTableRecord 20
  Name = WIN
END
OBJECT BlockReference 30
  Name = WIN
  Position = 1,2,3
END
OBJECT BlockTableRecord 40
  Name = DOOR
END
OBJECT BlockReference 31
  Name = DOOR
  Position = 7,8,0
END
")
        Dim excel = StartBook(h, "Sheet1!A1")
        h.RunHost(Nothing, "XL2CADTBS", "!click AddFil", "!file " & a, "!click AddFil", "!file " & w, "!click OK", "QUIT")
        Using wb = SaveBook(h, excel)
            Dim door As IXLWorksheet = wb.Worksheet("DOOR")
            Dim row = Function(r As Integer) Enumerable.Range(1, 9).Select(Function(c) Text(door, r, c)).ToArray
            Assert.Equal({"Handle", "Block Name", "X-Value", "Y-Value", "Z-Value", "WIDTH", "MAT", "*DWGNAME*", "*DWGPATH*"}, row(1))
            Assert.Equal({"48", "DOOR", "10", "20", "0", "900", "Oak", "a.dwg", h.Work}, row(2))
            Assert.Equal({"51", "DOOR", "5", "6", "1", "800", "", "a.dwg", h.Work}, row(3))
            ' w.dwg's DOOR comes after its WIN, still below a.dwg's rows.
            Assert.Equal({"49", "DOOR", "7", "8", "0", "", "", "w.dwg", h.Work}, row(4))
            Assert.Equal("31", door.Cell(4, 1).Comment.Text)
            Assert.Equal(w, door.Cell(4, 2).Comment.Text)
            Assert.Equal({"48", "WIN", "1", "2", "3", "w.dwg"}, {1, 2, 3, 4, 5, 6}.Select(Function(c) Text(wb.Worksheet("WIN"), 2, c)).ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub BlockScanRestrictedToTickedBlocks()
        Dim h As New Harness
        Dim a As String = h.WriteFile("a.dwg", DoorDwg.Replace("OBJECT BlockReference 33", "OBJECT BlockTableRecord 50
  Name = WIN
END
OBJECT BlockReference 51
  Name = WIN
  Position = 4,4,0
END
OBJECT BlockReference 33"))
        Dim excel = StartBook(h, "Sheet1!A1")
        Dim output As String = h.RunHost(Nothing, "XL2CADTBS", "!click AddFil", "!file " & a, "!check BlkRes 1", "!click BlkScn",
                                         "!tick ResLst WIN 1", "!dump", "!click OK", "QUIT")
        Assert.Contains("item 0 [ ] DOOR", output)
        Using wb = SaveBook(h, excel)
            Assert.False(wb.Worksheets.Contains("DOOR"))
            Assert.Equal("4", Text(wb.Worksheet("WIN"), 2, 3))
        End Using
    End Sub

    <Fact>
    Public Sub DrawingCatalogWritesPreviewAndFileFactsAtTheSelectionAndKeepsOptions()
        Dim h As New Harness
        Dim a As String = h.WriteFile("a.dwg", DoorDwg)
        Dim b As String = h.WriteFile("b.dwg", "STANDIN-DRAWING 1
Version = AC1024
# " & New String("x"c, 2100) & "
OBJECT Circle
  Radius = 3
END
")
        Dim excel = StartBook(h, "Sheet1!B2")
        Dim output As String = h.RunHost(Nothing, "XL2CADTDC", "!click TbrOpn", "!file " & a, "!click TbrOpn", "!file " & b,
                                         "!select PrvScl 0.5", "!check IncSiz 0", "!click OK", "XL2CADTDC", "!dump", "!close", "QUIT")
        ' The options come back on the next start.
        Assert.Contains("PrvScl ToolStripComboBox ""0.5""", output)
        Assert.Matches("IncSiz ToolStripMenuItem ""File Size""\r?\n", output)
        Using wb = SaveBook(h, excel)
            Dim ws As IXLWorksheet = wb.Worksheet("Sheet1")
            Assert.Equal({"Preview", "File Name", "Version", "Date/Time", ""}, {2, 3, 4, 5, 6}.Select(Function(c) Text(ws, 2, c)).ToArray)
            Assert.Equal({"", "2018"}, {Text(ws, 3, 2), Text(ws, 3, 4)})
            Assert.Equal("2010", Text(ws, 4, 4))
            Assert.Equal(b, Path.GetFullPath(Text(ws, 4, 3).Replace("\", "/")))
            Assert.Equal(File.GetLastWriteTime(b).ToString, Text(ws, 4, 5))
            ' A 64 px thumbnail at half scale: 32 px pictures, rows 0.9 of that high.
            Assert.Equal(2, ws.Pictures.Count)
            Assert.Equal(32, ws.Pictures.First.Width)
            Assert.Equal(28.8, ws.Row(3).Height, 3)
        End Using
    End Sub

End Class
