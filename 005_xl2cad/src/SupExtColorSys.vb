Imports System.Drawing
Imports System.Globalization

' Helpers on System.Drawing colours and packed RGB numbers.
Public Module SupExtColorSys

    ' Applies an Excel theme tint (-1..1) to a colour in HLS space: a negative tint darkens
    ' (L * (1 + tint)), a positive one lightens (L * (1 - tint) + tint).
    Public Function ApplyTint(BasCol As Color, TntVal As Double) As Color
        If TntVal = 0 Then Return BasCol
        Dim HueVal, LumVal, SatVal As Double
        RgbToHls(BasCol, HueVal, LumVal, SatVal)
        If TntVal < 0 Then
            LumVal = LumVal * (1.0 + TntVal)
        Else
            LumVal = LumVal * (1.0 - TntVal) + TntVal
        End If
        LumVal = Math.Max(0.0, Math.Min(1.0, LumVal))
        Return HlsToRgb(BasCol.A, HueVal, LumVal, SatVal)
    End Function

    ' Converts 0x00RRGGBB (EntityColor.LookUpRgb) to an OLE/VB RGB value (red in the low byte).
    Public Function ECL2RGB(RgbVal As Integer) As Long
        Dim RedVal As Long = (RgbVal >> 16) And &HFF
        Dim GrnVal As Long = (RgbVal >> 8) And &HFF
        Dim BluVal As Long = RgbVal And &HFF
        Return RedVal + GrnVal * 256 + BluVal * 65536
    End Function

    ' "RRGGBB", "#RRGGBB" or "AARRGGBB" to a colour (black for bad text).
    Public Function Hex2Color(HexStr As String) As Color
        Dim UseStr As String = If(HexStr, "").Trim.TrimStart("#"c)
        Dim ArgVal As Integer
        If Not Integer.TryParse(UseStr, NumberStyles.HexNumber, CultureInfo.InvariantCulture, ArgVal) Then
            Return Color.Black
        End If
        If UseStr.Length <= 6 Then
            Return Color.FromArgb(255, (ArgVal >> 16) And &HFF, (ArgVal >> 8) And &HFF, ArgVal And &HFF)
        End If
        Return Color.FromArgb(ArgVal)
    End Function

    ' Colour as packed VB RGB number: red + green * 256 + blue * 65536.
    <Runtime.CompilerServices.Extension()>
    Public Function ToRGBValue(ChkCol As Color) As Long
        Return CLng(ChkCol.R) + CLng(ChkCol.G) * 256 + CLng(ChkCol.B) * 65536
    End Function

    Private Sub RgbToHls(ChkCol As Color, ByRef HueVal As Double, ByRef LumVal As Double, ByRef SatVal As Double)
        Dim RedVal As Double = ChkCol.R / 255.0
        Dim GrnVal As Double = ChkCol.G / 255.0
        Dim BluVal As Double = ChkCol.B / 255.0
        Dim MaxVal As Double = Math.Max(RedVal, Math.Max(GrnVal, BluVal))
        Dim MinVal As Double = Math.Min(RedVal, Math.Min(GrnVal, BluVal))
        Dim DelVal As Double = MaxVal - MinVal
        LumVal = (MaxVal + MinVal) / 2.0
        If DelVal = 0 Then
            HueVal = 0.0 : SatVal = 0.0
            Exit Sub
        End If
        SatVal = If(LumVal <= 0.5, DelVal / (MaxVal + MinVal), DelVal / (2.0 - MaxVal - MinVal))
        If MaxVal = RedVal Then
            HueVal = (GrnVal - BluVal) / DelVal
        ElseIf MaxVal = GrnVal Then
            HueVal = 2.0 + (BluVal - RedVal) / DelVal
        Else
            HueVal = 4.0 + (RedVal - GrnVal) / DelVal
        End If
        HueVal /= 6.0
        If HueVal < 0 Then HueVal += 1.0
    End Sub

    Private Function HlsToRgb(AlpVal As Byte, HueVal As Double, LumVal As Double, SatVal As Double) As Color
        If SatVal = 0 Then
            Dim GryVal As Integer = CInt(Math.Round(LumVal * 255.0))
            Return Color.FromArgb(AlpVal, GryVal, GryVal, GryVal)
        End If
        Dim Tm2 As Double = If(LumVal <= 0.5, LumVal * (1.0 + SatVal), LumVal + SatVal - LumVal * SatVal)
        Dim Tm1 As Double = 2.0 * LumVal - Tm2
        Return Color.FromArgb(AlpVal,
                              ToByte(HueToVal(Tm1, Tm2, HueVal + 1.0 / 3.0)),
                              ToByte(HueToVal(Tm1, Tm2, HueVal)),
                              ToByte(HueToVal(Tm1, Tm2, HueVal - 1.0 / 3.0)))
    End Function

    Private Function HueToVal(Tm1 As Double, Tm2 As Double, HueVal As Double) As Double
        If HueVal < 0 Then HueVal += 1.0
        If HueVal > 1 Then HueVal -= 1.0
        If HueVal < 1.0 / 6.0 Then Return Tm1 + (Tm2 - Tm1) * 6.0 * HueVal
        If HueVal < 0.5 Then Return Tm2
        If HueVal < 2.0 / 3.0 Then Return Tm1 + (Tm2 - Tm1) * (2.0 / 3.0 - HueVal) * 6.0
        Return Tm1
    End Function

    Private Function ToByte(ChkVal As Double) As Integer
        Return CInt(Math.Max(0.0, Math.Min(255.0, Math.Round(ChkVal * 255.0))))
    End Function

End Module
