Imports System.Drawing
Imports System.Globalization
Imports System.Threading
Imports Microsoft.Win32
Imports Teigha.Geometry
Imports xl2cad

' The rules of the plug-in's support modules, called in-process.
Public Class SupportRulesTests

    Private Const VbRoot As String = "Software\VB and VBA Program Settings\"

    ' --- SupExtRegistry ---

    <Fact>
    Public Sub RegistryRoundTripKeepsTypeAndFallsBackToTypedDefault()
        Dim App As String = "xl2cadTest" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim OldCul As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            ' A comma-decimal culture must not change what is stored or read back.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
            RegPutValue(App, "Defaults", "DelTim", -1)
            RegPutValue(App, "Defaults", "Scale", 1.25)
            RegPutValue(App, "Create", "RelPth", True)
            RegPutValue(App, "Defaults", "AppMod", "Direct")
            RegPutValue(App, "Defaults", "Bad", "abc")
            Assert.Equal(-1, RegGetValue(App, "Defaults", "DelTim", 0))
            Assert.Equal(1.25, RegGetValue(App, "Defaults", "Scale", 0.0))
            Assert.Equal(True, RegGetValue(App, "Create", "RelPth", False))
            Assert.Equal("Direct", RegGetValue(App, "Defaults", "AppMod", "ActiveX"))
            ' Missing: the default itself, with its type.
            Assert.Equal(True, RegGetValue(App, "Create", "ClsDia", True))
            Assert.Equal("ActiveX", RegGetValue(App, "Nowhere", "AppMod", "ActiveX"))
            ' Not convertible to the default's type: the default.
            Assert.Equal(5, RegGetValue(App, "Defaults", "Bad", 5))
            Assert.Equal(False, RegGetValue(App, "Defaults", "Bad", False))
            ' Stored where VBA GetSetting (the Excel add-in) reads it, as text.
            Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey(VbRoot & App & "\Create")
                Assert.Equal("True", CStr(Key.GetValue("RelPth")))
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = OldCul
            Registry.CurrentUser.DeleteSubKeyTree(VbRoot & App, False)
        End Try
    End Sub

    ' --- SupGenSystem: link paths (PriCreateNew, PriProperties, AppSupport.ActualFileName) ---

    <Fact>
    Public Sub RelativePathsOfLinkedWorkbooks()
        Dim Dwg As String = "C:\Dwg\plan.dwg"
        Assert.Equal(".\data.xlsx", GetRelativePath(Dwg, "C:\Dwg\data.xlsx"))
        Assert.Equal(".\Sub\data.xlsx", GetRelativePath(Dwg, "c:\dwg\Sub\data.xlsx"))
        Assert.Equal("..\Other\data.xlsx", GetRelativePath(Dwg, "C:\Other\data.xlsx"))
        Assert.Equal("..\..\data.xlsx", GetRelativePath("C:\A\B\plan.dwg", "C:\data.xlsx"))
        ' No common root: "" makes the callers keep the absolute path.
        Assert.Equal("", GetRelativePath(Dwg, "D:\Dwg\data.xlsx"))
        Assert.Equal("", GetRelativePath(Dwg, "\\srv\share\data.xlsx"))
        Assert.Equal("", GetRelativePath("\\srvA\share\plan.dwg", "\\srvB\share\data.xlsx"))
        Assert.Equal(".\data.xlsx", GetRelativePath("\\srv\share\plan.dwg", "\\srv\share\data.xlsx"))
        ' What gets stored decides the radio button in PriProperties.
        Assert.True(IsRelativeName("..\Other\data.xlsx"))
        Assert.True(IsRelativeName("data.xlsx"))
        Assert.False(IsRelativeName("C:\Dwg\data.xlsx"))
        Assert.False(IsRelativeName("\\srv\share\data.xlsx"))
        Assert.False(IsRelativeName("/home/u/data.xlsx"))
    End Sub

    <Fact>
    Public Sub RelativeLinksResolveAgainstTheDrawingFolder()
        Dim Dwg As String = "C:\Dwg\plan.dwg"
        For Each Trg As String In {"C:\Dwg\data.xlsx", "C:\Dwg\Sub\data.xlsx", "C:\Other\data.xlsx", "C:\data.xlsx"}
            Assert.Equal(Trg, GetRelativeRev(Dwg, GetRelativePath(Dwg, Trg)))
        Next
        Assert.Equal("C:\Dwg\Sub\data.xlsx", GetRelativeRev(Dwg, "Sub\data.xlsx"))
        Assert.Equal("\\srv\share\data.xlsx", GetRelativeRev("\\srv\share\Dwg\plan.dwg", "..\data.xlsx"))
        ' Absolute links stay as they are.
        Assert.Equal("D:\data.xlsx", GetRelativeRev(Dwg, "D:\data.xlsx"))
        Assert.Equal("\\srv\share\data.xlsx", GetRelativeRev(Dwg, "\\srv\share\data.xlsx"))
        ' A link stored with backslashes, in a drawing whose path uses "/" (this host).
        Assert.Equal("/work/Other/data.xlsx", GetRelativeRev("/work/Dwg/plan.dwg", "..\Other\data.xlsx"))
        Assert.Equal("..\Other\data.xlsx", GetRelativePath("/work/Dwg/plan.dwg", "/work/Other/data.xlsx"))
    End Sub

    ' --- SupGenMath: azimuths clockwise from North, AngleMath counter-clockwise from +X ---

    <Fact>
    Public Sub AzimuthAndPolarFollowTheSurveyConvention()
        Dim Org As New Point3d(10, 20, 5)
        Assert.Equal(0.0, Azimuth(Org, New Point3d(10, 30, 0)), 9)
        Assert.Equal(90.0, Azimuth(Org, New Point3d(20, 20, 0)), 9)
        Assert.Equal(225.0, Azimuth(Org, New Point3d(0, 10, 0)), 9)
        Assert.Equal(1.5 * Math.PI, AngleMath(Org, New Point3d(10, 10, 0)), 9)
        Dim East As Point3d = PntPolar(Org, 90, 10)
        AssertPoint(20, 20, 5, East)
        AssertPoint(10, 30, 7, PntPolar(Org, 0, 10, 7))
        ' Polar and azimuth invert each other.
        Dim Far As Point3d = PntPolar(Org, 300, 7.5)
        Assert.Equal(300.0, Azimuth(Org, Far), 9)
        ' Angle3P: clockwise turn from the first ray to the second, or the inner angle.
        Assert.Equal(90.0, Angle3P(Org, New Point3d(10, 30, 0), East, True), 9)
        Assert.Equal(270.0, Angle3P(Org, East, New Point3d(10, 30, 0), True), 9)
        Assert.Equal(90.0, Angle3P(Org, East, New Point3d(10, 30, 0), False), 9)
        ' A right turn of 90 degrees heading North from the origin, radius 10, ends at (10,10).
        Dim Arc As CircularArc3d = DeltaRadius(New Point3d(0, 0, 0), New Point3d(0, -1, 0), 90, 10, TurnDirection.Right)
        AssertPoint(10, 0, 0, Arc.Center)
        AssertPoint(10, 10, 0, Arc.EndPoint)
    End Sub

    Private Shared Sub AssertPoint(X As Double, Y As Double, Z As Double, Pnt As Point3d)
        Assert.Equal(X, Pnt.X, 9)
        Assert.Equal(Y, Pnt.Y, 9)
        Assert.Equal(Z, Pnt.Z, 9)
    End Sub

    ' --- SupExtColorSys / SupExtColorAcd (ExcelXmlDriver, PriSupport) ---

    <Fact>
    Public Sub ColoursConvertBetweenExcelVbAndAci()
        ' VB/OLE RGB number: red in the low byte.
        Assert.Equal(&H332211L, ToRGBValue(Color.FromArgb(&H11, &H22, &H33)))
        For Each Hex As String In {"4F81BD", "#4F81BD", "FF4F81BD"}
            Dim Col As Color = Hex2Color(Hex)
            Assert.Equal(New Integer() {&H4F, &H81, &HBD}, New Integer() {Col.R, Col.G, Col.B})
        Next
        Assert.Equal(Color.Black.ToArgb, Hex2Color("zz").ToArgb)
        ' Excel theme tints on Accent1: lighter 40% is 95B3D7, darker 25% is 366092.
        AssertRgb(&H95, &HB3, &HD7, ApplyTint(Hex2Color("4F81BD"), 0.3999))
        AssertRgb(&H36, &H60, &H92, ApplyTint(Hex2Color("4F81BD"), -0.2499))
        ' Shape outline colours become the nearest ACI; pure black is 7.
        Assert.Equal(1, ClosestACI(Hex2Color("FF0000")))
        Assert.Equal(5, ClosestACI(Hex2Color("0000FF")))
        Assert.Equal(7, ClosestACI(Hex2Color("000000")))
        ' Style background colours: an ACI number or R,G,B.
        Dim Rgb As Teigha.Colors.Color = String2Color("10,20,30")
        Assert.Equal(New Integer() {10, 20, 30}, New Integer() {Rgb.Red, Rgb.Green, Rgb.Blue})
        Assert.Equal(3S, String2Color("3").ColorIndex)
        Assert.True(String2Color("256").IsByLayer)
    End Sub

    Private Shared Sub AssertRgb(R As Integer, G As Integer, B As Integer, Col As Color)
        ' Excel rounds its HLS steps: one unit either way.
        Assert.InRange(CInt(Col.R), R - 1, R + 1)
        Assert.InRange(CInt(Col.G), G - 1, G + 1)
        Assert.InRange(CInt(Col.B), B - 1, B + 1)
    End Sub

End Class
