' Helpers on Integer values.
Public Module SupExtInteger

    <Runtime.CompilerServices.Extension()>
    Public Function ToDouble(ChkVal As Integer) As Double
        Return CDbl(ChkVal)
    End Function

End Module
