' Small arithmetic helpers on Double values.
Public Module SupGenDouble

    <Runtime.CompilerServices.Extension()>
    Public Function Add(Val1 As Double, Val2 As Double) As Double
        Return Val1 + Val2
    End Function

    ' Arithmetic mean (0 for an empty list).
    Public Function Average(ValLst As List(Of Double)) As Double
        If ValLst Is Nothing OrElse ValLst.Count = 0 Then Return 0.0
        Return ValLst.Sum() / ValLst.Count
    End Function

    ' Weighted mean; missing weights count as 1.
    Public Function Average(ValLst As List(Of Double), WgtLst As List(Of Double)) As Double
        If ValLst Is Nothing OrElse ValLst.Count = 0 Then Return 0.0
        Dim SumVal As Double = 0.0, SumWgt As Double = 0.0
        For ValIdx As Integer = 0 To ValLst.Count - 1
            Dim WgtVal As Double = 1.0
            If WgtLst IsNot Nothing AndAlso ValIdx < WgtLst.Count Then WgtVal = WgtLst(ValIdx)
            SumVal += ValLst(ValIdx) * WgtVal
            SumWgt += WgtVal
        Next
        If SumWgt = 0 Then Return Average(ValLst)
        Return SumVal / SumWgt
    End Function

    ' Val1 / Val2, 0 when Val2 is 0.
    Public Function DivideBy(Val1 As Double, Val2 As Double) As Double
        If Val2 = 0 Then Return 0.0
        Return Val1 / Val2
    End Function

    Public Function FuzzEqual(Val1 As Double, Val2 As Double, ChkTol As Double) As Boolean
        Return Math.Abs(Val1 - Val2) <= ChkTol
    End Function

    Public Function Inverted(ChkVal As Double) As Double
        Return -ChkVal
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function MultiplyBy(Val1 As Double, Val2 As Double) As Double
        Return Val1 * Val2
    End Function

    Public Function RoundTo(ChkVal As Double, DecNum As Integer) As Double
        Return Math.Round(ChkVal, DecNum, MidpointRounding.AwayFromZero)
    End Function

    Public Function Subtract(Val1 As Double, Val2 As Double) As Double
        Return Val1 - Val2
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ToDegrees(RadVal As Double) As Double
        Return RadVal * 180.0 / Math.PI
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ToRadians(DegVal As Double) As Double
        Return DegVal * Math.PI / 180.0
    End Function

    ' Difference of two values in percent of the larger one (0 when both are 0).
    Public Function Variance(Val1 As Double, Val2 As Double) As Double
        Dim MaxVal As Double = Math.Max(Math.Abs(Val1), Math.Abs(Val2))
        If MaxVal = 0 Then Return 0.0
        Return Math.Abs(Val1 - Val2) / MaxVal * 100.0
    End Function

End Module
