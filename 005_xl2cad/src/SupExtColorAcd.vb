Imports SrvCol = Teigha.Colors
Imports Sys = System

Public Module SupExtColorAcd

    ''' <summary>
    ''' These are the reserved ACI values 256 (ByLayer) and 0 (ByBlock). String2Index returns them
    ''' for the matching names.
    ''' </summary>
    Public Const ColorByLayer As Integer = 256
    Public Const ColorByBlock As Integer = 0

    ''' <summary>Finds the ACI Index closest to a given Colors.Color </summary>
    ''' <param name="ChkCol">The test value.</param>
    ''' <returns>The value closest ACI Index.</returns>
    <Runtime.CompilerServices.Extension()> _
    Public Function ClosestACI(ChkCol As Sys.Drawing.Color) As Integer
        ' Pure black maps to 7, the index that draws black or white depending on the background,
        ' instead of going through LookUpAci.
        If ChkCol.R = 0 AndAlso ChkCol.G = 0 AndAlso ChkCol.B = 0 Then
            Return 7
        Else
            Return SrvCol.EntityColor.LookUpAci(ChkCol.R, ChkCol.G, ChkCol.B)
        End If
    End Function

    ''' <summary>Returns the RGB value from an Autocad Color Index Value.</summary>
    ''' <param name="AciCol">The ACI Number.</param>
    ''' <returns> Returns a Long value.</returns>
    <Runtime.CompilerServices.Extension()> _
    Public Function ACI2RGB(AciCol As Integer) As Long
        ' CByte throws OverflowException outside 0..255, so ColorByLayer (256) cannot be passed
        ' here.
        Dim RgbCol As Long = SrvCol.EntityColor.LookUpRgb(CByte(AciCol))
        Return RgbCol
    End Function

    ''' <summary>Returns a RGB Color from an Autocad Color Index.</summary>
    ''' <param name="AciCol">The ACI Number.</param>
    ''' <returns> Returns a System.Drawing.Color structure value.</returns>
    <Runtime.CompilerServices.Extension()> _
    Public Function ACI2System(AciCol As Integer) As Sys.Drawing.Color
        Return SrvCol.Color.FromColorIndex(SrvCol.ColorMethod.ByAci, CShort(AciCol)).ColorValue
    End Function

    ''' <summary>Creates a new Color object using the value ByLayer.</summary>
    ''' <returns> Returns a ColorTable object.</returns>
    Public Function ByLayerColor() As SrvCol.Color
        Return SrvCol.Color.FromColorIndex(SrvCol.ColorMethod.ByAci, CShort(ColorByLayer))
    End Function

    ''' <summary>Converts text holding an ACI number or RGB values to a Teigha.Colors.Color.</summary>
    ''' <param name="ColStr">The ACI Number or comma separated RGB values.</param>
    ''' <returns> Returns a Color.</returns>
    <Runtime.CompilerServices.Extension()> _
    Public Function String2Color(ColStr As String) As SrvCol.Color
        Dim ColVal As New SrvCol.Color
        ' Three parts are read as R,G,B. With four parts the first is skipped and the last three
        ' are R,G,B. Any other count returns the default Color.
        If ColStr.Contains(",") Then
            Dim RgbLst As List(Of String) = _
                        New List(Of String)(ColStr.Split(CChar(",")))
            If RgbLst.Count = 3 Then
                ' CInt rounds decimal text, and CByte throws OverflowException for values above
                ' 255 or below 0.
                ColVal = SrvCol.Color.FromRgb(CByte(CInt(RgbLst(0))), CByte(CInt(RgbLst(1))), CByte(CInt(RgbLst(2))))
            ElseIf RgbLst.Count = 4 Then
                ColVal = SrvCol.Color.FromRgb(CByte(CInt(RgbLst(1))), CByte(CInt(RgbLst(2))), CByte(CInt(RgbLst(3))))
            End If
        Else
            ' Without a comma the text must be numeric. Otherwise CShort throws
            ' InvalidCastException, including for empty text.
            ColVal = SrvCol.Color.FromColorIndex(SrvCol.ColorMethod.ByAci, CShort(ColStr))
        End If
        Return ColVal
    End Function

    ''' <summary>Pulls a new color from a Text Box Conrol and defines it.</summary>
    ''' <param name="ColStr">The ACI Number.</param>
    ''' <returns> Returns a Text color.</returns>
    <Runtime.CompilerServices.Extension()> _
    Public Function String2Index(ColStr As String) As Integer
        ' 7 is returned for invalid text, unknown names, and RGB lists that are not exactly three
        ' parts.
        Dim ColAci As Integer = 7
        If SupExtStrings.IsValid(ColStr) Then
            ' ToUpper makes the color names case-insensitive.
            Select Case ColStr.ToUpper
                Case "BYBLOCK"
                    Return ColorByBlock
                Case "RED"
                    Return 1
                Case "YELLOW"
                    Return 2
                Case "GREEN"
                    Return 3
                Case "CYAN"
                    Return 4
                Case "BLUE"
                    Return 5
                Case "MAGENTA"
                    Return 6
                Case "WHITE"
                    Return 7
                Case "BYLAYER"
                    Return ColorByLayer
            End Select

            If Not ColStr.Contains(",") Then
                If IsNumeric(ColStr) Then
                    Return SupExtStrings.ToInteger(ColStr)
                End If
            Else
                Dim RgbLst As List(Of String) = _
                            New List(Of String)(ColStr.Split(CChar(",")))
                ' Unlike String2Color, a four-part list is not accepted here and falls through to
                ' 7.
                If RgbLst.Count = 3 Then
                    ' CByte throws OverflowException for parts outside 0..255.
                    Dim RedVal As Byte = CByte(RgbLst(0))
                    Dim GrnVal As Byte = CByte(RgbLst(1))
                    Dim BluVal As Byte = CByte(RgbLst(2))
                    Return SrvCol.EntityColor.LookUpAci(RedVal, GrnVal, BluVal)
                End If
            End If
        End If
        Return ColAci
    End Function

    ''' <summary>Pulls a new color from a Text Box Conrol and defines it.</summary>
    ''' <param name="ColStr">The ACI Number.</param>
    ''' <returns> Returns a System Color.</returns>
    <Runtime.CompilerServices.Extension()> _
    Public Function String2System(ColStr As String) As Sys.Drawing.Color
        Dim RgbVal As Long
        If ColStr.Contains(",") Then
            Dim RgbLst() As String = _
                        ColStr.Split(CChar(","))
            ' Any part count other than three leaves RgbVal at 0, which FromOle turns into black.
            If RgbLst.Length = 3 Then
                ' RGB packs the value as red in the low byte, the same order FromOle reads.
                ' Example: "255,0,0" gives 255, which is red.
                RgbVal = RGB(CInt(RgbLst(0)), CInt(RgbLst(1)), CInt(RgbLst(2)))
            End If
        Else
            Dim AciVal As Integer = SrvCol.EntityColor.LookUpRgb(CByte(ColStr))
            RgbVal = SupExtColorSys.ECL2RGB(AciVal)
        End If
        Return Sys.Drawing.ColorTranslator.FromOle(CInt(RgbVal))
    End Function

    ''' <summary>Converts a System.Drawing.Color Color class to a Teigha.Colors.Color.</summary>
    ''' <param name="ColVal">The value to be converted.</param>
    ''' <returns> Returns a EntityColor.</returns>
    <Runtime.CompilerServices.Extension()> _
    Public Function System2Color(ColVal As Sys.Drawing.Color) As SrvCol.Color
        ' The alpha channel is dropped; only R, G and B carry over.
        Return SrvCol.Color.FromRgb(ColVal.R, ColVal.G, ColVal.B)
    End Function

End Module
