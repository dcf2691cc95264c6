' Manages running Excel processes from the editor: Audit kills some outright, while Display lets
' the user pick sessions and asks them to close.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices

Friend Module SecSessions

    ''' <summary>
    ''' A process is killed only when IsInvalid flags its main window title. Each Process object is
    ''' disposed whether it was killed or not.
    ''' </summary>
    Sub Audit()
        Dim KilCtr As Integer = 0
        For Each SubPss As Diagnostics.Process In Diagnostics.Process.GetProcessesByName("EXCEL")
            If SubPss.MainWindowTitle.IsInvalid Then
                SupExtEditor.ActEdt.EchoString("DS> Terminating (" & SubPss.Id & ")", True)
                SubPss.Kill()
                KilCtr += 1
            End If
            SubPss.Dispose()
        Next
        SupExtEditor.ActEdt.EchoString("DS> Terminated (" & KilCtr & ") Untitled Excel Sessions", True)
    End Sub

    Sub Display()

        Dim PssLst As New List(Of String)

        For Each SubPss As Diagnostics.Process In Diagnostics.Process.GetProcessesByName("EXCEL")
            PssLst.Add("{" & SubPss.Id.ToString & "} " & SubPss.MainWindowTitle)
            SubPss.Dispose()
        Next

        If PssLst.Count > 0 Then
            Dim SelTmp = GenSelectMod.SelectItem("Select Sessions To Terminate", PssLst, True)
            If SelTmp.IsValid Then
                ' The picker returns choices joined by "¦", and each entry's id is read back from
                ' the braces written above, so "{4120} Book1" closes process 4120. CloseMainWindow
                ' only requests closing.
                For Each VarStr As String In New List(Of String)(SelTmp.Split(CChar("¦")))
                    Dim XlsPss As Diagnostics.Process = Diagnostics.Process.GetProcessById(VarStr.Extract("{", "}").ToInteger)
                    XlsPss.CloseMainWindow()
                    XlsPss.Dispose()
                Next
            End If
        Else
            MsgBox("No Running Sessions Detected", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "XL2CAD")
        End If

    End Sub


End Module
