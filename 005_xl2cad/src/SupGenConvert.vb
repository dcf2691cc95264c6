' Unit conversions.
Public Module SupGenConvert

    Public Function Rad2Deg(RadVal As Double) As Double
        Return RadVal * 180.0 / Math.PI
    End Function

End Module
