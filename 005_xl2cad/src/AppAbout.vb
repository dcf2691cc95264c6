Imports System.Reflection
Imports Teigha.DatabaseServices

Public NotInheritable Class AppAbout

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) Then
            SupExtControls.SetDark(Me)
        End If

        Dim ApplicationTitle As String

        'Setup Title
        If My.Application.Info.Title <> "" Then
            ApplicationTitle = My.Application.Info.Title
        Else
            ' With no title set, the caption falls back to the assembly name, and
            ' GetFileNameWithoutExtension drops any text after its last dot.
            ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", ApplicationTitle)
        'Initialize all labels to Assembly information.
        Me.PrdNam.Text = My.Application.Info.ProductName

        '- Find the ProductVersion in the exe and print it
        Dim dllLoc As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        ' The version comes from the DLL file on disk rather than the assembly version attribute,
        ' and the date shown is that file's last write time.
        Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(dllLoc)
        Me.FilVer.Text = String.Format("Version {0}", fvi.FileVersion.ToString())
        Me.DllDat.Text = New System.IO.FileInfo(dllLoc).LastWriteTime.ToString()

        Me.CpyWrt.Text = My.Application.Info.Copyright
        Me.ComNam.Text = My.Application.Info.CompanyName
        Me.PrdDes.Text = My.Application.Info.Description
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
