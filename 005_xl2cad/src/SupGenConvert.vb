' Unit conversions.
Public Module SupGenConvert

    Public Function Rad2Deg(RadVal As Double) As Double
        Return SupGenDouble.ToDegrees(RadVal)
    End Function

End Module
