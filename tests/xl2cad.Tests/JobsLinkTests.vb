Imports System.Diagnostics
Imports ClosedXML.Excel

''' <summary>
''' Linked tables through the host stand-in: XL2CADCN (Direct and ActiveX), XL2CADUS, XL2CADEP,
''' XLDATALIST, XL2CADTLL and the UpdOpn startup update.
''' </summary>
Public Class JobsLinkTests

    Private Const OldTime As String = "01/01/2020 00:00:00"
    Private Const Blank As String = "STANDIN-DRAWING 1" & vbLf

    ' Sets the access mode and UpdOpn in the settings dialog (no annotation/property updates), in a
    ' run of its own, so the next start already uses them.
    Private Shared Sub Mode(h As Harness, direct As Boolean, updOpn As Boolean)
        h.RunHost(Nothing, "XL2CADDE", "!check " & If(direct, "AccDir", "AccCon") & " 1", "!check UpdOpn " & If(updOpn, "1", "0"),
                  "!check AnnUpd 0", "!check PrpUpd 0", "!click OK", "QUIT")
    End Sub

    ' Item/Qty, Bolt/<qty>, Nut/30 in A1:B3 of Sheet1, named PARTS.
    Private Shared Function Book(h As Harness, qty As Integer) As String
        Dim file As String = Path.Combine(h.Work, "book.xlsx")
        Using wb As New XLWorkbook
            Dim ws As IXLWorksheet = wb.AddWorksheet("Sheet1")
            ws.Cell("A1").Value = "Item" : ws.Cell("B1").Value = "Qty"
            ws.Cell("A2").Value = "Bolt" : ws.Cell("B2").Value = qty
            ws.Cell("A3").Value = "Nut" : ws.Cell("B3").Value = 30
            ws.Range("A1:B3").Style.Border.OutsideBorder = XLBorderStyleValues.Thin
            ws.Range("A1:B3").Style.Border.InsideBorder = XLBorderStyleValues.Thin
            ws.Cell("A1").Style.Fill.BackgroundColor = XLColor.Yellow
            wb.NamedRanges.Add("PARTS", ws.Range("A1:B3"))
            wb.SaveAs(file)
        End Using
        Return file
    End Function

    ' Block XL2CAD_T1 holding the text "old" and its insert 200 linked to range PARTS of the book.
    Private Shared Function Linked(bk As String, lck As String, Optional handle As String = "200", Optional tim As String = OldTime) As String
        Return Blank & "OBJECT BlockTableRecord 1" & handle & vbLf & "  Name = XL2CAD_T" & handle & vbLf & "END" & vbLf &
               "OBJECT DBText owner=1" & handle & vbLf & "  TextString = old" & vbLf & "  Height = 2.5" & vbLf & "END" & vbLf &
               "OBJECT BlockReference " & handle & vbLf & "  Name = XL2CAD_T" & handle & vbLf & "  Position = 10,10,0" & vbLf &
               "  XData = 1001 DSTP_XL2CAD" & vbLf & "  XData = 1000 6.00" & vbLf & "  XData = 1000 " & bk & vbLf &
               "  XData = 1000 " & lck & vbLf & "  XData = 1000 PARTS" & vbLf & "  XData = 1000 " & tim & vbLf &
               "  XData = 1000 !default" & vbLf & "  XData = 1000 1.000000" & vbLf & "END" & vbLf
    End Function

    ' The texts (MText contents or DBText strings) of the saved drawing, in file order.
    Private Shared Function Texts(dwg As String) As List(Of String)
        Return File.ReadAllLines(dwg).Where(Function(l) l.StartsWith("  Contents = ") OrElse l.StartsWith("  TextString = ")) _
            .Select(Function(l) l.Substring(l.LastIndexOf(";"c) + 1).Replace("  Contents = ", "").Replace("  TextString = ", "")).ToList
    End Function

    ' The saved insert's link xdata values (1000 codes).
    Private Shared Function Link(dwg As String) As List(Of String)
        Return File.ReadAllLines(dwg).Where(Function(l) l.StartsWith("  XData = 1000 ")).Select(Function(l) l.Substring(15)).ToList
    End Function

    ' Runs the EXCEL stand-in with the book and a selection while the host runs the lines.
    Private Shared Function WithExcel(h As Harness, bk As String, sel As String, dwg As String, lines As String()) As String
        Dim psi = h.StartInfo(Path.Combine(Harness.OutDir, "excel", "Excel.exe"), """" & bk & """ """ & sel & """")
        psi.FileName = Path.Combine(Harness.OutDir, "excel", "EXCEL")
        psi.RedirectStandardOutput = False
        psi.RedirectStandardError = False
        Dim excel As Process = Process.Start(psi)
        Try
            Threading.Thread.Sleep(3000)
            Return h.RunHost(dwg, lines)
        Finally
            If Not excel.HasExited Then excel.Kill()
        End Try
    End Function

    <Fact>
    Public Sub CreateNewDirectDrawsTheNamedRangeAndLinksIt()
        Dim h As New Harness
        Dim bk As String = Book(h, 12)
        Dim dwg As String = h.WriteFile("a.dwg", Blank)
        Mode(h, True, False)
        Dim lines As String() = {"XL2CADCN", "!click DirSel", "!file " & bk, "!set HorPos 100", "!set VerPos 50", "!click Accept",
                        "!dump", "!click OK", "QSAVE", "QUIT"}
        Dim output As String = h.RunHost(dwg, lines)
        Assert.Contains("LinkName Label ""Name: PARTS""", output)
        Assert.Equal({"Item", "Qty", "Bolt", "12", "Nut", "30"}, Texts(dwg))
        Dim saved As String = File.ReadAllText(dwg)
        Assert.Matches("Name = XL2CAD_\d{17}", saved)
        Assert.Contains("Position = 100,50,0", saved)
        Assert.Contains("Color = 255,255,0", saved)
        Assert.Equal({"6.00", bk, "0", "PARTS"}, Link(dwg).Take(4))

        ' A merged cell reaching past the range's last column is drawn clipped at that column.
        Dim h2 As New Harness
        Dim wide As String = Book(h2, 12)
        Using wb As New XLWorkbook(wide)
            wb.Worksheet("Sheet1").Range("B3:C3").Merge()
            wb.Save()
        End Using
        Dim dwg2 As String = h2.WriteFile("a.dwg", Blank)
        Mode(h2, True, False)
        h2.RunHost(dwg2, "XL2CADCN", "!click DirSel", "!file " & wide, "!click Accept", "!click OK", "QSAVE", "QUIT")
        Assert.Equal({"Item", "Qty", "Bolt", "12", "Nut", "30"}, Texts(dwg2))
    End Sub

    <Fact>
    Public Sub CreateNewActiveXDrawsTheSelectionThroughTheAddinAndNamesIt()
        Dim h As New Harness
        Dim bk As String = Book(h, 12)
        Dim dwg As String = h.WriteFile("a.dwg", Blank)
        Mode(h, False, False)
        Dim lines As String() = {"XL2CADCN", "!set HorPos 10", "!set VerPos 20", "!check ConSav 1", "!click Accept", "!click OK", "QSAVE", "QUIT"}
        WithExcel(h, bk, "Sheet1!A1:B3", dwg, lines)
        Assert.Equal({"Item", "Qty", "Bolt", "12", "Nut", "30"}, Texts(dwg))
        Dim saved As String = File.ReadAllText(dwg)
        Assert.Contains("Position = 10,20,0", saved)
        Assert.Contains("OBJECT Line", saved)
        Dim name As String = Link(dwg)(3)
        Assert.Matches("^XL2CAD_\d{17}$", name)
        ' The selection got the block's name, and the book was saved.
        Using wb As New XLWorkbook(bk)
            Assert.Equal("Sheet1!$A$1:$B$3", wb.NamedRanges.NamedRange(name).RefersTo)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateSelectedRedrawsChangedLinksAndLeavesLockedOnesAlone()
        Dim h As New Harness
        Dim bk As String = Book(h, 99)
        Dim dwg As String = h.WriteFile("a.dwg", Linked(bk, "0"))
        Dim locked As String = h.WriteFile("b.dwg", Linked(bk, "1"))
        Mode(h, True, False)
        Dim lines As String() = {"XL2CADUS", "ALL", "QSAVE", "QUIT"}
        h.RunHost(dwg, lines)
        Assert.Equal({"Item", "Qty", "Bolt", "99", "Nut", "30"}, Texts(dwg))
        Assert.Equal(File.GetLastWriteTime(bk).ToString, Link(dwg)(4))
        h.RunHost(locked, "XL2CADUS", "ALL", "QSAVE", "QUIT")
        Assert.Equal({"old"}, Texts(locked))
        Assert.Equal(OldTime, Link(locked)(4))
        ' A time stored under another day/month order is reported.
        Dim other As String = h.WriteFile("c.dwg", Linked(bk, "0", tim:="31/12/2020 00:00:00"))
        Assert.Contains("DS> *** System Settings Date Format (MM/DD -vs- DD/MM) Error ***", h.RunHost(other, "XL2CADUS", "ALL", "QUIT"))
    End Sub

    <Fact>
    Public Sub StartupWithUpdOpnRedrawsChangedLinksThroughExcel()
        Dim h As New Harness
        Dim bk As String = Book(h, 77)
        Dim dwg As String = h.WriteFile("a.dwg", Linked(bk, "0"))
        ' ActiveX mode: the update starts its own hidden EXCEL stand-in and runs the add-in.
        Mode(h, False, True)
        Dim output As String = h.RunHost(dwg, "QSAVE", "QUIT")
        Assert.Contains("DS> Processing Range (PARTS) ... Done.", output)
        Assert.Equal({"Item", "Qty", "Bolt", "77", "Nut", "30"}, Texts(dwg))
        Assert.NotEqual(OldTime, Link(dwg)(4))
    End Sub

    <Fact>
    Public Sub EditPropertiesWritesTheEditedLinkAndRedraws()
        Dim h As New Harness
        Dim bk As String = Book(h, 5)
        Dim dwg As String = h.WriteFile("a.dwg", Linked(bk, "0"))
        Mode(h, True, False)
        Dim lines As String() = {"XL2CADEP", "200", "!dump", "!check PthRel 1", "!set SclFac 2", "!click Accept", "QSAVE", "QUIT"}
        Dim output As String = h.RunHost(dwg, lines)
        Assert.Contains("LnkNam TextBox ""PARTS""", output)
        Assert.Contains("FilAct TextBox """ & bk & """", output)
        Assert.Equal({"Item", "Qty", "Bolt", "5", "Nut", "30"}, Texts(dwg))
        Assert.Equal({"6.00", ".\book.xlsx", "0", "PARTS", File.GetLastWriteTime(bk).ToString, "!default", "2"}, Link(dwg))
    End Sub

    <Fact>
    Public Sub DataListEchoesTheLinkAndRefusesOtherBlocks()
        Dim h As New Harness
        Dim dwg As String = h.WriteFile("a.dwg", Linked("/x/book.xlsx", "0") &
            "OBJECT BlockTableRecord 300" & vbLf & "  Name = DOOR" & vbLf & "END" & vbLf &
            "OBJECT BlockReference 310" & vbLf & "  Name = DOOR" & vbLf & "END" & vbLf)
        Dim output As String = h.RunHost(dwg, "XLDATALIST", "200", "XLDATALIST", "310", "!click OK", "QUIT")
        Assert.Contains("1001: DSTP_XL2CAD" & Environment.NewLine & "1000: 6.00" & Environment.NewLine & "1000: /x/book.xlsx", output)
        Assert.Contains("1000: PARTS", output)
        Assert.Contains("[msgbox] xl2cad: Not XL2CAD Block", output)
    End Sub

    <Fact>
    Public Sub LinkReportListsTheTableLinksAndHandsThePageToTheShell()
        Dim h As New Harness
        Dim dwg As String = h.WriteFile("a.dwg", Linked("/x/book.xlsx", "0"))
        Dim tmp As String = Path.Combine(h.Work, "tmp")
        Directory.CreateDirectory(tmp)
        Dim psi = h.WithShellRecorder(h.HostInfo(dwg))
        psi.EnvironmentVariables("TMPDIR") = tmp
        Dim output As String = h.Run(psi, {"XL2CADTLL", "QUIT"})
        Dim page As String = File.ReadAllText(Path.Combine(tmp, "tempfile.htm"))
        Assert.Contains("<td>PARTS</td>" & vbLf & "<td>/x/book.xlsx</td>" & vbLf & "<td>" & OldTime & "</td>", page.Replace(vbCrLf, vbLf))
        Assert.Contains("[opened] " & Path.Combine(tmp, "tempfile.htm"), output)
    End Sub

End Class
