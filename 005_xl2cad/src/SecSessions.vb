' Lists and closes running Excel processes found by the process name EXCEL. Audit kills every such
' process whose MainWindowTitle is IsInvalid and echoes each id plus a final count, while Display
' shows every session as "{id} title", lets the user pick, and asks only the picked ones to close.
Imports Bricscad.ApplicationServices
Imports System.Windows.Forms

Module SecSessions
    Public Sub Audit()
        Dim term As Integer = 0
        Dim lst As Process() = Process.GetProcessesByName("EXCEL")
        For Each ps As Process In lst
            If ps.MainWindowTitle.IsInvalid Then
                ActEdt.EchoString("DS> Terminating (" & ps.Id & ")", True)
                ' Kill ends the process at once, so an open workbook in it gets no chance to save.
                ps.Kill()
                term += 1
            End If
            ' Dispose only frees this Process handle; the Excel process itself keeps running.
            ps.Dispose()
        Next
        ActEdt.EchoString("DS> Terminated (" & term & ") Untitled Excel Sessions", True)
    End Sub

    Public Sub Display()
        Dim lst As New List(Of String)
        Dim lp As Process() = Process.GetProcessesByName("EXCEL")
        For Each pr As Process In lp
            lst.Add("{" + pr.Id.ToString + "} " + pr.MainWindowTitle)
            pr.Dispose()
        Next
        If lst.Count > 0 Then
            Dim sel As String = SelectItem("Select Sessions To Terminate", lst, True)
            If sel.IsValid Then
                ' Picked entries come back joined by "¦", so "{120} Book1¦{88} Sales" gives two
                ' entries.
                Dim spl As New List(Of String)(sel.Split("¦"c))
                Dim num, tgt As String
                Dim p As Process
                For Each tgt In spl
                    num = tgt.Extract("{", "}")
                    ' The id between the braces is parsed back to an integer; GetProcessById
                    ' throws if that process has exited since the list was built.
                    p = Process.GetProcessById(num.ToInteger)
                    ' CloseMainWindow sends a close request rather than killing, so Excel can
                    ' still prompt to save.
                    p.CloseMainWindow()
                    p.Dispose()
                Next
            End If
        Else
            MsgBox("No Running Sessions Detected", MsgBoxStyle.Information, "XL2CAD")
        End If
    End Sub
End Module
