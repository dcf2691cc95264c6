' Stand-in for the System.Diagnostics.Process members the plug-in calls; not the real product.
' Mono reports no main window (title or handle) for a process on Linux, so for an EXCEL stand-in the
' title is asked from that process (its window's caption while it is visible, else empty) and
' CloseMainWindow asks it to close. Linked into the plug-in (root namespace, no Namespace line) so the
' code's unqualified Process calls bind here before its Imports; everything else is passed on.

''' <summary>A process as the plug-in sees it: System.Diagnostics.Process, with Excel's window.</summary>
Friend Class Process
    Private ReadOnly _Proc As System.Diagnostics.Process

    Private Sub New(Proc As System.Diagnostics.Process)
        _Proc = Proc
    End Sub

    Public Shared Function GetProcessesByName(ProcessName As String) As Process()
        Return Array.ConvertAll(System.Diagnostics.Process.GetProcessesByName(ProcessName), Function(P) New Process(P))
    End Function

    Public Shared Function GetProcessById(ProcessId As Integer) As Process
        Return New Process(System.Diagnostics.Process.GetProcessById(ProcessId))
    End Function

    Public Shared Function Start(FileName As String) As System.Diagnostics.Process
        Return System.Diagnostics.Process.Start(FileName)
    End Function

    Public Shared Function Start(StartInfo As System.Diagnostics.ProcessStartInfo) As System.Diagnostics.Process
        Return System.Diagnostics.Process.Start(StartInfo)
    End Function

    Public ReadOnly Property Id As Integer
        Get
            Return _Proc.Id
        End Get
    End Property

    Public ReadOnly Property MainWindowTitle As String
        Get
            Dim App As ExcelStub.ExlApplication = ExcelApp()
            If App Is Nothing Then Return _Proc.MainWindowTitle
            Return If(App.Visible, App.Caption, "")
        End Get
    End Property

    Public Function CloseMainWindow() As Boolean
        Dim App As ExcelStub.ExlApplication = ExcelApp()
        If App Is Nothing Then Return _Proc.CloseMainWindow()
        App.Quit()
        Return True
    End Function

    Public Sub Kill()
        _Proc.Kill()
    End Sub

    ' The Excel stand-in's Application when this process is one, else Nothing.
    Private Function ExcelApp() As ExcelStub.ExlApplication
        If Not String.Equals(_Proc.ProcessName, "EXCEL", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Return ExcelClient.ExcelConnector.Connect(_Proc.Id, 5000)
    End Function
End Class
