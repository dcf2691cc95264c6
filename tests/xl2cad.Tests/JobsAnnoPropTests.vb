Imports ClosedXML.Excel

''' <summary>
''' Annotation links (XL2CADTLA, TLU, TLR) and property links (XL2CADTEM, TEU) through the host
''' stand-in and the EXCEL stand-in, and their startup updates (AnnUpd, PrpUpd).
''' </summary>
Public Class JobsAnnoPropTests

    ' Door/Window over "Main Door 90"/42 in A1:B2, A2 named XLTOOL_A and B2 XLTOOL_B.
    Private Shared Function Book(h As Harness) As String
        Dim file As String = Path.Combine(h.Work, "book.xlsx")
        Using wb As New XLWorkbook
            Dim ws As IXLWorksheet = wb.AddWorksheet("Sheet1")
            ws.Cell("A1").Value = "Door" : ws.Cell("B1").Value = "Window"
            ws.Cell("A2").Value = "Main Door 90" : ws.Cell("B2").Value = 42
            wb.NamedRanges.Add("XLTOOL_A", ws.Range("A2"))
            wb.NamedRanges.Add("XLTOOL_B", ws.Range("B2"))
            wb.SaveAs(file)
        End Using
        Return file
    End Function

    Private Shared Function Dwg(ParamArray objs As String()) As String
        Return "STANDIN-DRAWING 1" & vbLf & String.Join(vbLf, objs) & vbLf
    End Function

    ' An object: class and handle, then its fields.
    Private Shared Function Obj(head As String, ParamArray fields As String()) As String
        Return "OBJECT " & head & vbLf & String.Concat(fields.Select(Function(f) "  " & f & vbLf)) & "END"
    End Function

    ' DSTP_XLIMPORT xdata linking to a name of the book, imported long ago.
    Private Shared Function Link(bk As String, name As String) As String()
        Return {"XData = 1001 DSTP_XLIMPORT", "XData = 1000 3.0", "XData = 1000 " & bk, "XData = 1000 Sheet1",
                "XData = 1000 " & name, "XData = 1000 2020-01-01 00:00:00"}
    End Function

    ' Two DOOR inserts, two lines (lengths 5 and 7) and a text (no LENGTH) on layer Walls.
    Private Shared ReadOnly Doors As String() = {
        Obj("BlockTableRecord 200", "Name = DOOR"),
        Obj("BlockReference 210", "Name = DOOR", "Position = 10,10,0"),
        Obj("BlockReference 211", "Name = DOOR", "Position = 20,10,0"),
        Obj("Line 220", "Layer = Walls", "StartPoint = 0,0,0", "EndPoint = 3,4,0"),
        Obj("Line 221", "Layer = Walls", "StartPoint = 0,0,0", "EndPoint = 0,7,0"), Obj("DBText 222", "Layer = Walls", "TextString = w")}

    ' Rule Xrecord of the DSXLTOOL3EXP dictionary (handle 300).
    Private Shared Function Rule(handle As String, rul As String, bk As String, cel As String, opt As Integer, fac As Double) As String
        Return Obj("Xrecord " & handle & " owner=300 key=0000" & handle.Last, "Data = 300 " & rul, "Data = 301 " & bk,
                   "Data = 302 " & cel, "Data = 303 " & opt, "Data = 304 " & fac)
    End Function

    Private Shared ReadOnly RuleDic As String = Obj("DBDictionary 300 key=DSXLTOOL3EXP")

    ' The saved object holding the text (from its OBJECT line to its END).
    Private Shared Function Saved(file As String, text As String) As String
        Dim all As String = IO.File.ReadAllText(file)
        Dim at As Integer = all.IndexOf(text)
        If at < 0 Then Return ""
        Dim start As Integer = all.LastIndexOf("OBJECT ", at)
        Return all.Substring(start, all.IndexOf(vbLf & "END", at) - start)
    End Function

    ' The value of the first xdata string after the application name that starts with prefix.
    Private Shared Function XName(objText As String) As String
        Dim at As Integer = objText.IndexOf("XData = 1000 XLTOOL_")
        Return objText.Substring(at + 13, objText.IndexOf(vbLf, at) - at - 13)
    End Function

    ' Settings run: no startup updates of annotations and rules.
    Private Shared ReadOnly NoUpdates As String() = {"XL2CADDE", "!check AnnUpd 0", "!check PrpUpd 0", "!click OK", "QUIT"}

    <Fact>
    Public Sub AnnoLinkSinglePlacesCellTextAsMTextAndNamesTheCell()
        Dim h As New Harness
        Dim bk As String = Book(h)
        Dim a As String = h.WriteFile("a.dwg", Dwg(Obj("DBText 100", "TextString = x"), Obj("BlockTableRecord 200", "Name = TAG"),
                                                   Obj("BlockReference 210", "Name = TAG"), Obj("AttributeReference 211 owner=210", "Tag = T")))
        Dim xl = h.StartExcel(bk, "Sheet1!A2")
        Try
            ' The saved book has an edit pending; the second link is made on an attribute.
            Harness.ExcelApp(xl).ActiveSheet.Range("D1").Value = "x"
            Dim output As String = h.RunHost(a, "XL2CADTLA", "!click SngMak", "5,5", "!check SngExi 1", "!click SngMak", "211", "!click Cancel", "QSAVE", "QUIT")
            Assert.DoesNotContain("[msgbox]", output)
            Dim mt As String = Saved(a, "Contents = Main Door 90")
            Assert.Contains("Location = 5,5,0", mt)
            Assert.Contains("XData = 1001 DSTP_XLIMPORT" & vbLf & "  XData = 1000 3.0" & vbLf & "  XData = 1000 " & bk & vbLf & "  XData = 1000 Sheet1", mt)
            Assert.Equal("=Sheet1!$A$2", Harness.ExcelApp(xl).Names(XName(mt)).RefersTo)
            ' The attribute (which the update reads) and its insert (which the update selects) carry the link.
            Dim ins As String = Saved(a, "Sub = 211"), att As String = Saved(a, "Tag = T")
            Assert.Contains("XData = 1001 DSTP_XLIMPORT", ins)
            Assert.Contains("TextString = Main Door 90", att)
            Assert.Contains("XData = 1000 " & XName(ins), att)
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub AnnoLinkWithoutExcelSaysExcelIsNotReady()
        Assert.Contains("DS> Excel Does Not Appear To Be Ready", New Harness().RunHost(Nothing, "XL2CADTLA", "!close", "QUIT"))
    End Sub

    <Fact>
    Public Sub AnnoLinkMultiMatchesSelectedTextsToCellsOfTheSelection()
        Dim h As New Harness
        Dim bk As String = Book(h)
        Dim a As String = h.WriteFile("a.dwg", Dwg(Obj("DBText 100", "TextString = main"), Obj("MText 101", "Contents = wind"),
                                                   Obj("DBText 102", "TextString = zzz")))
        Dim xl = h.StartExcel(bk, "Sheet1!A1:B2")
        Try
            h.RunHost(a, "XL2CADTLA", "!click MulBtn", "!select MulRul StartsWith", "!click MulSel", "100 101 102",
                      "!click MulMak", "!click Cancel", "QSAVE", "QUIT")
            Dim t1 As String = Saved(a, "TextString = Main Door 90"), t2 As String = Saved(a, "Contents = Window")
            Assert.Contains("OBJECT DBText 100", t1)
            Assert.Contains("OBJECT MText 101", t2)
            Assert.DoesNotContain("XData", Saved(a, "TextString = zzz"))
            Dim app = Harness.ExcelApp(xl)
            Assert.Equal("=Sheet1!$A$2", app.Names(XName(t1)).RefersTo)
            Assert.Equal("=Sheet1!$B$1", app.Names(XName(t2)).RefersTo)
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub AnnoLinkUpdateReadsChangedCellsIntoTextsAndBlockAttributesInAHiddenExcel()
        Dim h As New Harness
        Dim bk As String = Book(h)
        Dim a As String = h.WriteFile("a.dwg", Dwg(
            Obj("DBText 100", {"TextString = old"}.Concat(Link(bk, "XLTOOL_A")).ToArray),
            Obj("DBText 101", {"TextString = kept"}.Concat(Link(bk, "XLTOOL_GONE")).ToArray),
            Obj("BlockTableRecord 200", "Name = TAG"),
            Obj("BlockReference 210", {"Name = TAG", "Position = 10,10,0"}.Concat(Link(bk, "XLTOOL_B")).ToArray),
            Obj("AttributeReference 211 owner=210", {"Tag = QTY", "TextString = 0"}.Concat(Link(bk, "XLTOOL_B")).ToArray)))
        Try
            h.RunHost(Nothing, NoUpdates)
            h.RunHost(a, "XL2CADTLU", "100 101 210", "QSAVE", "QUIT")
            Dim t As String = Saved(a, "OBJECT DBText 100")
            Assert.Contains("TextString = Main Door 90", t)
            Assert.DoesNotContain("2020-01-01", t)
            Assert.Contains("TextString = 42", Saved(a, "OBJECT AttributeReference 211"))
            ' A text whose range name is gone from the book keeps its text and its time.
            Assert.Contains("TextString = kept", Saved(a, "OBJECT DBText 101"))
            Assert.Contains("2020-01-01", Saved(a, "OBJECT DBText 101"))
            ' The hidden EXCEL it started is quit again.
            Assert.True(Threading.SpinWait.SpinUntil(Function() h.ExcelProcesses.Count = 0, 10000))
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub AnnoLinkRemoveStripsTheLinkOfTheSelectedTextOnly()
        Dim h As New Harness
        Dim gone As String = Path.Combine(h.Work, "gone.xlsx")
        Dim a As String = h.WriteFile("a.dwg", Dwg(Obj("DBText 100", {"TextString = a"}.Concat(Link(gone, "XLTOOL_A")).ToArray),
                                                   Obj("DBText 101", {"TextString = b"}.Concat(Link(gone, "XLTOOL_B")).ToArray)))
        h.RunHost(a, "XL2CADTLR", "100", "QSAVE", "QUIT")
        Assert.DoesNotContain("DSTP_XLIMPORT", Saved(a, "OBJECT DBText 100"))
        Assert.Contains("XData = 1000 XLTOOL_B", Saved(a, "OBJECT DBText 101"))
    End Sub

    <Fact>
    Public Sub PropLinkManagerAddsEvaluatedRulesToExcelAndStoresThem()
        Dim h As New Harness
        Dim bk As String = Book(h)
        Dim a As String = h.WriteFile("a.dwg", Dwg(Doors))
        Dim xl = h.StartExcel(bk, "Sheet1!C1")
        Try
            h.RunHost(Nothing, NoUpdates)
            h.RunHost(a, "XL2CADTEM", "!check MoveDown 1",
                      "!select ObjTypes BLOCK", "!select ItmBox DOOR", "!click OK", "!select ObjProps COUNT", "!click ExpAdd", "!click ChkSta",
                      "!select ObjTypes LINE", "220", "!select ObjProps LENGTH", "!click ExpAdd", "!select ObjTypes SYSVAR",
                      "!select ObjTypes LINE", "220", "!select ObjProps LENGTH", "!click ExpAdd",
                      "!select ObjTypes LAYER", "!select ItmBox Walls", "!click OK", "!select ObjProps LENGTH",
                      "!select FactorOption Multiply", "!set FactorValue 2", "!click ExpAdd", "!click Accept", "QSAVE", "QUIT")
            Dim ws = Harness.ExcelApp(xl).ActiveSheet
            Assert.Equal({"2", "5", "5", "24.000000000000000"}, {ws.Range("C1").Text, ws.Range("C2").Text, ws.Range("C3").Text, ws.Range("C4").Text})
            ' The line picked twice keeps one key, which both of its rules use.
            Dim key As String = Saved(a, "OBJECT Line 220").Split({"XData = 1000 "}, StringSplitOptions.None)(1).Trim
            Dim all As String = IO.File.ReadAllText(a)
            Assert.Equal(2, all.Split({"Data = 300 LINE(" & key & ").LENGTH"}, StringSplitOptions.None).Length - 1)
            Assert.Contains("Data = 300 LAYER(Walls).LENGTH" & vbLf & "  Data = 301 " & bk, all)
            Assert.Contains("Data = 303 3" & vbLf & "  Data = 304 2", all)
            Assert.Contains("Entry = ", Saved(a, "DSXLTOOL3EXP"))
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub PropLinkUpdateWritesSelectedRulesWithFactorIntoNamedCells()
        Dim h As New Harness
        Dim bk As String = Book(h)
        Dim a As String = h.WriteFile("a.dwg", Dwg(Doors.Concat({RuleDic, Rule("301", "BLOCK(DOOR).COUNT", bk, "XLTOOL_A", 0, 0),
                                                                Rule("302", "LAYER(Walls).LENGTH", bk, "XLTOOL_B", 4, 2)}).ToArray))
        Dim xl = h.StartExcel(bk, "Sheet1!C3")
        Try
            h.RunHost(Nothing, NoUpdates)
            h.RunHost(a, "XL2CADTEU", "!click SelAll", "!click Accept", "!click Cancel", "QUIT")
            Dim ws = Harness.ExcelApp(xl).ActiveSheet
            Assert.Equal({"2", "6.000000000000000"}, {ws.Range("A2").Text, ws.Range("B2").Text})
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub PropLinkUpdateSelectsTheRulesOfThePickedObjects()
        Dim h As New Harness
        Dim bk As String = Book(h)
        Dim objs As New List(Of String)(Doors)
        objs(4) = Obj("Line 221", "Layer = Walls", "StartPoint = 0,0,0", "EndPoint = 0,7,0", "XData = 1001 DSAC_SRCKEY", "XData = 1000 K7")
        objs.AddRange({RuleDic, Rule("301", "BLOCK(DOOR).COUNT", bk, "XLTOOL_A", 0, 0), Rule("302", "LINE(K7).LENGTH", bk, "XLTOOL_B", 0, 0)})
        Dim a As String = h.WriteFile("a.dwg", Dwg(objs.ToArray))
        Dim xl = h.StartExcel(bk, "Sheet1!C3")
        Try
            h.RunHost(Nothing, NoUpdates)
            h.RunHost(a, "XL2CADTEU", "!click SelObj", "221", "!click Accept", "!click Cancel", "QUIT")
            Dim ws = Harness.ExcelApp(xl).ActiveSheet
            Assert.Equal({"Main Door 90", "7"}, {ws.Range("A2").Text, ws.Range("B2").Text})
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub StartupUpdatesLinkedTextsAndWritesRulesToTheirWorkbooks()
        Dim h As New Harness
        Dim bk As String = Book(h)
        Dim a As String = h.WriteFile("a.dwg", Dwg(Doors.Concat({RuleDic, Rule("301", "BLOCK(DOOR).COUNT", bk, "XLTOOL_B", 0, 0),
                                                                Obj("DBText 100", {"TextString = old"}.Concat(Link(bk, "XLTOOL_A")).ToArray)}).ToArray))
        Dim xl = h.StartExcel(bk, "Sheet1!C3")
        Try
            h.RunHost(a, "QSAVE", "QUIT")
            Assert.Contains("TextString = Main Door 90", Saved(a, "OBJECT DBText 100"))
            Assert.Equal("2", Harness.ExcelApp(xl).ActiveSheet.Range("B2").Text)
        Finally
            h.StopExcel()
        End Try
    End Sub

    <Fact>
    Public Sub StartupWithoutExcelStartsOneForTheRules()
        Dim h As New Harness
        Dim a As String = h.WriteFile("a.dwg", Dwg(Doors.Concat({RuleDic, Rule("301", "BLOCK(DOOR).COUNT", Book(h), "XLTOOL_B", 0, 0)}).ToArray))
        Try
            h.RunHost(a, "QUIT")
            Assert.Equal("2", Harness.ExcelApp(h.ExcelProcesses.Single).ActiveSheet.Range("B2").Text)
        Finally
            h.StopExcel()
        End Try
    End Sub

End Class
