' Stand-in for the System.Diagnostics.Process members the plug-in calls, and VB's AppActivate; not the real product.
' Mono reports no main window (title or handle) for a process on Linux, so for an EXCEL stand-in the
' title is asked from that process (its window's caption while it is visible, else empty) and
' CloseMainWindow asks it to close. Mono's shell start finds no program for a document, so a file or
' address handed to the shell goes to the desktop's opener, xdg-open. Linked into the plug-in (root namespace, no Namespace line) so the
' code's unqualified Process calls bind here before its Imports; everything else is passed on.

''' <summary>A process as the plug-in sees it: System.Diagnostics.Process, with Excel's window.</summary>
Friend Class Process
    Private ReadOnly _Proc As System.Diagnostics.Process

    Private Sub New(Proc As System.Diagnostics.Process)
        _Proc = Proc
    End Sub

    ' As in one Windows session, only the processes of this user (the same HOME) are listed. The name
    ' is the kernel's: Mono names a child it started after the program it ran (/bin/sh for an EXCEL
    ' started through the shell).
    Public Shared Function GetProcessesByName(ProcessName As String) As Process()
        Dim Lst As New List(Of Process)
        For Each P As System.Diagnostics.Process In System.Diagnostics.Process.GetProcesses()
            If String.Equals(KernelName(P), ProcessName, StringComparison.OrdinalIgnoreCase) AndAlso ExcelClient.ExcelConnector.SameUser(P) Then Lst.Add(New Process(P))
        Next
        Return Lst.ToArray
    End Function

    Private Shared Function KernelName(P As System.Diagnostics.Process) As String
        Try
            Return IO.File.ReadAllText("/proc/" & P.Id & "/comm").Trim()
        Catch
        End Try
        Try
            Return P.ProcessName
        Catch
            Return ""
        End Try
    End Function

    Public Shared Function GetProcessById(ProcessId As Integer) As Process
        Return New Process(System.Diagnostics.Process.GetProcessById(ProcessId))
    End Function

    ' The shell opens a workbook in Excel: here a visible EXCEL stand-in with that book.
    Public Shared Function Start(FileName As String) As System.Diagnostics.Process
        Select Case IO.Path.GetExtension(FileName).ToLowerInvariant
            Case ".xlsx", ".xlsm", ".xls"
                Dim Dir As String = ExcelClient.ExcelConnector.ExcelFolder()
                ' Apart from the caller's console, so it holds no pipe of the caller open.
                Dim Psi As New System.Diagnostics.ProcessStartInfo("/bin/sh", "-c 'exec """ & IO.Path.Combine(Dir, "EXCEL") & """ """ & IO.Path.Combine(Dir, "Excel.exe") & """ """ & FileName & """ >/dev/null 2>&1 </dev/null'")
                Psi.UseShellExecute = False
                Return System.Diagnostics.Process.Start(Psi)
        End Select
        Return Start(New System.Diagnostics.ProcessStartInfo(FileName))
    End Function

    Public Shared Function Start(StartInfo As System.Diagnostics.ProcessStartInfo) As System.Diagnostics.Process
        Dim Target As String = StartInfo.FileName
        If StartInfo.UseShellExecute AndAlso Environment.OSVersion.Platform = PlatformID.Unix AndAlso Not Target.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then
            StartInfo = New System.Diagnostics.ProcessStartInfo("xdg-open", """" & Target.Replace("\", "/") & """") With {.UseShellExecute = False}
        End If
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

    Public Sub Dispose()
        _Proc.Dispose()
    End Sub

    ' Brings the EXCEL stand-in's window to the front (showing it again activates it).
    Friend Sub ActivateWindow()
        Dim App As ExcelStub.ExlApplication = ExcelApp()
        If App IsNot Nothing Then App.Visible = True
    End Sub

    ' The Excel stand-in's Application when this process is one, else Nothing.
    Private Function ExcelApp() As ExcelStub.ExlApplication
        If Not String.Equals(KernelName(_Proc), "EXCEL", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Return ExcelClient.ExcelConnector.Connect(_Proc.Id, 5000)
    End Function
End Class

''' <summary>
''' AppActivate(Title): Mono's looks only among this process's forms, so a title not found there is
''' looked for among the EXCEL stand-ins' windows (exact title first, then one starting with it).
''' </summary>
Friend Module AppActivateStandIn
    Public Sub AppActivate(Title As String)
        Try
            Microsoft.VisualBasic.Interaction.AppActivate(Title)
            Exit Sub
        Catch Ex As ArgumentException
        End Try
        Dim Found As Process = Nothing
        For Each P As Process In Process.GetProcessesByName("EXCEL")
            Dim Caption As String = P.MainWindowTitle
            If Caption.Length = 0 Then Continue For
            If String.Equals(Caption, Title, StringComparison.OrdinalIgnoreCase) Then Found = P : Exit For
            If Found Is Nothing AndAlso Caption.StartsWith(Title, StringComparison.OrdinalIgnoreCase) Then Found = P
        Next
        If Found Is Nothing Then Throw New ArgumentException("Process '" & Title & "' was not found.")
        Found.ActivateWindow()
    End Sub
End Module
