Imports System.Text.RegularExpressions

''' <summary>
''' Startup, help, defaults, styles and the version ceiling, through the host stand-in.
''' </summary>
Public Class JobsSetupTests

    Private Const Drawing As String = "STANDIN-DRAWING 1" & vbLf & "OBJECT LayerTableRecord" & vbLf & "  Name = Tables" & vbLf & "END" & vbLf

    ''' <summary>A drawing with one XL2CAD insert linked to a workbook that does not exist.</summary>
    Private Shared Function LinkDrawing(h As Harness, name As String, guid As Integer) As String
        Return h.WriteFile(name & ".dwg", "STANDIN-DRAWING 1" & vbLf &
            "FingerprintGuid = {" & guid.ToString("00000000") & "-0000-0000-0000-000000000000}" & vbLf &
            "OBJECT BlockTableRecord" & vbLf & "  Name = XL2CAD_T1" & vbLf & "END" & vbLf &
            "OBJECT BlockReference" & vbLf & "  Name = XL2CAD_T1" & vbLf & "  Position = 0,0,0" & vbLf &
            "  XData = 1001 DSTP_XL2CAD" & vbLf & "  XData = 1000 6.00" & vbLf &
            "  XData = 1000 " & Path.Combine(h.Work, name & ".xlsx") & vbLf & "  XData = 1000 0" & vbLf &
            "  XData = 1000 XL2CAD_T1" & vbLf & "  XData = 1000 01/01/2020 10:00:00" & vbLf &
            "  XData = 1000 !default" & vbLf & "  XData = 1040 1.0" & vbLf & "END" & vbLf)
    End Function

    ''' <summary>The values Mono keeps for a key under HKEY_CURRENT_USER.</summary>
    Private Shared Function RegistryValues(h As Harness, key As String) As String
        Return File.ReadAllText(Path.Combine(h.Home, ".mono/registry/CurrentUser", key.ToLowerInvariant.Replace("\", "/"), "values.xml"))
    End Function

    Private Shared Function Count(text As String, part As String) As Integer
        Return Regex.Matches(text, Regex.Escape(part)).Count
    End Function

    <Fact>
    Public Sub LoadFromAnotherFolderUpdatesTheRegistration()
        Dim h As New Harness
        Dim dwg As String = h.WriteFile("a.dwg", Drawing)
        Dim moved As String = h.CopyPlugIn()
        Assert.Contains("Registered for Autoloading", h.Run(h.HostInfo(dwg, moved), {"QUIT"}))
        Directory.Delete(moved, True)

        Dim output As String = h.RunHost(dwg, "QUIT")
        Assert.Contains("Autoloading Registration Updated", output)
        Assert.Contains(Harness.PlugDir, RegistryValues(h, "Software\Bricsys\Bricscad\V21x64\en_US\Applications\XL2CAD"))
    End Sub

    <Fact>
    Public Sub UpdateCheckRunsOnEachDrawingOnceWhenItBecomesCurrent()
        Dim h As New Harness
        Dim a As String = LinkDrawing(h, "a", 1)
        Dim b As String = LinkDrawing(h, "b", 2)
        Dim c As String = LinkDrawing(h, "c", 3)
        ' b becomes current again when c closes; it was checked already.
        Dim output As String = h.RunHost(a, "OPEN " & b, "OPEN " & c, "CLOSE", "QUIT")
        Assert.Equal(1, Count(output, "a.xlsx] Not Found"))
        Assert.Equal(1, Count(output, "b.xlsx] Not Found"))
        Assert.Equal(1, Count(output, "c.xlsx] Not Found"))
    End Sub

    <Fact>
    Public Sub DefaultsAreSavedAppliedAndReadByTheNextStart()
        Dim h As New Harness
        Dim dwg As String = LinkDrawing(h, "a", 1)
        Dim output As String = h.RunHost(dwg, "XL2CADDE", "!check AleDia 1", "!check UpdOpn 0", "!check UpdXrf 0",
                                         "!check AnnUpd 0", "!check PrpUpd 0", "!check TogApp 1", "!set DelTim 15",
                                         "!check AccDir 1", "!click OK", "XL2CADDE", "!dump", "!close", "QUIT")
        ' The second dialog reads AppMod from memory: the mode chosen applies at once.
        Assert.Contains("AccDir RadioButton ""Direct (Excel Not Required)"" checked=1", output)
        Dim values As String = RegistryValues(h, "Software\VB and VBA Program Settings\XL2CAD\Defaults")
        For Each v In {"AleDia"">True", "UpdOpn"">False", "UpdXrf"">False", "AnnUpd"">False", "PrpUpd"">False", "TogApp"">True", "DelTim"">15", "AppMod"">Direct"}
            Assert.Matches("name=""" & v.Replace(""">", """\s+type=""string"">"), values)
        Next
        ' With every update option off the next start attaches no check.
        Assert.Contains("a.xlsx] Not Found", output)
        Assert.DoesNotContain("Not Found", h.RunHost(dwg, "OPEN " & LinkDrawing(h, "b", 2), "QUIT"))
    End Sub

    <Fact>
    Public Sub StyleManagerListsEditsSavesAndDeletesAStyle()
        Dim h As New Harness
        Dim dwg As String = h.WriteFile("a.dwg", Drawing)
        Dim plug As String = h.CopyPlugIn()
        Dim data As String = Path.Combine(plug, "Data")
        Dim shipped As String = File.ReadAllText(Path.Combine(data, "!default.XSF"))
        h.WriteFile("Local.XSF", shipped)
        File.WriteAllText(Path.Combine(Directory.CreateDirectory(Path.Combine(h.Home, ".config/Bricsys/BricsCAD/V21x64/en_US/Support")).FullName, "Shared.XSF"), shipped)
        Dim name As String = "Mine"
        Dim old As String = Path.Combine(data, name & ".XSF")
        Dim saved As String = Path.Combine(data, name & "new.XSF")
        File.WriteAllText(old, shipped)
        Dim output As String = h.Run(h.HostInfo(dwg, plug), {"XL2CADSM", "!dump", "!select StyLst " & name,
                                         "!click InsSelect", "!select ItmBox Tables", "!click OK",
                                         "!check WrapCols 1", "!click WrapDistPick", "2.5", "!click WrapGapPick", "0,0 0,0.75",
                                         "!click StySav", "!set InpTxt " & name & "new", "!click OK", "!dump",
                                         "!select StyLst " & name, "!click StyDel",
                                         "!select StyLst !default", "!click StyDel", "!click OK", "!close", "QUIT"})
        Assert.Matches("item \d+ Local[\s\S]*item \d+ " & name & "[\s\S]*item \d+ Shared", output)
        Assert.Matches("item \d+ " & name & "new \(selected\)", output)
        Dim lines As String() = File.ReadAllLines(saved)
        Assert.Equal({"Version", "1.0", "InsLayer", "Tables"}, lines.Take(4).ToArray)
        Dim key = Function(k As String) lines(Array.IndexOf(lines, k) + 1)
        Assert.Equal("True", key("WrapCols"))
        Assert.Equal((2.5).ToString("0.0000"), key("WrapDist"))
        Assert.Equal((0.75).ToString("0.0000"), key("WrapGap"))
        ' A style in Data can be deleted, the shipped default cannot.
        Assert.False(File.Exists(old))
        Assert.Contains("[msgbox] Style Manager: Cannot Delete Default Style", output)
        Assert.True(File.Exists(Path.Combine(data, "!default.XSF")))
        ' The next session finds the saved style and deletes it.
        output = h.Run(h.HostInfo(dwg, plug), {"XL2CADSM", "!dump", "!select StyLst " & name & "new", "!click StyDel", "!close", "QUIT"})
        Assert.Matches("item \d+ " & name & "new", output)
        Assert.False(File.Exists(saved))
    End Sub

    <Fact>
    Public Sub HelpCommandsHandTheHelpPageToTheShell()
        Dim h As New Harness
        Dim output As String = h.Run(h.WithShellRecorder(h.HostInfo(h.WriteFile("a.dwg", Drawing))), {"XL2CADHLP", "XL2SHOHLP", "QUIT"})
        Dim page As String = Path.Combine(Harness.OutDir, "Help", "XL2CAD.htm")
        Assert.Contains("[opened] " & page, output)
        Assert.Contains("[opened] " & New Uri(page).AbsoluteUri & "#AppIndex", output)
    End Sub

    <Fact>
    Public Sub CommandsAreBlockedAboveTheSupportedVersion()
        Dim h As New Harness
        Dim psi = h.HostInfo(h.WriteFile("a.dwg", Drawing))
        psi.EnvironmentVariables("CADHOST_VERNUM") = "22.1.05"
        Dim output As String = h.Run(psi, {"XL2CADVER", "!click OK", "XL2CADDE", "!click OK", "XLCUI", "QUIT"})
        Assert.Equal(2, Count(output, "[msgbox] XL2CAD: Unsupported CAD Version"))
        Assert.DoesNotContain("[dialog] About", output)
        Assert.DoesNotContain("[dialog] System Settings", output)
    End Sub

End Class
