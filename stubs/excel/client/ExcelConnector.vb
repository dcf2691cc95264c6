' Stand-in for COM activation of Excel (starting or finding the EXCEL process and reaching it over IPC); not the real product.
Imports System.Collections
Imports System.IO
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Ipc
Imports System.Threading
Imports ExcelStub

''' <summary>Starts a new EXCEL process or finds a running one, and connects to its Application object.</summary>
Public Module ExcelConnector
    Private ReadOnly _Gate As New Object
    Private _Registered As Boolean = False

    ''' <summary>The folder holding EXCEL and Excel.exe: %XL2CAD_EXCEL_DIR%, else ../excel beside this assembly.</summary>
    Public Function ExcelFolder() As String
        Dim Env As String = Environment.GetEnvironmentVariable("XL2CAD_EXCEL_DIR")
        If Not String.IsNullOrEmpty(Env) Then Return Env
        Dim Here As String = Path.GetDirectoryName(GetType(ExcelConnector).Assembly.Location)
        Return Path.GetFullPath(Path.Combine(Here, "..", "excel"))
    End Function

    Private Sub EnsureChannel()
        SyncLock _Gate
            If _Registered Then Exit Sub
            Dim Props As New Hashtable
            Props("name") = "xl2cad-excel-client"
            ChannelServices.RegisterChannel(New IpcClientChannel(Props, New BinaryClientFormatterSinkProvider), False)
            _Registered = True
        End SyncLock
    End Sub

    ''' <summary>The remote Application of the EXCEL process with this id; waits until it answers.</summary>
    Public Function Connect(Pid As Integer, TimeoutMs As Integer) As ExlApplication
        EnsureChannel()
        Dim Url As String = "ipc://" & ExcelMain.PortPrefix & Pid & "/" & ExcelMain.ObjectUri
        Dim Watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew
        Do
            Try
                Dim App As ExlApplication = DirectCast(Activator.GetObject(GetType(ExlApplication), Url), ExlApplication)
                Dim Probe As String = App.Version
                Return App
            Catch Ex As Exception
                If Watch.ElapsedMilliseconds > TimeoutMs Then Return Nothing
                Try
                    If Process.GetProcessById(Pid).HasExited Then Return Nothing
                Catch
                    Return Nothing
                End Try
                Thread.Sleep(100)
            End Try
        Loop
    End Function

    ''' <summary>Starts a new hidden EXCEL (as COM does, with /automation) and connects to it.</summary>
    Public Function Launch() As ExlApplication
        Dim Dir As String = ExcelFolder()
        Dim Exe As String = Path.Combine(Dir, "Excel.exe")
        Dim Host As String = Path.Combine(Dir, "EXCEL")
        If Not File.Exists(Host) Then Host = "mono"
        ' Started apart from the caller's console, as COM starts Excel: its output goes nowhere, so it
        ' holds no pipe of the caller open after the caller has ended.
        Dim Psi As New ProcessStartInfo("/bin/sh", "-c 'exec """ & Host & """ """ & Exe & """ /automation >/dev/null 2>&1 </dev/null'") With {.UseShellExecute = False}
        Dim Proc As Process = Process.Start(Psi)
        Dim App As ExlApplication = Connect(Proc.Id, 60000)
        If App Is Nothing Then Throw New Exception("Cannot create ActiveX component.")
        Return App
    End Function

    ''' <summary>The most recently started running EXCEL; Nothing when none answers.</summary>
    Public Function Attach() As ExlApplication
        Dim Procs As New List(Of Process)(Process.GetProcessesByName("EXCEL"))
        Procs.Sort(Function(A, B) StartOf(B).CompareTo(StartOf(A)))
        For Each Proc As Process In Procs
            ' Like the running object table, which holds one user session's objects, only an EXCEL
            ' of the same user (the same HOME) is found.
            If Not SameUser(Proc) Then Continue For
            ' One just started may not listen yet.
            Dim Age As Double = (Date.Now - StartOf(Proc)).TotalMilliseconds
            Dim App As ExlApplication = Connect(Proc.Id, If(Age < 15000, 15000, 1500))
            If App IsNot Nothing Then Return App
        Next
        Return Nothing
    End Function

    ''' <summary>True for a running process of this user (the same HOME).</summary>
    Public Function SameUser(Proc As Process) As Boolean
        Try
            For Each Entry As String In File.ReadAllText("/proc/" & Proc.Id & "/environ").Split(ChrW(0))
                If Entry.StartsWith("HOME=") Then Return Entry.Substring(5) = Environment.GetEnvironmentVariable("HOME")
            Next
        Catch
        End Try
        ' No environment: a process that has ended (a zombie), or another user's.
        Return False
    End Function

    Private Function StartOf(Proc As Process) As Date
        Try
            Return Proc.StartTime
        Catch
            Return Date.MinValue
        End Try
    End Function
End Module
