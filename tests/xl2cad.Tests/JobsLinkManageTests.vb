Imports ClosedXML.Excel

''' <summary>
''' Managing linked tables (XL2CADMG, XL2CADUD, the UpdXrf startup update) through the host stand-in.
''' Linked blocks are written by hand: block XL2CAD_&lt;key&gt; and an insert with DSTP_XL2CAD xdata.
''' </summary>
Public Class JobsLinkManageTests

    Private Const OldTime As String = "2020-01-01 00:00:00"

    ' Saves the settings through their dialog in a first run: Direct mode, UpdOpn and UpdXrf as given.
    Private Shared Sub Settings(h As Harness, opn As Boolean, xrf As Boolean)
        h.RunHost(Nothing, "XL2CADDE", "!check AccDir 1", "!check UpdOpn " & If(opn, "1", "0"), "!check UpdXrf " & If(xrf, "1", "0"),
                  "!check AnnUpd 0", "!check PrpUpd 0", "!click OK", "QUIT")
    End Sub

    ' A workbook with Item/Qty, Bolt/42 in A1:B2, named XL2CAD_T1 and XL2CAD_T2.
    Private Shared Function Book(h As Harness) As String
        Dim file As String = Path.Combine(h.Work, "book.xlsx")
        Using wb As New XLWorkbook
            Dim ws As IXLWorksheet = wb.AddWorksheet("Sheet1")
            ws.Cell("A1").Value = "Item" : ws.Cell("B1").Value = "Qty"
            ws.Cell("A2").Value = "Bolt" : ws.Cell("B2").Value = 42
            wb.NamedRanges.Add("XL2CAD_T1", ws.Range("A1:B2"))
            wb.NamedRanges.Add("XL2CAD_T2", ws.Range("A1:B1"))
            wb.SaveAs(file)
        End Using
        Return file
    End Function

    ' Block XL2CAD_<key> holding the text "old", and its insert (handle given) linked to the workbook.
    Private Shared Function Linked(key As String, handle As String, book As String, lck As String) As String
        Return "OBJECT BlockTableRecord 1" & handle & vbLf & "  Name = XL2CAD_" & key & vbLf & "END" & vbLf &
               "OBJECT DBText owner=1" & handle & vbLf & "  TextString = old" & vbLf & "  Height = 2.5" & vbLf & "END" & vbLf &
               "OBJECT BlockReference " & handle & vbLf & "  Name = XL2CAD_" & key & vbLf & "  Position = 10,10,0" & vbLf &
               "  XData = 1001 DSTP_XL2CAD" & vbLf & "  XData = 1000 6.00" & vbLf & "  XData = 1000 " & book & vbLf &
               "  XData = 1000 " & lck & vbLf & "  XData = 1000 XL2CAD_" & key & vbLf & "  XData = 1000 " & OldTime & vbLf &
               "  XData = 1000 !default" & vbLf & "  XData = 1000 1.000000" & vbLf & "END" & vbLf
    End Function

    Private Shared Function Dwg(ParamArray parts As String()) As String
        Return "STANDIN-DRAWING 1" & vbLf & String.Concat(parts)
    End Function

    ' The saved drawing's object of that handle, as its lines.
    Private Shared Function ObjectText(file As String, handle As String) As String
        Dim text As String = IO.File.ReadAllText(file)
        Dim at As Integer = text.IndexOf(" " & handle & " owner=")
        If at < 0 Then Return ""
        Return text.Substring(at, text.IndexOf(vbLf & "END", at) - at)
    End Function

    ' Runs the host while the job leaves an EXCEL stand-in open; check sees that Excel's Application,
    ' then Excel is ended so the host's output closes. Returns the host's output.
    Private Shared Function WithExcelLeftOpen(h As Harness, run As Func(Of String), check As Action(Of Object)) As String
        Dim job = Threading.Tasks.Task.Run(run)
        Dim app As Object = Nothing
        Try
            For i As Integer = 1 To 240
                For Each p In Diagnostics.Process.GetProcessesByName("EXCEL")
                    Try
                        If File.ReadAllText("/proc/" & p.Id & "/environ").Contains("HOME=" & h.Home & ChrW(0)) Then app = Harness.ExcelApp(p)
                    Catch
                    End Try
                Next
                If app IsNot Nothing AndAlso app.Workbooks.Count > 0 Then Exit For
                app = Nothing
                Threading.Thread.Sleep(250)
            Next
            Threading.Thread.Sleep(1000)
            Assert.NotNull(app)
            check(app)
        Finally
            h.StopExcel()
        End Try
        Return job.Result
    End Function

    <Fact>
    Public Sub ManagerRescalesLocksAndDeletesLinksAndRedrawsTheEditedOne()
        Dim h As New Harness
        Dim bk As String = Book(h)
        Dim a As String = h.WriteFile("a.dwg", Dwg(Linked("T1", "200", bk, "0"), Linked("T2", "210", bk, "0")))
        Settings(h, False, False)
        Dim output As String = h.RunHost(a, "XL2CADMG", "!dump",
                        "!select WrkGrd 0", "!select ActLst Change Scale", "!set ValOne 2.00", "!click CmdBeg",
                        "!select WrkGrd 1", "!click OptDel", "!click OK", "QSAVE", "QUIT")

        Assert.Contains("LnkFrm GroupBox ""Drawing Links (2)""", output)
        Assert.Contains("row 1 XL2CAD_T2 | XL2CAD_T2 | " & bk & " | False | !default | 1.000000", output)
        Dim ins As String = ObjectText(a, "200")
        Assert.Contains("XData = 1000 2.00", ins)
        Assert.DoesNotContain(OldTime, ins)
        ' The block now holds the workbook's cells; the deleted link's insert is gone.
        Dim saved As String = File.ReadAllText(a)
        Assert.Contains(";Bolt", saved)
        Assert.Contains(";42", saved)
        ' Only the deleted link's block keeps its old text.
        Assert.Single(Text.RegularExpressions.Regex.Matches(saved, "TextString = old"))
        Assert.Equal("", ObjectText(a, "210"))
    End Sub

    <Fact>
    Public Sub ManagerLockedLinkIsWrittenButNotRedrawn()
        Dim h As New Harness
        Dim bk As String = Book(h)
        Dim a As String = h.WriteFile("a.dwg", Dwg(Linked("T1", "200", bk, "0")))
        Settings(h, False, False)
        Dim output As String = h.RunHost(a, "XL2CADMG", "!click OptAll", "!select ActLst Lock Instance", "!click CmdBeg", "!click OK", "QSAVE", "QUIT")

        Assert.Contains("Object (XL2CAD_T1) Locked", output)
        Dim ins As String = ObjectText(a, "200")
        Assert.Contains("XData = 1000 1" & vbLf & "  XData = 1000 XL2CAD_T1", ins.Replace(vbCr, ""))
        Assert.Contains(OldTime, ins)
        Assert.DoesNotContain(";Bolt", File.ReadAllText(a))
    End Sub

    <Fact>
    Public Sub ManagerToolbarSendsTheGridToTableBrowserAndWord()
        Dim h As New Harness
        Dim bk As String = Book(h)
        Dim a As String = h.WriteFile("a.dwg", Dwg(Linked("T1", "200", bk, "0")))
        Dim tmp As String = Path.Combine(h.Work, "tmp")
        Directory.CreateDirectory(tmp)
        Dim psi = h.StartInfo(Path.Combine(Harness.PlugDir, "CadHost.exe"), """" & a & """ """ & Path.Combine(Harness.PlugDir, "xl2cad.dll") & """")
        psi.EnvironmentVariables("TMPDIR") = tmp
        Settings(h, False, False)
        h.Run(psi, {"XL2CADMG", "!click TbrTbl", "50,60", "!click TbrBro", "!click TbrWrd", "!close", "QSAVE", "QUIT"})

        Dim saved As String = File.ReadAllText(a)
        Assert.Contains("OBJECT Table", saved)
        Assert.Contains("Position = 50,60,0", saved)
        Assert.Matches("Cell = .*StoredFile", saved)
        Assert.Matches("Cell = .*" & Text.RegularExpressions.Regex.Escape(bk), saved)
        For Each f In {"xl2cad_WrkGrd.htm", "xl2cad_WrkGrd.doc"}
            Dim html As String = File.ReadAllText(Path.Combine(tmp, f))
            Assert.Contains("<th>RangeName</th>", html)
            Assert.Contains("<td>XL2CAD_T1</td>", html)
        Next
    End Sub

    <Fact>
    Public Sub DrawingUpdateListsOnlyStaleUnlockedDrawingsAndUpdatesThemInASecondInstance()
        Dim h As New Harness
        Dim bk As String = Book(h)
        Dim stale As String = h.WriteFile("stale.dwg", Dwg(Linked("T1", "200", bk, "0")))
        Dim locked As String = h.WriteFile("locked.dwg", Dwg(Linked("T1", "200", bk, "1")))
        Dim fresh As String = h.WriteFile("fresh.dwg", Dwg(Linked("T1", "200", bk, "0")).Replace(OldTime, Date.Now.AddDays(1).ToString("yyyy-MM-dd HH:mm:ss")))
        ' A file that is not a drawing is reported and the scan goes on.
        Dim bad As String = h.WriteFile("bad.dwg", "not a drawing")
        Settings(h, True, False)
        Dim output As String = h.RunHost(Nothing, "XL2CADUD", "!click AddFil", "!file " & bad, "!click AddFil", "!file " & stale, "!click AddFil", "!file " & locked, "!click AddFil", "!file " & fresh, "!click StaStp", "!dump", "!click UpdRes", "!close", "QUIT")

        Assert.Contains("[bad.dwg] Unreadable Drawing!", output)
        Assert.Contains("item 0 [x] " & stale, output)
        Assert.DoesNotContain("item 1 [x]", output)
        Assert.Contains("[2] Saved " & stale, output)
        Assert.Contains(";Bolt", File.ReadAllText(stale))
        Assert.DoesNotContain(OldTime, ObjectText(stale, "200"))
        Assert.DoesNotContain(";Bolt", File.ReadAllText(locked))
    End Sub

    <Fact>
    Public Sub StartupWithUpdXrfUpdatesTheXrefDrawingThroughASecondInstance()
        Dim h As New Harness
        Dim bk As String = Book(h)
        Dim x As String = h.WriteFile("x.dwg", Dwg(Linked("T1", "200", bk, "0")))
        ' The host drawing as loaded: xref X1 holding an insert of the xref's linked block.
        Dim host As String = h.WriteFile("host.dwg", Dwg("OBJECT BlockTableRecord 300" & vbLf & "  Name = X1" & vbLf & "  PathName = " & x & vbLf &
            "  IsFromExternalReference = True" & vbLf & "END" & vbLf & "OBJECT BlockTableRecord" & vbLf & "  Name = X1|XL2CAD_T1" & vbLf & "END" & vbLf &
            "OBJECT BlockReference owner=300" & vbLf & "  Name = X1|XL2CAD_T1" & vbLf & "END" & vbLf &
            "OBJECT BlockReference" & vbLf & "  Name = X1" & vbLf & "END" & vbLf))
        Settings(h, True, True)
        Dim output As String = h.RunHost(host, "QUIT")

        Assert.Contains("DS> Xref [" & x & "] Updating.", output)
        Assert.Contains("[2] Saved " & x, output)
        Assert.Contains(";42", File.ReadAllText(x))
    End Sub

    <Fact>
    Public Sub LaunchOpensTheLinkedWorkbookDirectlyOrThroughExcelWithTheRangeSelected()
        Dim h As New Harness
        Dim bk As String = Book(h)
        Dim a As String = h.WriteFile("a.dwg", Dwg(Linked("T1", "200", bk, "0")))
        Settings(h, False, False)
        ' Direct: the shell opens the workbook (in Excel).
        WithExcelLeftOpen(h, Function() h.RunHost(a, "XL2CADLE", "200", "QUIT"),
                          Sub(app) Assert.Equal(bk, CStr(app.ActiveWorkbook.FullName)))
        ' ActiveX: a new visible Excel with the workbook and the link's range selected.
        Dim output As String = WithExcelLeftOpen(h, Function() h.RunHost(a, "XL2CADDE", "!check AccCon 1", "!click OK", "XL2CADLE", "200", "QUIT"),
                          Sub(app)
                              Assert.Equal(bk, CStr(app.ActiveWorkbook.FullName))
                              Assert.True(CBool(app.Visible))
                              Assert.Equal("$A$1:$B$2", CStr(app.Selection.Address))
                          End Sub)
        Assert.DoesNotContain("Exception", output)
    End Sub

    <Fact>
    Public Sub AuditUnticksNamesUsedInTheDrawingOrInChosenFilesAndDeletesTheRest()
        Dim h As New Harness
        Dim bk As String = Book(h)
        Using wb As New XLWorkbook(bk)
            wb.NamedRanges.Add("XL2CAD_ZZ", wb.Worksheet(1).Range("B2"))
            wb.NamedRanges.Add("Other", wb.Worksheet(1).Range("A2"))
            wb.Save()
        End Using
        Dim a As String = h.WriteFile("a.dwg", Dwg(Linked("T1", "200", bk, "0")))
        Dim other As String = h.WriteFile("other.dwg", Dwg(Linked("T2", "200", bk, "0")))
        Settings(h, False, False)
        Dim xl = h.StartExcel(bk, "Sheet1!A1")
        Try
            Dim output As String = h.RunHost(a, "XL2CADAL", "!click DwgCur", "ALL", "!dump", "!click DwgSel", "!file " & other, "!dump", "!click OK",
                                             "XL2CADAL", "!click XlsRef", "!dump", "!close", "QUIT")
            Dim dumps As String() = output.Split({"[dump] end"}, StringSplitOptions.None)
            ' The current drawing uses T1; the chosen file uses T2.
            Assert.Contains("row 0 False | XL2CAD_T1", dumps(0))
            Assert.Contains("row 1 True | XL2CAD_T2", dumps(0))
            Assert.Contains("row 2 True | XL2CAD_ZZ", dumps(0))
            Assert.DoesNotContain("Other", dumps(0))
            Assert.Contains("row 1 False | XL2CAD_T2", dumps(1))
            Assert.Contains("DS> Save Excel Spreadsheet to Commit (2) Deleted Ranges !!!", output)
            Assert.Contains("row 0 False | XL2CAD_T2", dumps(2))
            Assert.DoesNotContain("row 1", dumps(2))
        Finally
            h.StopExcel()
        End Try
    End Sub

End Class
