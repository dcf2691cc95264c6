Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports Teigha.DatabaseServices

' Bitmap load/save through memory streams, so image files are never left locked; drawing previews.
Public Module SupExtImage

    ' Loads a picture into a new Bitmap that does not hold the file open (Nothing when unreadable).
    Public Function LoadByStream(FilNam As String) As Bitmap
        If Not File.Exists(FilNam) Then Return Nothing
        Try
            Using MemStr As New MemoryStream(File.ReadAllBytes(FilNam))
                Using SrcImg As Image = Image.FromStream(MemStr)
                    Return New Bitmap(SrcImg)
                End Using
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ' Saves a bitmap in the format its file extension names, replacing the file's bytes.
    Public Sub SaveByStream(SrcBmp As Bitmap, FilNam As String)
        Dim ImgFmt As ImageFormat
        Select Case Path.GetExtension(FilNam).ToLowerInvariant
            Case ".jpg", ".jpeg" : ImgFmt = ImageFormat.Jpeg
            Case ".bmp" : ImgFmt = ImageFormat.Bmp
            Case ".gif" : ImgFmt = ImageFormat.Gif
            Case ".tif", ".tiff" : ImgFmt = ImageFormat.Tiff
            Case Else : ImgFmt = ImageFormat.Png
        End Select
        Using MemStr As New MemoryStream
            SrcBmp.Save(MemStr, ImgFmt)
            File.WriteAllBytes(FilNam, MemStr.ToArray)
        End Using
    End Sub

    ' Preview picture stored in a drawing on disk (a copy), or Nothing when it has none or cannot
    ' be read.
    Public Function DwgThumbImage(DwgFil As String) As Bitmap
        If String.IsNullOrEmpty(DwgFil) OrElse Not File.Exists(DwgFil) Then Return Nothing
        Try
            Using SidDbs As New Database(False, True)
                SidDbs.ReadDwgFile(DwgFil, FileShare.ReadWrite, True, "")
                Dim ThmBmp As Bitmap = SidDbs.ThumbnailBitmap
                If ThmBmp Is Nothing Then Return Nothing
                Return New Bitmap(ThmBmp)
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module
