' Stand-in for System.Windows.Forms.Clipboard (the Win32 clipboard as WinForms reads it), for xlsupp
' /SAP alone; not the real class. Compiled into xlsupp, it wins over the referenced WinForms type of
' the same name. The clipboard is the Win32 stand-in's folder ($WIN32_CLIPBOARD, or
' $HOME/.win32-clipboard): a bitmap is on it when CF_BITMAP.bmp (any image file) is there.
Namespace Global.System.Windows.Forms
    Public NotInheritable Class Clipboard
        Public Shared Function GetDataObject() As IDataObject
            Dim Dir As String = Environment.GetEnvironmentVariable("WIN32_CLIPBOARD")
            If String.IsNullOrEmpty(Dir) Then Dir = IO.Path.Combine(If(Environment.GetEnvironmentVariable("HOME"), "."), ".win32-clipboard")
            Dim BmpFil As String = IO.Path.Combine(Dir, "CF_BITMAP.bmp")
            If Not IO.File.Exists(BmpFil) Then Return New DataObject()
            Return New DataObject(DataFormats.Bitmap, New Drawing.Bitmap(BmpFil))
        End Function
    End Class
End Namespace
