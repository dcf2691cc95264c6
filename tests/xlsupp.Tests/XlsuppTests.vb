Imports System.Diagnostics
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Xml.Linq
Imports Xunit

' Runs out/xlsupp/xlsupp.exe under mono, with WIN32_CLIPBOARD pointing to a folder the test fills
' (the Win32 stand-in's clipboard) and HOME pointing to a fresh folder, so the registry values the
' program writes land in <HOME>/.mono/registry and each test reads only its own.
Public Class XlsuppTests
    Implements IDisposable

    Private ReadOnly WorkDir As String
    Private ReadOnly ClipDir As String
    Private ReadOnly HomeDir As String

    Public Sub New()
        WorkDir = Path.Combine(Path.GetTempPath(), "xlsupp-test-" & Guid.NewGuid().ToString("N"))
        ClipDir = Path.Combine(WorkDir, "clip")
        HomeDir = Path.Combine(WorkDir, "home")
        Directory.CreateDirectory(ClipDir)
        Directory.CreateDirectory(HomeDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(WorkDir, True)
        Catch
        End Try
    End Sub

    ' A small EMF: a pen, a line, a rectangle, a triangle. Frame 2.5..97.5 mm by 2.5..72.5 mm on a
    ' 1000 x 1000 pixel, 250 x 250 mm reference device (4 pixels per mm): pixels 10..390 by 10..290.
    Private Shared Function MakeEmf() As Byte()
        Dim recs As New MemoryStream()
        Dim w As New BinaryWriter(recs)
        Rec(w, 38, 1, 0, 2, 0, &HFF)                  ' EMR_CREATEPEN 1, solid, width 2, red
        Rec(w, 37, 1)                                 ' EMR_SELECTOBJECT 1
        Rec(w, 27, 20, 20)                            ' EMR_MOVETOEX
        Rec(w, 54, 380, 280)                          ' EMR_LINETO
        Rec(w, 43, 40, 40, 200, 150)                  ' EMR_RECTANGLE
        ' EMR_POLYGON16: bounds, 3 points of two Int16 each
        Rec(w, 86, 300, 230, 370, 280, 3, 300 Or (230 << 16), 370 Or (230 << 16), 335 Or (280 << 16))
        Rec(w, 40, 1)                                 ' EMR_DELETEOBJECT 1
        Rec(w, 14, 0, 16, 20)                         ' EMR_EOF
        w.Flush()
        Dim body = recs.ToArray()

        Dim emf As New MemoryStream()
        Dim h As New BinaryWriter(emf)
        h.Write(1) : h.Write(108)                                  ' EMR_HEADER, size
        For Each v In {10, 10, 390, 290, 250, 250, 9750, 7250} : h.Write(v) : Next   ' rclBounds, rclFrame
        h.Write(&H464D4520) : h.Write(&H10000)                     ' signature, version
        h.Write(108 + body.Length) : h.Write(9)            ' nBytes, nRecords
        h.Write(CShort(2)) : h.Write(CShort(0))                    ' nHandles, reserved
        For Each v In {0, 0, 0, 1000, 1000, 250, 250, 0, 0, 0, 250000, 250000} : h.Write(v) : Next
        h.Write(body)
        h.Flush()
        Return emf.ToArray()
    End Function

    ' One EMF record: type, size, then the values as 32-bit words.
    Private Shared Sub Rec(w As BinaryWriter, type As Integer, ParamArray values() As Integer)
        w.Write(type)
        w.Write(8 + 4 * values.Length)
        For Each v In values
            w.Write(v)
        Next
    End Sub

    Private Sub PutEmfOnClipboard(emf As Byte())
        File.WriteAllBytes(Path.Combine(ClipDir, "CF_ENHMETAFILE.emf"), emf)
    End Sub

    Private Sub RunXlsupp(switchName As String, outFile As String)
        ' The repository folder is the nearest one above the test assembly holding out/xlsupp/xlsupp.exe.
        Dim dir = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Dim exe = ""
        Do While dir IsNot Nothing
            exe = Path.Combine(dir.FullName, "out", "xlsupp", "xlsupp.exe")
            If File.Exists(exe) Then Exit Do
            dir = dir.Parent
        Loop
        Assert.True(File.Exists(exe), "build xlsupp first: " & exe)
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & switchName & " """ & outFile & """")
        psi.UseShellExecute = False
        psi.EnvironmentVariables("WIN32_CLIPBOARD") = ClipDir
        psi.EnvironmentVariables("HOME") = HomeDir
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(psi)
            Assert.True(p.WaitForExit(120000), "xlsupp did not finish")
        End Using
    End Sub

    ' The values xlsupp wrote under HKCU\Software\VB and VBA Program Settings\XL2CAD\Shell.
    Private Function ShellValues() As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        Dim reg = Path.Combine(HomeDir, ".mono", "registry")
        If Not Directory.Exists(reg) Then Return result
        For Each f In Directory.GetFiles(reg, "values.xml", SearchOption.AllDirectories)
            Dim key = Path.GetDirectoryName(f).Replace("\", "/").ToLowerInvariant()
            If key.EndsWith("/software/vb and vba program settings/xl2cad/shell") Then
                For Each v In XDocument.Load(f).Root.Elements("value")
                    result(v.Attribute("name").Value) = v.Value
                Next
            End If
        Next
        Return result
    End Function

    Private Sub AssertSucceeded()
        Dim values = ShellValues()
        Assert.Equal("1", If(values.ContainsKey("Success"), values("Success"), Nothing))
        Assert.Equal("0", If(values.ContainsKey("Active"), values("Active"), Nothing))
    End Sub

    <Fact>
    Public Sub SaeWritesTheClipboardEmf()
        Dim emf = MakeEmf()
        PutEmfOnClipboard(emf)
        Dim outFile = Path.Combine(WorkDir, "o.emf")
        RunXlsupp("/SAE", outFile)
        Assert.Equal(emf, File.ReadAllBytes(outFile))
        AssertSucceeded()
    End Sub

    ' xlsupp asks for a placeable WMF in MM_ISOTROPIC and writes all of it.
    <Fact>
    Public Sub SamWritesAPlaceableWmf()
        PutEmfOnClipboard(MakeEmf())
        Dim outFile = Path.Combine(WorkDir, "o.wmf")
        RunXlsupp("/SAM", outFile)
        Dim wmf = File.ReadAllBytes(outFile)
        Assert.Equal(&H9AC6CDD7UI, BitConverter.ToUInt32(wmf, 0))
        ' The placeable header, then the metafile of the size its header gives in words.
        Assert.Equal(22 + 2 * BitConverter.ToInt32(wmf, 28), wmf.Length)
        Assert.Equal(7S, BitConverter.ToInt16(wmf, 46))             ' first record SETMAPMODE: MM_ISOTROPIC
        AssertSucceeded()
    End Sub

    <Fact>
    Public Sub MaiWritesAPngOfTheMetafileSize()
        PutEmfOnClipboard(MakeEmf())
        Dim outFile = Path.Combine(WorkDir, "o.png")
        RunXlsupp("/MAI", outFile)
        Dim png = File.ReadAllBytes(outFile)
        ' PNG signature, then IHDR width and height (big-endian).
        Assert.Equal(&H89, CInt(png(0)))
        Assert.Equal("PNG", System.Text.Encoding.ASCII.GetString(png, 1, 3))
        Dim be = Function(o As Integer) (CInt(png(o)) << 24) Or (CInt(png(o + 1)) << 16) Or (CInt(png(o + 2)) << 8) Or png(o + 3)
        Assert.Equal(380, be(16))
        Assert.Equal(280, be(20))
        AssertSucceeded()
    End Sub

    <Fact>
    Public Sub SapWritesTheClipboardBitmap()
        Using bmp As New Bitmap(5, 3, PixelFormat.Format24bppRgb)
            For i = 0 To 14 : bmp.SetPixel(i Mod 5, i \ 5, Color.FromArgb(i * 17, 255 - i * 17, i * 5)) : Next
            bmp.Save(Path.Combine(ClipDir, "CF_BITMAP.bmp"), ImageFormat.Bmp)
        End Using
        Dim outFile = Path.Combine(WorkDir, "o.png")
        RunXlsupp("/SAP", outFile)
        Using png As New Bitmap(outFile)
            Assert.Equal(ImageFormat.Png, png.RawFormat)
            Assert.Equal(New Size(5, 3), png.Size)
            For i = 0 To 14 : Assert.Equal(Color.FromArgb(i * 17, 255 - i * 17, i * 5), png.GetPixel(i Mod 5, i \ 5)) : Next
        End Using
        AssertSucceeded()
    End Sub

    <Theory>
    <InlineData("/SAE")>
    <InlineData("/SAM")>
    <InlineData("/SAP")>
    Public Sub EmptyClipboardWritesNothing(switchName As String)
        Dim outFile = Path.Combine(WorkDir, "o.out")
        RunXlsupp(switchName, outFile)
        Assert.False(File.Exists(outFile))
        Dim values = ShellValues()
        Assert.False(values.ContainsKey("Success"))
        Assert.Equal("0", values("Active"))
    End Sub

End Class
