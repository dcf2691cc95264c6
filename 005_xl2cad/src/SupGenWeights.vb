Imports System.Globalization
Imports Teigha.DatabaseServices

' Lineweight text <-> value (hundredths of a millimetre; -1 ByLayer, -2 ByBlock, -3 Default).
Public Module SupGenWeights

    ' The lineweights the CAD host offers.
    Private ReadOnly WgtVal As Integer() = {0, 5, 9, 13, 15, 18, 20, 25, 30, 35, 40, 50, 53, 60, 70,
                                            80, 90, 100, 106, 120, 140, 158, 200, 211}

    ' Parses "ByLayer", "ByBlock", "Default" or a width in mm ("0.25", "0.25 mm") to a LineWeight,
    ' snapped to the nearest standard weight; unreadable text gives Default.
    Public Function WeightIndex(WgtStr As String) As LineWeight
        Dim UseStr As String = If(WgtStr, "").Trim.ToUpperInvariant
        Select Case UseStr
            Case "BYLAYER" : Return CType(-1, LineWeight)
            Case "BYBLOCK" : Return CType(-2, LineWeight)
            Case "", "DEFAULT", "BYLINEWEIGHTDEFAULT" : Return CType(-3, LineWeight)
        End Select
        UseStr = UseStr.Replace("MM", "").Replace(",", ".").Trim
        Dim MmsVal As Double
        If Not Double.TryParse(UseStr, NumberStyles.Float, CultureInfo.InvariantCulture, MmsVal) Then
            Return CType(-3, LineWeight)
        End If
        Dim HunVal As Double = MmsVal * 100.0
        Dim BstVal As Integer = WgtVal(0)
        For Each ChkVal As Integer In WgtVal
            If Math.Abs(ChkVal - HunVal) < Math.Abs(BstVal - HunVal) Then BstVal = ChkVal
        Next
        Return CType(BstVal, LineWeight)
    End Function

    ' Formats a lineweight: "ByLayer", "ByBlock", "Default" or the width in mm ("0.25").
    ' DecNum: decimals (-1 = two); UseMms False gives inches instead of millimetres.
    Public Function WeightToString(WgtNum As Integer, DecNum As Integer, UseMms As Boolean) As String
        Select Case WgtNum
            Case -1 : Return "ByLayer"
            Case -2 : Return "ByBlock"
            Case -3 : Return "Default"
        End Select
        Dim NumVal As Double = WgtNum / 100.0
        If Not UseMms Then NumVal /= 25.4
        Dim UseDec As Integer = If(DecNum < 0, If(UseMms, 2, 3), DecNum)
        Return NumVal.ToString("F" & UseDec.ToString(CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
    End Function

End Module
