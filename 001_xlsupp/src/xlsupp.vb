' Saves the picture on the Windows clipboard to a file and reports the outcome in the current
' user's registry. Main reads a switch and a file name, calls one save routine, writes Success=1
' when it succeeds, and writes Active=0 whenever any argument was given. Enhanced-metafile data is
' read through user32 and gdi32 calls while the clipboard is held open, and GDI+ converts it to
' placeable WMF bytes when WMF output is wanted. Bitmap data goes through the Windows Forms
' clipboard instead. /MAI saves the clipboard as WMF to a temporary file, then draws that file
' into a PNG.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Module xlsupp
    ''' <summary>
    ''' Bit flags for GdipEmfToWmfBits, which may be combined with Or.
    ''' </summary>
    Private Enum EmfToWmfBitsFlags
        EmfToWmfBitsFlagsDefault = &H0
        EmfToWmfBitsFlagsEmbedEmf = &H1
        EmfToWmfBitsFlagsIncludePlaceable = &H2
        EmfToWmfBitsFlagsNoXORClip = &H4
    End Enum
    Private Const MM_HIMETRIC As Integer = 3
    Private Const MM_ISOTROPIC As Integer = 7
    Private Const MM_ANISOTROPIC As Integer = 8
    ''' <summary>
    ''' Standard clipboard format numbers passed to IsClipboardFormatAvailable and GetClipboardData.
    ''' </summary>
    Private Const CF_METAFILEPICT As UInteger = 3
    Private Const CF_ENHMETAFILE As UInteger = 14
    Private Declare Function GetActiveWindow Lib "user32" Alias _
    "GetActiveWindow" () As IntPtr
    Private Declare Function IsClipboardFormatAvailable Lib _
    "user32" Alias "IsClipboardFormatAvailable" (ByVal wFormat  _
    As UInteger) As Integer

    <DllImport("user32.dll")> _
    Private Function CloseClipboard() As Boolean
    End Function
    <DllImport("gdi32.dll")> _
    Private Function CopyEnhMetaFile(ByVal hemfSrc As IntPtr, ByVal lpszFile As [String]) As IntPtr
    End Function
    <DllImport("gdi32.dll")> _
    Private Sub DeleteEnhMetaFile(ByVal _hEmf As IntPtr)
    End Sub
    <DllImport("user32.dll")> _
    Private Function GetClipboardData(ByVal uFormat As UInteger) As IntPtr
    End Function
    <DllImport("gdiplus.dll")> _
    Private Function GdipEmfToWmfBits(ByVal _hEmf As IntPtr, ByVal _bufferSize As UInteger, ByVal _buffer As Byte(), ByVal _mappingMode As Integer, ByVal _flags As EmfToWmfBitsFlags) As UInteger
    End Function
    <DllImport("user32.dll")> _
    Private Function OpenClipboard(ByVal hWnd As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Converts the metafile to placeable WMF bytes in two calls, as SaveClipAsWmf also does
    ''' inline. The handle it takes is deleted in Finally, even if a call throws.
    ''' </summary>
    Private Function GetWmfByteArray(ByVal SrcMet As Metafile) As Byte()
        Dim _henhmetafile As IntPtr = SrcMet.GetHenhmetafile()
        Dim convertedDataSize As UInteger

        Try
            ' A first call with a zero size and no buffer returns only the byte count needed. The
            ' second call fills a buffer of exactly that size.
            convertedDataSize = GdipEmfToWmfBits(_henhmetafile, 0, Nothing, xlsupp.MM_ISOTROPIC, xlsupp.EmfToWmfBitsFlags.EmfToWmfBitsFlagsIncludePlaceable)

            Dim _buffer As Byte() = New Byte(convertedDataSize - 1) {}

            GdipEmfToWmfBits(_henhmetafile, convertedDataSize, _buffer, xlsupp.MM_ISOTROPIC, xlsupp.EmfToWmfBitsFlags.EmfToWmfBitsFlagsIncludePlaceable)
            Return _buffer
        Finally
            DeleteEnhMetaFile(_henhmetafile)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only if the clipboard opened, held enhanced-metafile data, and that data was
    ''' copied to FilNam.
    ''' </summary>
    Public Function SaveClipAsEmf(ByVal FilNam As String) As Boolean
        Dim ReturnClip As Boolean
        ReturnClip = False
        If OpenClipboard(GetActiveWindow()) Then
            If IsClipboardFormatAvailable(CF_ENHMETAFILE) Then
                Dim hEmf As IntPtr
                ' The clipboard owns the handle from GetClipboardData. With a Nothing file name,
                ' the copy is made in memory, so it stays usable and can be freed here.
                hEmf = CopyEnhMetaFile(GetClipboardData(CF_ENHMETAFILE), Nothing)
                Dim hEmfDest As IntPtr
                Dim c As IntPtr = New System.IntPtr(0)
                If Not hEmf.Equals(c) Then
                    ' Copying to a named file writes the EMF to disk. Deleting the returned handle
                    ' then frees only the handle, and the file stays.
                    hEmfDest = CopyEnhMetaFile(hEmf, FilNam)
                    c = New System.IntPtr(0)
                    If Not hEmfDest.Equals(c) Then
                        DeleteEnhMetaFile(hEmfDest)
                        ReturnClip = True
                    End If
                    DeleteEnhMetaFile(hEmf)
                End If
            End If
            CloseClipboard()
        End If
        Return ReturnClip
    End Function

    ''' <summary>
    ''' Returns True only when the clipboard held enhanced-metafile data and its copy could be made.
    ''' The bytes are converted and written to FilNam.
    ''' </summary>
    Public Function SaveClipAsWmf(ByVal FilNam As String) As Boolean
        Dim ReturnClip As Boolean
        ReturnClip = False
        If OpenClipboard(GetActiveWindow()) Then
            If IsClipboardFormatAvailable(CF_ENHMETAFILE) Then
                Dim hEmf As IntPtr
                hEmf = CopyEnhMetaFile(GetClipboardData(CF_ENHMETAFILE), Nothing)
                If Not hEmf = IntPtr.Zero Then
                    ' Wraps the memory copy so that GDI+ can supply the EMF handle the conversion
                    ' needs.
                    Using SrcMet As Metafile = New Metafile(hEmf, True)
                        Dim convertedDataSize As UInteger
                        Dim WmfByteArr As Byte()
                        Dim _henhmetafile As IntPtr = SrcMet.GetHenhmetafile()
                        ' Same size-then-fill sequence as GetWmfByteArray, using isotropic
                        ' mapping. The placeable header lets the saved WMF carry its own bounds.
                        convertedDataSize = GdipEmfToWmfBits(_henhmetafile, 0, Nothing, xlsupp.MM_ISOTROPIC, xlsupp.EmfToWmfBitsFlags.EmfToWmfBitsFlagsIncludePlaceable)
                        WmfByteArr = New Byte(convertedDataSize - 1) {}
                        GdipEmfToWmfBits(_henhmetafile, convertedDataSize, WmfByteArr, xlsupp.MM_ISOTROPIC, xlsupp.EmfToWmfBitsFlags.EmfToWmfBitsFlagsIncludePlaceable)
                        ' FileMode.Create overwrites an existing file, such as the empty temporary
                        ' file made for /MAI.
                        Using WmfFileStream As FileStream = New FileStream(FilNam, FileMode.Create)
                            WmfFileStream.Write(WmfByteArr, 0, WmfByteArr.Length)
                            WmfFileStream.Close()
                        End Using
                    End Using
                    DeleteEnhMetaFile(hEmf)
                    ReturnClip = True
                End If
            End If
            CloseClipboard()
        End If
        Return ReturnClip
    End Function

    ''' <summary>
    ''' Uses the Windows Forms clipboard, which needs the single-threaded apartment that Main
    ''' declares. Returns False when there is no data object or no bitmap.
    ''' </summary>
    Public Function SaveClipAsPng(ByVal FilNam As String) As Boolean
        Dim ReturnClip As Boolean
        ReturnClip = False
        If Not System.Windows.Forms.Clipboard.GetDataObject() Is Nothing Then
            Dim data As System.Windows.Forms.IDataObject = System.Windows.Forms.Clipboard.GetDataObject()

            If (data.GetDataPresent(System.Windows.Forms.DataFormats.Bitmap)) Then
                ' Passing True lets a convertible format be returned as a bitmap. Disposing the
                ' image releases it after it is saved.
                Using newImage As System.Drawing.Image = CType(data.GetData(System.Windows.Forms.DataFormats.Bitmap, True), System.Drawing.Image)
                    newImage.Save(FilNam, System.Drawing.Imaging.ImageFormat.Png)
                End Using
                ReturnClip = True
            End If
        End If
        Return ReturnClip
    End Function

    ''' <summary>
    ''' Rasterises a metafile file to PNG at SclFac times its size. For example, a 400×300 picture
    ''' with SclFac 1.5 gives a 600×450 bitmap.
    ''' </summary>
    Public Function SaveWmfAsPng(ByVal WmfFil As String, ByVal BmpFil As String, ByVal SclFac As Double) As Boolean
        Dim ReturnClip As Boolean
        ReturnClip = False
        ' FromFile keeps the file locked until disposal. Using releases it, so Main can then
        ' delete the temporary file.
        Using WmfImg As Image = Image.FromFile(WmfFil)
            Dim BmpWdt As Integer
            ' Converting the Double to Int32 rounds to the nearest whole number. For example, 333
            ' × 1.5 = 499.5 rounds to 500.
            BmpWdt = CType(WmfImg.Width * SclFac, Int32)
            Dim BmpHgt As Integer
            BmpHgt = CType(WmfImg.Height * SclFac, Int32)
            Using BmpImg As Bitmap = New Bitmap(BmpWdt, BmpHgt)
                Using BmpGfx As Graphics = Graphics.FromImage(BmpImg)
                    BmpGfx.InterpolationMode = InterpolationMode.HighQualityBilinear
                    ' A new Bitmap starts fully transparent. Filling it white first gives any area
                    ' the metafile leaves undrawn a white background in the PNG.
                    BmpGfx.FillRectangle(Brushes.White, 0, 0, BmpImg.Width, BmpImg.Height)
                    ' The whole picture into the whole bitmap. libgdiplus (Mono) draws a metafile only
                    ' through this overload; the one with a source rectangle returns NotImplemented.
                    BmpGfx.DrawImage(WmfImg, New Rectangle(0, 0, BmpImg.Width, BmpImg.Height))
                    BmpImg.Save(BmpFil, ImageFormat.Png)
                    ReturnClip = True
                End Using
            End Using
        End Using
        Return ReturnClip
    End Function

    ''' <summary>
    ''' Writes under HKEY_CURRENT_USER, in the area where VB's SaveSetting stores values. This is
    ''' where the caller reads Success and Active.
    ''' </summary>
    Public Sub SetRegValue(ByVal KeyNam As String, ByVal KeyVal As String)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\XL2CAD\Shell", KeyNam, KeyVal)
    End Sub

    ''' <summary>
    ''' STAThread is required for the Windows Forms clipboard used by SaveClipAsPng.
    ''' </summary>
    <STAThread()> _
    Sub Main()
        ' With no arguments, nothing is saved and no registry value is written.
        If My.Application.CommandLineArgs.Count > 0 Then
            Select Case My.Application.CommandLineArgs(0)
                Case "/SAE"
                    ' A missing file argument or any failure throws, and the exception is caught
                    ' here. In that case Success is not written, but Active is still set to 0.
                    Try
                        Dim FilNam As String
                        FilNam = My.Application.CommandLineArgs(1)
                        If SaveClipAsEmf(FilNam) Then
                            SetRegValue("Success", "1")
                        End If
                    Catch ex As Exception
                    End Try
                Case "/SAM"
                    Try
                        Dim FilNam As String
                        FilNam = My.Application.CommandLineArgs(1)
                        If SaveClipAsWmf(FilNam) Then
                            SetRegValue("Success", "1")
                        End If
                    Catch ex As Exception
                    End Try
                Case "/SAP"
                    Try
                        Dim FilNam As String
                        FilNam = My.Application.CommandLineArgs(1)
                        If SaveClipAsPng(FilNam) Then
                            SetRegValue("Success", "1")
                        End If
                    Catch ex As Exception
                    End Try
                Case "/MAI"
                    Try
                        Dim BmpFil As String = My.Application.CommandLineArgs(1)
                        ' GetTempFileName creates an empty file with a unique name. SaveClipAsWmf
                        ' then overwrites it.
                        Dim WmfFil As String = System.IO.Path.GetTempFileName()
                        If SaveClipAsWmf(WmfFil) Then
                            If SaveWmfAsPng(WmfFil, BmpFil, 1.0) Then
                                SetRegValue("Success", "1")
                            End If
                        End If
                        ' Reached only if neither save threw.
                        System.IO.File.Delete(WmfFil)
                    Catch ex As Exception
                    End Try
            End Select
            ' Runs after every switch, including an unrecognised one.
            SetRegValue("Active", "0")
        End If
    End Sub

End Module
