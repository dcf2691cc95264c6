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
        Dim args As String = If(drawing Is Nothing, "", """" & drawing & """ ") & """" & Path.Combine(PlugDir, "xl2cad.dll") & """"
        Return Run(StartInfo(Path.Combine(PlugDir, "CadHost.exe"), args), lines)
    End Function

    Public Function Run(psi As ProcessStartInfo, lines As String()) As String
        Dim sb As New StringBuilder
        Using p As New System.Diagnostics.Process
            p.StartInfo = psi
            AddHandler p.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing Then SyncLock sb : sb.AppendLine(e.Data) : End SyncLock
            AddHandler p.ErrorDataReceived, Sub(s, e) If e.Data IsNot Nothing Then SyncLock sb : sb.AppendLine(e.Data) : End SyncLock
            p.Start()
            p.BeginOutputReadLine()
            p.BeginErrorReadLine()
            For Each l In lines
                p.StandardInput.WriteLine(l)
            Next
            p.StandardInput.Close()
            If Not p.WaitForExit(180000) Then p.Kill()
            p.WaitForExit()
        End Using
        SyncLock sb
            Return sb.ToString
        End SyncLock
    End Function
End Class
