' Stand-in for Microsoft Excel (address helpers of the Excel stand-in); not the real product.
Imports System.Text.RegularExpressions

''' <summary>A1-style address parsing and formatting.</summary>
Public Module ExlAddress
    Public Const MaxRow As Integer = 1048576
    Public Const MaxCol As Integer = 16384

    Public Function ColumnLetter(Col As Integer) As String
        Dim Res As String = ""
        Do While Col > 0
            Dim Rm As Integer = (Col - 1) Mod 26
            Res = Chr(65 + Rm) & Res
            Col = (Col - 1) \ 26
        Loop
        Return Res
    End Function

    Public Function ColumnNumber(Letters As String) As Integer
        Dim Res As Integer = 0
        For Each Ch As Char In Letters.ToUpperInvariant
            Res = Res * 26 + (Asc(Ch) - 64)
        Next
        Return Res
    End Function

    ''' <summary>Sheet name as it appears in a reference: quoted with doubled '' when needed.</summary>
    Public Function QuoteSheet(Name As String) As String
        If Regex.IsMatch(Name, "^[A-Za-z_][A-Za-z0-9_.]*$") AndAlso Not Regex.IsMatch(Name, "^[A-Za-z]{1,3}[0-9]+$") Then Return Name
        Return "'" & Name.Replace("'", "''") & "'"
    End Function

    ''' <summary>"$A$1" or "$A$1:$C$4" (absolute unless told otherwise).</summary>
    Public Function AreaText(R1 As Integer, C1 As Integer, R2 As Integer, C2 As Integer, Optional Absolute As Boolean = True) As String
        Dim D As String = If(Absolute, "$", "")
        If C1 = 1 AndAlso C2 = MaxCol Then Return D & R1 & ":" & D & R2
        If R1 = 1 AndAlso R2 = MaxRow Then Return D & ColumnLetter(C1) & ":" & D & ColumnLetter(C2)
        Dim First As String = D & ColumnLetter(C1) & D & R1
        If R1 = R2 AndAlso C1 = C2 Then Return First
        Return First & ":" & D & ColumnLetter(C2) & D & R2
    End Function

    ''' <summary>Splits "Sheet1!A1:C4", "'My Sheet'!$B$3" or "A1:C4" into sheet name ("" if none) and area.</summary>
    Public Function TryParse(Text As String, ByRef Sheet As String, ByRef R1 As Integer, ByRef C1 As Integer, ByRef R2 As Integer, ByRef C2 As Integer) As Boolean
        Sheet = ""
        Dim T As String = Text.Trim
        If T.StartsWith("=") Then T = T.Substring(1)
        Dim Bang As Integer = T.LastIndexOf("!"c)
        If Bang >= 0 Then
            Sheet = T.Substring(0, Bang)
            If Sheet.StartsWith("'") AndAlso Sheet.EndsWith("'") AndAlso Sheet.Length >= 2 Then Sheet = Sheet.Substring(1, Sheet.Length - 2).Replace("''", "'")
            T = T.Substring(Bang + 1)
        End If
        T = T.Replace("$", "").ToUpperInvariant
        Dim Parts() As String = T.Split(":"c)
        If Parts.Length < 1 OrElse Parts.Length > 2 Then Return False
        Dim Ma As Match = Regex.Match(Parts(0), "^([A-Z]{0,3})([0-9]*)$")
        Dim Mb As Match = Regex.Match(Parts(Parts.Length - 1), "^([A-Z]{0,3})([0-9]*)$")
        If Not Ma.Success OrElse Not Mb.Success Then Return False
        If Ma.Groups(1).Value = "" AndAlso Ma.Groups(2).Value = "" Then Return False
        ' Whole columns ("A:C") or whole rows ("1:3").
        R1 = If(Ma.Groups(2).Value = "", 1, CInt(Ma.Groups(2).Value))
        R2 = If(Mb.Groups(2).Value = "", MaxRow, CInt(Mb.Groups(2).Value))
        C1 = If(Ma.Groups(1).Value = "", 1, ColumnNumber(Ma.Groups(1).Value))
        C2 = If(Mb.Groups(1).Value = "", MaxCol, ColumnNumber(Mb.Groups(1).Value))
        If Parts.Length = 1 AndAlso (Ma.Groups(1).Value = "" OrElse Ma.Groups(2).Value = "") Then Return False
        If R1 > R2 Then Dim Tr = R1 : R1 = R2 : R2 = Tr
        If C1 > C2 Then Dim Tc = C1 : C1 = C2 : C2 = Tc
        Return R1 >= 1 AndAlso C1 >= 1 AndAlso R2 <= MaxRow AndAlso C2 <= MaxCol
    End Function

    ''' <summary>True when an optional late-bound argument was left out.</summary>
    Public Function IsMissing(Arg As Object) As Boolean
        Return Arg Is Nothing OrElse TypeOf Arg Is System.Reflection.Missing
    End Function

    ''' <summary>The error Excel raises through COM for a failed call (0x800A03EC).</summary>
    Public Function ExlError(Message As String) As Exception
        Return New System.Runtime.InteropServices.COMException(Message, &H800A03EC)
    End Function
End Module
