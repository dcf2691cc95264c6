' Stand-in for the CAD host's COM automation server "BricscadApp.AcadApplication" (a second, hidden
' CAD instance); not the real product. Each Documents.Open starts "mono CadHost.exe <drawing>" from the
' folder of CadApi.dll; that host autoloads the registered plug-in, so its startup update runs on the
' drawing. Close(True) sends QSAVE and QUIT, Close(False) sends QUIT. The instance's output is relayed
' to this process's standard output with the prefix "[2] ".

Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO

Namespace CadHostStandIn

    <System.Runtime.InteropServices.ProgId("BricscadApp.AcadApplication")>
    <System.Runtime.InteropServices.ComVisible(True)>
    Public Class SecondInstanceApplication

        Private ReadOnly Docs As SecondInstanceDocuments

        Public Sub New()
            Docs = New SecondInstanceDocuments()
        End Sub

        Public Property Visible As Boolean

        Public ReadOnly Property Documents As SecondInstanceDocuments
            Get
                Return Docs
            End Get
        End Property

        ''' <summary>Ends every instance still running (without saving).</summary>
        Public Sub Quit()
            For Each d As SecondInstanceDocument In Docs.OpenDocuments.ToArray()
                d.Close(False)
            Next
        End Sub

    End Class

    Public Class SecondInstanceDocuments

        Friend ReadOnly OpenDocuments As New List(Of SecondInstanceDocument)

        Friend Sub New()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return OpenDocuments.Count
            End Get
        End Property

        ''' <summary>Starts a hidden host on the drawing; a missing file throws like COM.</summary>
        Public Function Open(name As String, Optional [ReadOnly] As Object = Nothing, Optional password As Object = Nothing) As SecondInstanceDocument
            Dim full As String = Path.GetFullPath(name)
            If Not File.Exists(full) Then
                Throw New System.Runtime.InteropServices.COMException("File not found: " & name, &H80070002)
            End If
            Dim doc As New SecondInstanceDocument(Me, full)
            OpenDocuments.Add(doc)
            Return doc
        End Function

    End Class

    Public Class SecondInstanceDocument

        Private ReadOnly Owner As SecondInstanceDocuments
        Private ReadOnly Path As String
        Private ReadOnly Proc As Process

        Friend Sub New(owner As SecondInstanceDocuments, fullPath As String)
            Me.Owner = owner
            Path = fullPath
            Dim dir As String = System.IO.Path.GetDirectoryName(GetType(SecondInstanceDocument).Assembly.Location)
            Dim exe As String = System.IO.Path.Combine(dir, "CadHost.exe")
            HostRegistry.Flush()
            Dim psi As New ProcessStartInfo("mono", """" & exe & """ """ & fullPath & """")
            psi.UseShellExecute = False
            psi.RedirectStandardInput = True
            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True
            psi.CreateNoWindow = True
            psi.WorkingDirectory = System.IO.Path.GetDirectoryName(fullPath)
            If String.IsNullOrEmpty(Environment.GetEnvironmentVariable("MONO_IOMAP")) Then psi.EnvironmentVariables("MONO_IOMAP") = "all"
            Proc = New Process With {.StartInfo = psi}
            AddHandler Proc.OutputDataReceived, AddressOf Relay
            AddHandler Proc.ErrorDataReceived, AddressOf RelayError
            Proc.Start()
            Proc.BeginOutputReadLine()
            Proc.BeginErrorReadLine()
        End Sub

        Private Sub Relay(sender As Object, e As DataReceivedEventArgs)
            If e.Data IsNot Nothing Then Host.Out("[2] " & e.Data & vbLf)
        End Sub

        Private Sub RelayError(sender As Object, e As DataReceivedEventArgs)
            If e.Data IsNot Nothing Then Console.Error.WriteLine("[2] " & e.Data)
        End Sub

        Public ReadOnly Property FullName As String
            Get
                Return Path
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return System.IO.Path.GetFileName(Path)
            End Get
        End Property

        ''' <summary>Close(True) saves first; waits until the instance has ended.</summary>
        Public Sub Close(Optional saveChanges As Object = Nothing, Optional fileName As Object = Nothing)
            If Not Owner.OpenDocuments.Contains(Me) Then Return
            Owner.OpenDocuments.Remove(Me)
            Dim save As Boolean = False
            If saveChanges IsNot Nothing Then save = CBool(saveChanges)
            Try
                If save Then Proc.StandardInput.WriteLine("QSAVE")
                Proc.StandardInput.WriteLine("QUIT")
                Proc.StandardInput.Close()
            Catch ex As IOException
            End Try
            If Not Proc.WaitForExit(600000) Then
                Proc.Kill()
            End If
            Proc.WaitForExit()
        End Sub

    End Class

End Namespace
