Imports System.Globalization

' Helpers on String values.
Public Module SupExtStrings

    ' Adds a text to the list unless it is already there (case-insensitive).
    Public Sub CheckAdd(ChkLst As List(Of String), AddStr As String)
        For Each ChkStr As String In ChkLst
            If String.Equals(ChkStr, AddStr, StringComparison.OrdinalIgnoreCase) Then Exit Sub
        Next
        ChkLst.Add(AddStr)
    End Sub

    ' Text between the first OpnStr and the following ClsStr ("" when not found).
    <Runtime.CompilerServices.Extension()>
    Public Function Extract(ChkStr As String, OpnStr As String, ClsStr As String) As String
        If ChkStr Is Nothing Then Return ""
        Dim BegIdx As Integer = ChkStr.IndexOf(OpnStr, StringComparison.Ordinal)
        If BegIdx < 0 Then Return ""
        BegIdx += OpnStr.Length
        Dim EndIdx As Integer = ChkStr.IndexOf(ClsStr, BegIdx, StringComparison.Ordinal)
        If EndIdx < 0 Then Return ""
        Return ChkStr.Substring(BegIdx, EndIdx - BegIdx)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function IsInvalid(ChkStr As String) As Boolean
        Return Not IsValid(ChkStr)
    End Function

    ' True when the text is not Nothing, not empty and not only blanks.
    <Runtime.CompilerServices.Extension()>
    Public Function IsValid(ChkStr As String) As Boolean
        Return Not String.IsNullOrWhiteSpace(ChkStr)
    End Function

    ' First ChrNum characters; DefStr when the text is Nothing or empty.
    Public Function Left(ChkStr As String, ChrNum As Integer, Optional DefStr As String = "") As String
        If String.IsNullOrEmpty(ChkStr) Then Return DefStr
        If ChrNum <= 0 Then Return ""
        If ChrNum >= ChkStr.Length Then Return ChkStr
        Return ChkStr.Substring(0, ChrNum)
    End Function

    ' Last ChrNum characters; DefStr when the text is Nothing or empty.
    Public Function Right(ChkStr As String, ChrNum As Integer, Optional DefStr As String = "") As String
        If String.IsNullOrEmpty(ChkStr) Then Return DefStr
        If ChrNum <= 0 Then Return ""
        If ChrNum >= ChkStr.Length Then Return ChkStr
        Return ChkStr.Substring(ChkStr.Length - ChrNum)
    End Function

    ' Keeps the digits only (KepDec True also keeps "." and a leading "-").
    Public Function StripNonNumber(ChkStr As String, KepDec As Boolean) As String
        If ChkStr Is Nothing Then Return ""
        Dim OutStr As New System.Text.StringBuilder
        For Each ChkChr As Char In ChkStr
            If Char.IsDigit(ChkChr) Then
                OutStr.Append(ChkChr)
            ElseIf KepDec AndAlso (ChkChr = "."c OrElse (ChkChr = "-"c AndAlso OutStr.Length = 0)) Then
                OutStr.Append(ChkChr)
            End If
        Next
        Return OutStr.ToString
    End Function

    ' Number text to Double (0 when not a number); a decimal point or comma both work.
    <Runtime.CompilerServices.Extension()>
    Public Function ToDouble(ChkStr As String) As Double
        Dim OutVal As Double
        If ChkStr Is Nothing Then Return 0.0
        Dim UseStr As String = ChkStr.Trim
        If Double.TryParse(UseStr, NumberStyles.Float, CultureInfo.InvariantCulture, OutVal) Then Return OutVal
        If Double.TryParse(UseStr.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, OutVal) Then Return OutVal
        If Double.TryParse(UseStr, NumberStyles.Any, CultureInfo.CurrentCulture, OutVal) Then Return OutVal
        Return 0.0
    End Function

    ' Number text to Integer, rounded (0 when not a number).
    <Runtime.CompilerServices.Extension()>
    Public Function ToInteger(ChkStr As String) As Integer
        Dim OutVal As Integer
        If ChkStr Is Nothing Then Return 0
        If Integer.TryParse(ChkStr.Trim, NumberStyles.Integer, CultureInfo.InvariantCulture, OutVal) Then Return OutVal
        Dim DblVal As Double = ToDouble(ChkStr)
        If DblVal > Integer.MaxValue OrElse DblVal < Integer.MinValue Then Return 0
        Return CInt(Math.Round(DblVal))
    End Function

    ' Number text to Single (0 when not a number).
    <Runtime.CompilerServices.Extension()>
    Public Function ToSingle(ChkStr As String) As Single
        Return CSng(ToDouble(ChkStr))
    End Function

End Module
