' Stand-in for the COM calls Mono cannot make: VB's GetObject(, "Excel.Application") and
' Marshal.GetActiveObject / ReleaseComObject / FinalReleaseComObject; not the real product.
' Linked into the plug-in (root namespace, no Namespace line) so the code's unqualified calls bind here
' before its Imports.

''' <summary>GetObject: attaches to the running EXCEL stand-in.</summary>
Public Module ComStandIns
    ''' <summary>GetObject(, "Excel.Application") attaches to the EXCEL started last; none ⇒ error 429 as on Windows.</summary>
    Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
        If String.IsNullOrEmpty(PathName) AndAlso String.Equals([Class], "Excel.Application", StringComparison.OrdinalIgnoreCase) Then
            Dim App As ExcelStub.ExlApplication = ExcelClient.ExcelConnector.Attach()
            If App Is Nothing Then Throw New Exception("Cannot create ActiveX component.")
            Return New ExcelClient.ExcelApplicationClass(App)
        End If
        Return Microsoft.VisualBasic.Interaction.GetObject(PathName, [Class])
    End Function
End Module

''' <summary>The members of System.Runtime.InteropServices.Marshal the plug-in calls.</summary>
Public NotInheritable Class Marshal
    Private Sub New()
    End Sub

    ''' <summary>GetActiveObject("Excel.Application"): the running EXCEL stand-in; none ⇒ MK_E_UNAVAILABLE as on Windows.</summary>
    Public Shared Function GetActiveObject(progID As String) As Object
        If String.Equals(progID, "Excel.Application", StringComparison.OrdinalIgnoreCase) Then
            Dim App As ExcelStub.ExlApplication = ExcelClient.ExcelConnector.Attach()
            If App Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Operation unavailable (Exception from HRESULT: 0x800401E3 (MK_E_UNAVAILABLE))", &H800401E3)
            Return New ExcelClient.ExcelApplicationClass(App)
        End If
        Return System.Runtime.InteropServices.Marshal.GetActiveObject(progID)
    End Function

    ''' <summary>0 for an object that is not COM (the stand-in's objects); real COM objects are released.</summary>
    Public Shared Function ReleaseComObject(o As Object) As Integer
        If o IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(o) Then Return System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
        Return 0
    End Function

    Public Shared Function FinalReleaseComObject(o As Object) As Integer
        If o IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(o) Then Return System.Runtime.InteropServices.Marshal.FinalReleaseComObject(o)
        Return 0
    End Function
End Class
