' Stand-in for the CAD host's .NET API (Teigha.Colors); not the real product.
' True colours, AutoCAD Color Index (ACI) look-ups and transparency.

Imports System.Globalization

Namespace Teigha.Colors

    ' How a Color is defined.
    Public Enum ColorMethod
        ByLayer = 192
        ByBlock = 193
        ByColor = 194
        ByAci = 195
        Foreground = 197
        None = 200
    End Enum

    ' An entity or layer colour: ByLayer, ByBlock, an ACI index (1..255) or a true RGB colour.
    Public NotInheritable Class Color

        Private mMethod As ColorMethod = ColorMethod.ByLayer
        Private mIndex As Short = 256
        Private mRed As Byte
        Private mGreen As Byte
        Private mBlue As Byte

        Public Sub New()
        End Sub

        ' Index 256 means ByLayer and 0 ByBlock, whatever the method passed.
        Public Shared Function FromColorIndex(method As ColorMethod, index As Short) As Color
            Dim Col As New Color
            If index = 256 OrElse method = ColorMethod.ByLayer Then
                Col.mMethod = ColorMethod.ByLayer
                Col.mIndex = 256
            ElseIf index = 0 OrElse method = ColorMethod.ByBlock Then
                Col.mMethod = ColorMethod.ByBlock
                Col.mIndex = 0
            ElseIf method = ColorMethod.Foreground Then
                Col.mMethod = ColorMethod.Foreground
                Col.mIndex = 7
            ElseIf method = ColorMethod.None Then
                Col.mMethod = ColorMethod.None
                Col.mIndex = 257
            Else
                If index < 0 OrElse index > 256 Then
                    Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.OutOfRange)
                End If
                Col.mMethod = ColorMethod.ByAci
                Col.mIndex = index
            End If
            Dim Rgb As Integer = EntityColor.LookUpRgb(CByte(Math.Min(Math.Max(CInt(Col.mIndex), 0), 255)))
            Col.mRed = CByte((Rgb >> 16) And &HFF)
            Col.mGreen = CByte((Rgb >> 8) And &HFF)
            Col.mBlue = CByte(Rgb And &HFF)
            Return Col
        End Function

        Public Shared Function FromRgb(red As Byte, green As Byte, blue As Byte) As Color
            Dim Col As New Color
            Col.mMethod = ColorMethod.ByColor
            Col.mRed = red
            Col.mGreen = green
            Col.mBlue = blue
            Col.mIndex = EntityColor.LookUpAci(red, green, blue)
            Return Col
        End Function

        ' For a true colour this is the nearest ACI index.
        Public ReadOnly Property ColorIndex As Short
            Get
                Return mIndex
            End Get
        End Property

        Public ReadOnly Property ColorValue As System.Drawing.Color
            Get
                Return System.Drawing.Color.FromArgb(mRed, mGreen, mBlue)
            End Get
        End Property

        Public ReadOnly Property Red As Byte
            Get
                Return mRed
            End Get
        End Property

        Public ReadOnly Property Green As Byte
            Get
                Return mGreen
            End Get
        End Property

        Public ReadOnly Property Blue As Byte
            Get
                Return mBlue
            End Get
        End Property

        Public ReadOnly Property IsByLayer As Boolean
            Get
                Return mMethod = ColorMethod.ByLayer
            End Get
        End Property

        ' "ByLayer", "ByBlock", "7" or "255,0,0"; Parse reads it back.
        Public Overrides Function ToString() As String
            Select Case mMethod
                Case ColorMethod.ByLayer : Return "ByLayer"
                Case ColorMethod.ByBlock : Return "ByBlock"
                Case ColorMethod.ByColor : Return mRed & "," & mGreen & "," & mBlue
                Case ColorMethod.Foreground : Return "Foreground"
                Case ColorMethod.None : Return "None"
            End Select
            Return mIndex.ToString(CultureInfo.InvariantCulture)
        End Function

        Friend Shared Function Parse(text As String) As Color
            Dim Txt As String = If(text, "").Trim()
            Select Case Txt.ToUpperInvariant()
                Case "", "BYLAYER" : Return FromColorIndex(ColorMethod.ByLayer, 256)
                Case "BYBLOCK" : Return FromColorIndex(ColorMethod.ByBlock, 0)
                Case "FOREGROUND" : Return FromColorIndex(ColorMethod.Foreground, 7)
                Case "NONE" : Return FromColorIndex(ColorMethod.None, 257)
            End Select
            Dim Parts() As String = Txt.Split(","c)
            If Parts.Length = 3 Then
                Return FromRgb(CByte(Parts(0).Trim()), CByte(Parts(1).Trim()), CByte(Parts(2).Trim()))
            End If
            Return FromColorIndex(ColorMethod.ByAci, Short.Parse(Txt, CultureInfo.InvariantCulture))
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim Other As Color = TryCast(obj, Color)
            If Other Is Nothing Then Return False
            Return Other.mMethod = mMethod AndAlso Other.mIndex = mIndex AndAlso
                Other.mRed = mRed AndAlso Other.mGreen = mGreen AndAlso Other.mBlue = mBlue
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return (CInt(mMethod) << 24) Xor (CInt(mRed) << 16) Xor (CInt(mGreen) << 8) Xor mBlue Xor mIndex
        End Function
    End Class

    ' ACI palette look-ups.
    Public Structure EntityColor

        Private Shared ReadOnly Palette() As Integer = BuildPalette()

        ' Nearest ACI index (1..255) to an RGB colour.
        Public Shared Function LookUpAci(red As Byte, green As Byte, blue As Byte) As Short
            Dim Best As Short = 7
            Dim BestDist As Integer = Integer.MaxValue
            For Idx As Integer = 1 To 255
                Dim Rgb As Integer = Palette(Idx)
                Dim Dr As Integer = ((Rgb >> 16) And &HFF) - red
                Dim Dg As Integer = ((Rgb >> 8) And &HFF) - green
                Dim Db As Integer = (Rgb And &HFF) - blue
                Dim Dist As Integer = Dr * Dr + Dg * Dg + Db * Db
                If Dist < BestDist Then
                    BestDist = Dist
                    Best = CShort(Idx)
                End If
            Next
            Return Best
        End Function

        ' RGB of an ACI index as 0x00RRGGBB.
        Public Shared Function LookUpRgb(colorIndex As Byte) As Integer
            Return Palette(colorIndex)
        End Function

        ' The standard AutoCAD Color Index palette: 1-9 named colours, 10-249 hue rings
        ' (24 hues of 15 degrees; 5 shades, each full and half saturated), 250-255 greys.
        Private Shared Function BuildPalette() As Integer()
            Dim Pal(255) As Integer
            Pal(0) = &H0
            Pal(1) = &HFF0000
            Pal(2) = &HFFFF00
            Pal(3) = &HFF00
            Pal(4) = &HFFFF
            Pal(5) = &HFF
            Pal(6) = &HFF00FF
            Pal(7) = &HFFFFFF
            Pal(8) = &H808080
            Pal(9) = &HC0C0C0
            Dim Shades() As Integer = {255, 204, 153, 127, 76}
            For Idx As Integer = 10 To 249
                Dim Hue As Double = ((Idx - 10) \ 10) * 15.0
                Dim Sub10 As Integer = (Idx - 10) Mod 10
                Dim Vmax As Integer = Shades(Sub10 \ 2)
                Dim Vmin As Integer = If(Sub10 Mod 2 = 0, 0, Vmax \ 2)
                Dim Sector As Integer = CInt(Math.Floor(Hue / 60.0))
                Dim Frac As Double = (Hue - Sector * 60.0) / 60.0
                Dim Up As Integer = CInt(Math.Floor(Vmin + (Vmax - Vmin) * Frac))
                Dim Down As Integer = CInt(Math.Floor(Vmin + (Vmax - Vmin) * (1.0 - Frac)))
                Dim R, G, B As Integer
                Select Case Sector
                    Case 0 : R = Vmax : G = Up : B = Vmin
                    Case 1 : R = Down : G = Vmax : B = Vmin
                    Case 2 : R = Vmin : G = Vmax : B = Up
                    Case 3 : R = Vmin : G = Down : B = Vmax
                    Case 4 : R = Up : G = Vmin : B = Vmax
                    Case Else : R = Vmax : G = Vmin : B = Down
                End Select
                Pal(Idx) = (R << 16) Or (G << 8) Or B
            Next
            Pal(250) = &H333333
            Pal(251) = &H505050
            Pal(252) = &H696969
            Pal(253) = &H828282
            Pal(254) = &HBEBEBE
            Pal(255) = &HFFFFFF
            Return Pal
        End Function
    End Structure

    ' How transparency is defined.
    Public Enum TransparencyMethod
        ByLayer = 0
        ByBlock = 1
        ByAlpha = 2
        ErrorValue = 3
    End Enum

    ' Entity or layer transparency; Alpha 255 is opaque, 0 fully clear.
    Public Structure Transparency

        Private mMethod As TransparencyMethod
        Private mAlpha As Byte

        Public Sub New(alpha As Byte)
            mMethod = TransparencyMethod.ByAlpha
            mAlpha = alpha
        End Sub

        Public Sub New(method As TransparencyMethod)
            mMethod = method
            mAlpha = 255
        End Sub

        Public ReadOnly Property Alpha As Byte
            Get
                Return If(mMethod = TransparencyMethod.ByAlpha, mAlpha, CByte(255))
            End Get
        End Property

        Public ReadOnly Property IsByAlpha As Boolean
            Get
                Return mMethod = TransparencyMethod.ByAlpha
            End Get
        End Property

        Public ReadOnly Property IsByLayer As Boolean
            Get
                Return mMethod = TransparencyMethod.ByLayer
            End Get
        End Property

        ' "ByLayer", "ByBlock" or the alpha value; Parse reads it back.
        Public Overrides Function ToString() As String
            Select Case mMethod
                Case TransparencyMethod.ByAlpha : Return mAlpha.ToString(CultureInfo.InvariantCulture)
                Case TransparencyMethod.ByBlock : Return "ByBlock"
            End Select
            Return "ByLayer"
        End Function

        Friend Shared Function Parse(text As String) As Transparency
            Dim Txt As String = If(text, "").Trim()
            If Txt = "" OrElse String.Equals(Txt, "ByLayer", StringComparison.OrdinalIgnoreCase) Then
                Return New Transparency(TransparencyMethod.ByLayer)
            ElseIf String.Equals(Txt, "ByBlock", StringComparison.OrdinalIgnoreCase) Then
                Return New Transparency(TransparencyMethod.ByBlock)
            End If
            Return New Transparency(Byte.Parse(Txt, CultureInfo.InvariantCulture))
        End Function
    End Structure

End Namespace
