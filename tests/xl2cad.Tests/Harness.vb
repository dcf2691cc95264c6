Imports System.Diagnostics
Imports System.Text

''' <summary>
''' Runs the programs as their users do: the CAD host stand-in with the plug-in and a drawing, its
''' commands and answers typed on standard input; the Excel stand-in with a workbook. Each run gets
''' its own HOME, so the registry (Mono keeps it under ~/.mono/registry) starts empty.
''' </summary>
Public Class Harness
    Public Shared ReadOnly OutDir As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(Harness).Assembly.Location), ".."))
    Public Shared ReadOnly PlugDir As String = Path.Combine(OutDir, "xl2cad")

    Public ReadOnly Home As String
    Public ReadOnly Work As String

    Public Sub New()
        Work = Path.Combine(Path.GetTempPath(), "xl2cad-test-" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Home = Path.Combine(Work, "home")
        Directory.CreateDirectory(Home)
    End Sub

    ''' <summary>Writes a file under the test's folder and returns its full path.</summary>
    Public Function WriteFile(name As String, text As String) As String
        Dim full As String = Path.Combine(Work, name)
        Directory.CreateDirectory(Path.GetDirectoryName(full))
        File.WriteAllText(full, text)
        Return full
    End Function

    Public Function StartInfo(exe As String, args As String) As ProcessStartInfo
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & args)
        psi.UseShellExecute = False
        psi.RedirectStandardInput = True
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.WorkingDirectory = Work
        psi.EnvironmentVariables("HOME") = Home
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Return psi
    End Function

    ''' <summary>
    ''' Starts the host on a drawing with the plug-in, types the lines, and returns all it printed.
    ''' </summary>
    Public Function RunHost(drawing As String, ParamArray lines As String()) As String
        Return Run(HostInfo(drawing), lines)
    End Function

    Public Function Run(psi As ProcessStartInfo, lines As String()) As String
        Dim sb As New StringBuilder
        Using p As New System.Diagnostics.Process
            p.StartInfo = psi
            Dim outEnd As New Threading.ManualResetEvent(False), errEnd As New Threading.ManualResetEvent(False)
            AddHandler p.OutputDataReceived, Sub(s, e) Collect(sb, e.Data, outEnd)
            AddHandler p.ErrorDataReceived, Sub(s, e) Collect(sb, e.Data, errEnd)
            p.Start()
            p.BeginOutputReadLine()
            p.BeginErrorReadLine()
            For Each l In lines
                p.StandardInput.WriteLine(l)
            Next
            p.StandardInput.Close()
            ' A program the host started (Excel) may hold the output pipes open after the host has
            ' ended, so the end of the output is waited for only a little after the host's exit.
            Dim watch As Stopwatch = Stopwatch.StartNew
            Do Until p.HasExited OrElse watch.ElapsedMilliseconds > 180000
                Threading.Thread.Sleep(50)
            Loop
            If Not p.HasExited Then p.Kill()
            Threading.WaitHandle.WaitAll({outEnd, errEnd}, 3000)
        End Using
        SyncLock sb
            Return sb.ToString
        End SyncLock
    End Function

    Private Shared Sub Collect(sb As StringBuilder, line As String, ended As Threading.ManualResetEvent)
        If line Is Nothing Then ended.Set() : Return
        SyncLock sb
            sb.AppendLine(line)
        End SyncLock
    End Sub

    ''' <summary>The host's start info with the plug-in of the folder plug (the build's by default), as RunHost starts it.</summary>
    Public Function HostInfo(drawing As String, Optional plug As String = Nothing) As ProcessStartInfo
        plug = If(plug, PlugDir)
        Dim args As String = If(drawing Is Nothing, "", """" & drawing & """ ") & """" & Path.Combine(plug, "xl2cad.dll") & """"
        Return StartInfo(Path.Combine(plug, "CadHost.exe"), args)
    End Function

    ''' <summary>A copy of the plug-in folder (with its Data) under the test's folder.</summary>
    Public Function CopyPlugIn() As String
        Dim plug As String = Path.Combine(Work, "plug")
        For Each f In Directory.GetFiles(PlugDir, "*", SearchOption.AllDirectories)
            Dim copy As String = Path.Combine(plug, f.Substring(PlugDir.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(copy))
            File.Copy(f, copy)
        Next
        Return plug
    End Function

    ''' <summary>
    ''' Puts a recording "xdg-open" first on the program's PATH, so each file or address handed to
    ''' the desktop shell is printed as "[opened] target" instead of opened.
    ''' </summary>
    Public Function WithShellRecorder(psi As ProcessStartInfo) As ProcessStartInfo
        Dim script As String = WriteFile("shell/xdg-open", "#!/bin/sh" & vbLf & "echo ""[opened] $1""" & vbLf)
        Using p As System.Diagnostics.Process = System.Diagnostics.Process.Start(New ProcessStartInfo("chmod", "+x """ & script & """") With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
        psi.EnvironmentVariables("PATH") = Path.GetDirectoryName(script) & ":" & Environment.GetEnvironmentVariable("PATH")
        Return psi
    End Function

    ''' <summary>Starts the EXCEL stand-in (this HOME) on a workbook with a selection; returns once it answers.</summary>
    Public Function StartExcel(book As String, selection As String) As System.Diagnostics.Process
        Dim psi As ProcessStartInfo = StartInfo(Path.Combine(OutDir, "excel", "Excel.exe"), """" & book & """ """ & selection & """")
        psi.FileName = Path.Combine(OutDir, "excel", "EXCEL")
        psi.RedirectStandardInput = False : psi.RedirectStandardOutput = False : psi.RedirectStandardError = False
        Dim p As System.Diagnostics.Process = System.Diagnostics.Process.Start(psi)
        ExcelClient.ExcelConnector.Connect(p.Id, 60000)
        Return p
    End Function

    ''' <summary>The Application of the running EXCEL of this id, late-bound as the plug-in sees it.</summary>
    Public Shared Function ExcelApp(p As System.Diagnostics.Process) As Object
        Return New ExcelClient.ExcelApplicationClass(ExcelClient.ExcelConnector.Connect(p.Id, 30000))
    End Function

    ''' <summary>The EXCEL stand-ins running under this HOME (started by the test or by the programs).</summary>
    Public Function ExcelProcesses() As List(Of System.Diagnostics.Process)
        Dim found As New List(Of System.Diagnostics.Process)
        For Each p As System.Diagnostics.Process In System.Diagnostics.Process.GetProcessesByName("EXCEL")
            Try
                If (ChrW(0) & File.ReadAllText("/proc/" & p.Id & "/environ")).Contains(ChrW(0) & "HOME=" & Home & ChrW(0)) Then found.Add(p)
            Catch
            End Try
        Next
        Return found
    End Function

    ''' <summary>Ends every EXCEL stand-in running under this HOME.</summary>
    Public Sub StopExcel()
        For Each p As System.Diagnostics.Process In ExcelProcesses()
            Try
                p.Kill() : p.WaitForExit()
            Catch
            End Try
        Next
    End Sub
End Class
