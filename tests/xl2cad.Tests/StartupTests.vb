''' <summary>
''' The plug-in's start (AppStartup.Initialize) and the About dialog, through the host stand-in.
''' </summary>
Public Class StartupTests

    Private Const Drawing As String = "STANDIN-DRAWING 1" & vbLf & "OBJECT Line" & vbLf & "  StartPoint = 0,0,0" & vbLf & "  EndPoint = 10,0,0" & vbLf & "END" & vbLf

    <Fact>
    Public Sub FirstLoadRegistersAutoloadAndTheNextStartLoadsFromIt()
        Dim h As New Harness
        Dim dwg As String = h.WriteFile("a.dwg", Drawing)
        Dim first As String = h.RunHost(dwg, "QUIT")
        Assert.Contains("Registered for Autoloading", first)
        Assert.Contains("Menu group XL2CAD loaded.", first)
        Assert.Matches("DS> AlreMex XL2CAD 6\.0 \(\d\dbit\) Loaded\.", first)

        ' The host loads it from the registration; a copy from another folder on its command line is the
        ' same assembly and is not loaded again.
        Dim copy As String = Path.Combine(h.Work, "xl2cad.dll")
        File.Copy(Path.Combine(Harness.PlugDir, "xl2cad.dll"), copy)
        Dim second As String = h.Run(h.StartInfo(Path.Combine(Harness.PlugDir, "CadHost.exe"), """" & dwg & """ """ & copy & """"), {"QUIT"})
        Assert.DoesNotContain("Autoloading", second)
        Assert.DoesNotContain("already defined", second)
        Assert.Contains("XL2CAD 6.0", second)
    End Sub

    <Fact>
    Public Sub MenuCommandUnloadsTheGroupAndLoadsItsMenuFileAgain()
        Dim h As New Harness
        Dim output As String = h.RunHost(h.WriteFile("a.dwg", Drawing), "XLCUI", "QUIT")
        Dim reload As String = output.Substring(output.IndexOf("Command: XLCUI"))
        Assert.Contains("Menu group XL2CAD unloaded." & vbLf & "Menu group XL2CAD loaded.", reload.Replace(vbCrLf, vbLf))
    End Sub

    <Fact>
    Public Sub AboutShowsTheAssemblysDescription()
        Dim h As New Harness
        Dim output As String = h.RunHost(h.WriteFile("a.dwg", Drawing), "XL2CADVER", "!dump", "!click OK", "QUIT")
        Assert.Contains("[dialog] About XL2CAD", output)
        Assert.Contains("PrdNam Label ""XL2CAD""", output)
        Assert.Contains("FilVer Label ""Version 6.0.0.0""", output)
        Assert.Contains("links Excel ranges into drawings", output)
    End Sub

End Class
