Imports System.IO
Imports System.Reflection
Imports sysdg = System.Drawing
Partial Public NotInheritable Class AppAbout

    ''' <summary>
    ''' The editor's theme is applied before any label text is set.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) = True Then
            SetDark(Me)
        End If

        '--- Retrieve values stored in 'AssemblyInfo.vb' 

        '--- Window Title
        Dim WinTit As String
        Dim ProNam As String = My.Application.Info.Title
        ' An empty Title falls back to the assembly name minus its last dotted part, so "Foo.Bar"
        ' gives "About Foo".
        If ProNam <> "" Then
            WinTit = My.Application.Info.Title
        Else
            WinTit = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", WinTit)

        '--- Dialog to display Product Name. {This is set in Project>>Properties>>Application>>Assembly Information}
        PrdNam.Text = My.Application.Info.ProductName

        '--- Dialog to display Version
        '--- !!! Version does not change for all assemblies so using 'FileVersion' instead. Optionally stamp version with FileVersion !!!
        '--- !!!  https://msdn.microsoft.com/en-us/library/system.diagnostics.fileversioninfo.fileversion(v=vs.110).aspx !!!

        Dim DllLoc As String = Assembly.GetExecutingAssembly().Location

        ' This is the Win32 file version of the DLL on disk, not the assembly version.
        Dim DllInf As FileVersionInfo = FileVersionInfo.GetVersionInfo(DllLoc)
        FilVer.Text = String.Format("Version {0}", DllInf.FileVersion.ToString)

        '---------------------------------------------------------------------------------
        '--- Last Modified displayed is for the actual compiled dll and NOT this module
        '--- and only works for dlls built and installed to local file system.
        '--- https://msdn.microsoft.com/en-us/library/system.io.fileinfo.lastwritetime.aspx
        '---------------------------------------------------------------------------------
        Dim FilInf As New System.IO.FileInfo(DllLoc)
        ' Local time in the current culture's format.
        DllDat.Text = FilInf.LastWriteTime.ToString()

        ' Labels are capped at 17 pixels high, so long text shows one line only.
        CpyWrt.Text = My.Application.Info.Copyright
        ComNam.Text = My.Application.Info.CompanyName
        PrdDes.Text = My.Application.Info.Description

    End Sub

    ''' <summary>
    ''' This button is also the CancelButton, so Esc closes the dialog too.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
