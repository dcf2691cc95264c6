' Helpers on Boolean values.
Public Module SupExtBoolean

    ' 1 for True, 0 for False.
    <Runtime.CompilerServices.Extension()>
    Public Function ToInteger(ChkVal As Boolean) As Integer
        Return If(ChkVal, 1, 0)
    End Function

End Module
