' Generic helpers.
Public Module SupGenShared

    ' Swaps two variables.
    Public Sub SwapWith(Of T)(ByRef Val1 As T, ByRef Val2 As T)
        Dim TmpVal As T = Val1
        Val1 = Val2
        Val2 = TmpVal
    End Sub

End Module
