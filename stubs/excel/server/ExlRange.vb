' Stand-in for Microsoft Excel's Range, Font, Interior, Borders, Comment and Shapes objects; not the real product.
Imports ClosedXML.Excel

''' <summary>Excel.Range: an area of a sheet, seen as cells, rows or columns.</summary>
Public Class ExlRange
    Inherits ExlObject
    Implements IEnumerable

    Public Const ModeCells As Integer = 0
    Public Const ModeRows As Integer = 1
    Public Const ModeColumns As Integer = 2

    Friend ReadOnly Sheet As ExlWorksheet
    Friend ReadOnly R1, C1, R2, C2, Mode As Integer

    Friend Sub New(Owner As ExlWorksheet, Row1 As Integer, Col1 As Integer, Row2 As Integer, Col2 As Integer, Optional Kind As Integer = ModeCells)
        If Row1 < 1 OrElse Col1 < 1 OrElse Row2 > MaxRow OrElse Col2 > MaxCol Then Throw ExlError("Application-defined or object-defined error")
        Sheet = Owner : R1 = Row1 : C1 = Col1 : R2 = Row2 : C2 = Col2 : Mode = Kind
    End Sub

    Friend ReadOnly Property Ws As IXLWorksheet
        Get
            Return Sheet.Ws
        End Get
    End Property

    Friend Function XRange() As IXLRange
        Return Ws.Range(R1, C1, R2, C2)
    End Function

    Friend Function First() As IXLCell
        Return Ws.Cell(R1, C1)
    End Function

    ''' <summary>The cells of the range that exist in the file (whole rows/columns are capped at the used area).</summary>
    Friend Iterator Function Existing() As IEnumerable(Of IXLCell)
        Dim Last As IXLCell = Ws.LastCellUsed(XLCellsUsedOptions.All)
        Dim Rl As Integer = R2, Cl As Integer = C2
        If Last IsNot Nothing AndAlso (R2 - R1 + 1.0) * (C2 - C1 + 1.0) > 100000 Then
            Rl = Math.Min(R2, Math.Max(R1, Last.Address.RowNumber))
            Cl = Math.Min(C2, Math.Max(C1, Last.Address.ColumnNumber))
        End If
        For R As Integer = R1 To Rl
            For C As Integer = C1 To Cl
                Yield Ws.Cell(R, C)
            Next
        Next
    End Function

    Private Sub Touch()
        Sheet.Book.Touch()
    End Sub

    Public ReadOnly Property Application As ExlApplication
        Get
            Return Sheet.Book.App
        End Get
    End Property

    ' ---- position and size ----

    Public ReadOnly Property Row As Integer
        Get
            Return R1
        End Get
    End Property

    Public ReadOnly Property Column As Integer
        Get
            Return C1
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Select Case Mode
                Case ModeRows : Return R2 - R1 + 1
                Case ModeColumns : Return C2 - C1 + 1
                Case Else : Return CInt(Math.Min(Integer.MaxValue, (R2 - R1 + 1.0) * (C2 - C1 + 1.0)))
            End Select
        End Get
    End Property

    Public ReadOnly Property Address(Optional RowAbsolute As Object = Nothing, Optional ColumnAbsolute As Object = Nothing) As String
        Get
            Dim Abs As Boolean = IsMissing(RowAbsolute) OrElse CBool(RowAbsolute)
            Return AreaText(R1, C1, R2, C2, Abs)
        End Get
    End Property

    ''' <summary>Item(i, j) relative to the range's top-left; Item(i) counts cells, rows or columns.</summary>
    Default Public ReadOnly Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As ExlRange
        Get
            If Not IsMissing(ColumnIndex) Then
                Dim R As Integer = R1 + CInt(RowIndex) - 1, C As Integer = C1 + CInt(ColumnIndex) - 1
                Return New ExlRange(Sheet, R, C, R, C)
            End If
            If TypeOf RowIndex Is String Then Return Sheet.Range(RowIndex)
            Dim Ind As Integer = CInt(RowIndex)
            Select Case Mode
                Case ModeRows
                    Return New ExlRange(Sheet, R1 + Ind - 1, C1, R1 + Ind - 1, C2, ModeRows)
                Case ModeColumns
                    Return New ExlRange(Sheet, R1, C1 + Ind - 1, R2, C1 + Ind - 1, ModeColumns)
                Case Else
                    Dim Wid As Integer = C2 - C1 + 1
                    Dim R As Integer = R1 + (Ind - 1) \ Wid, C As Integer = C1 + (Ind - 1) Mod Wid
                    Return New ExlRange(Sheet, R, C, R, C)
            End Select
        End Get
    End Property

    Public ReadOnly Property Cells(Optional RowIndex As Object = Nothing, Optional ColumnIndex As Object = Nothing) As ExlRange
        Get
            Dim All As New ExlRange(Sheet, R1, C1, R2, C2)
            If IsMissing(RowIndex) Then Return All
            Return All.Item(RowIndex, ColumnIndex)
        End Get
    End Property

    Public ReadOnly Property Rows(Optional Index As Object = Nothing) As ExlRange
        Get
            Dim All As New ExlRange(Sheet, R1, C1, R2, C2, ModeRows)
            If IsMissing(Index) Then Return All
            Return All.Item(Index)
        End Get
    End Property

    Public ReadOnly Property Columns(Optional Index As Object = Nothing) As ExlRange
        Get
            Dim All As New ExlRange(Sheet, R1, C1, R2, C2, ModeColumns)
            If IsMissing(Index) Then Return All
            Return All.Item(Index)
        End Get
    End Property

    ''' <summary>Column width in points: characters × 7 px + 5 px padding, at 0.75 pt a pixel; hidden = 0.</summary>
    Friend Function ColumnPoints(C As Integer) As Double
        Dim Col As IXLColumn = Ws.Column(C)
        If Col.IsHidden Then Return 0
        Dim W As Double = Col.Width
        If W <= 0 Then Return 0
        Return (Math.Round(W * 7) + 5) * 0.75
    End Function

    Friend Function RowPoints(R As Integer) As Double
        Dim Rw As IXLRow = Ws.Row(R)
        If Rw.IsHidden Then Return 0
        Return Rw.Height
    End Function

    ''' <summary>Sum of column widths; columns past the used area count at the default width.</summary>
    Friend Function SpanColumns(Ca As Integer, Cb As Integer) As Double
        Dim Last As IXLColumn = Ws.LastColumnUsed(XLCellsUsedOptions.All)
        Dim Lc As Integer = If(Last Is Nothing, 0, Last.ColumnNumber) + 50
        Dim Sum As Double = 0
        For C As Integer = Ca To Math.Min(Cb, Lc)
            Sum += ColumnPoints(C)
        Next
        If Cb > Lc Then Sum += (Cb - Math.Max(Ca, Lc + 1) + 1) * (Math.Round(Ws.ColumnWidth * 7) + 5) * 0.75
        Return Sum
    End Function

    Friend Function SpanRows(Ra As Integer, Rb As Integer) As Double
        Dim Last As IXLRow = Ws.LastRowUsed(XLCellsUsedOptions.All)
        Dim Lr As Integer = If(Last Is Nothing, 0, Last.RowNumber) + 50
        Dim Sum As Double = 0
        For R As Integer = Ra To Math.Min(Rb, Lr)
            Sum += RowPoints(R)
        Next
        If Rb > Lr Then Sum += (Rb - Math.Max(Ra, Lr + 1) + 1) * Ws.RowHeight
        Return Sum
    End Function

    Public ReadOnly Property Left As Double
        Get
            Return SpanColumns(1, C1 - 1)
        End Get
    End Property

    Public ReadOnly Property Top As Double
        Get
            Return SpanRows(1, R1 - 1)
        End Get
    End Property

    Public ReadOnly Property Width As Double
        Get
            Return SpanColumns(C1, C2)
        End Get
    End Property

    Public ReadOnly Property Height As Double
        Get
            Return SpanRows(R1, R2)
        End Get
    End Property

    Public Property ColumnWidth As Object
        Get
            Return Ws.Column(C1).Width
        End Get
        Set(value As Object)
            For C As Integer = C1 To Math.Min(C2, C1 + 1000)
                Ws.Column(C).Width = CDbl(value)
            Next
            Touch()
        End Set
    End Property

    Public Property RowHeight As Object
        Get
            Return Ws.Row(R1).Height
        End Get
        Set(value As Object)
            For R As Integer = R1 To Math.Min(R2, R1 + 10000)
                Ws.Row(R).Height = CDbl(value)
            Next
            Touch()
        End Set
    End Property

    ' ---- selection ----

    ''' <summary>Selects the range on its sheet (activating sheet and book); the top-left becomes the active cell.</summary>
    Public Sub [Select]()
        Sheet.Activate()
        Sheet.SelR1 = R1 : Sheet.SelC1 = C1 : Sheet.SelR2 = R2 : Sheet.SelC2 = C2
        Sheet.ActRow = R1 : Sheet.ActCol = C1
        Sheet.Book.App.Changed()
    End Sub

    ''' <summary>Moves the active cell; outside the current selection it also becomes the selection.</summary>
    Public Sub Activate()
        Sheet.Activate()
        Dim Inside As Boolean = R1 >= Sheet.SelR1 AndAlso R2 <= Sheet.SelR2 AndAlso C1 >= Sheet.SelC1 AndAlso C2 <= Sheet.SelC2
        If Not Inside OrElse R1 <> R2 OrElse C1 <> C2 Then
            Sheet.SelR1 = R1 : Sheet.SelC1 = C1 : Sheet.SelR2 = R2 : Sheet.SelC2 = C2
        End If
        Sheet.ActRow = R1 : Sheet.ActCol = C1
        Sheet.Book.App.Changed()
    End Sub

    ''' <summary>Fits row heights (Rows) or column widths (Columns, Cells) to the contents.</summary>
    Public Sub AutoFit()
        Try
            If Mode = ModeRows Then
                For R As Integer = R1 To Math.Min(R2, R1 + 10000) : Ws.Row(R).AdjustToContents()
                Next
            Else
                For C As Integer = C1 To Math.Min(C2, C1 + 1000) : Ws.Column(C).AdjustToContents()
                Next
            End If
        Catch
            ' Measuring text needs fonts; without them the sizes stay.
        End Try
        Touch()
    End Sub

    ' ---- values ----

    Private Shared Function CellValue(Cell As IXLCell) As Object
        If Cell.IsEmpty Then Return Nothing
        Dim V As Object = Cell.Value
        If TypeOf V Is String AndAlso CStr(V) = "" Then Return Nothing
        Return V
    End Function

    Private Sub PutValue(Cell As IXLCell, V As Object)
        If V Is Nothing OrElse TypeOf V Is DBNull Then
            Cell.Value = ""
        ElseIf TypeOf V Is String Then
            Dim S As String = CStr(V)
            If Cell.Style.NumberFormat.Format = "@" OrElse Cell.Style.NumberFormat.NumberFormatId = 49 Then
                Cell.SetValue(Of String)(S)
            ElseIf S.StartsWith("=") AndAlso S.Length > 1 Then
                Cell.FormulaA1 = S.Substring(1)
            Else
                Cell.Value = S
            End If
        Else
            Cell.Value = V
        End If
    End Sub

    ''' <summary>One cell: its value (Nothing when empty); more: a 1-based 2-D array.</summary>
    Public Property Value(Optional RangeValueDataType As Object = Nothing) As Object
        Get
            If R1 = R2 AndAlso C1 = C2 Then Return CellValue(First)
            Dim Rl As Integer = Math.Min(R2, R1 + 9999), Cl As Integer = Math.Min(C2, C1 + 999)
            Dim Arr As Array = Array.CreateInstance(GetType(Object), New Integer() {Rl - R1 + 1, Cl - C1 + 1}, New Integer() {1, 1})
            For R As Integer = R1 To Rl
                For C As Integer = C1 To Cl
                    Arr.SetValue(CellValue(Ws.Cell(R, C)), R - R1 + 1, C - C1 + 1)
                Next
            Next
            Return Arr
        End Get
        Set(V As Object)
            If TypeOf V Is Array AndAlso DirectCast(V, Array).Rank = 2 Then
                Dim Arr As Array = DirectCast(V, Array)
                Dim Lr As Integer = Arr.GetLowerBound(0), Lc As Integer = Arr.GetLowerBound(1)
                For R As Integer = R1 To R2
                    For C As Integer = C1 To C2
                        If R - R1 + Lr <= Arr.GetUpperBound(0) AndAlso C - C1 + Lc <= Arr.GetUpperBound(1) Then PutValue(Ws.Cell(R, C), Arr.GetValue(R - R1 + Lr, C - C1 + Lc))
                    Next
                Next
            Else
                For Each Cell As IXLCell In Existing()
                    PutValue(Cell, V)
                Next
            End If
            Touch()
        End Set
    End Property

    ''' <summary>The displayed (formatted) text of the top-left cell.</summary>
    Public ReadOnly Property Text As String
        Get
            Try
                Return DisplayText(First)
            Catch
                Dim V As Object = CellValue(First)
                Return If(V Is Nothing, "", V.ToString)
            End Try
        End Get
    End Property

    ''' <summary>A cell's value through its number format (built-in formats by id when the file names none).</summary>
    Friend Shared Function DisplayText(Cell As IXLCell) As String
        If Cell.DataType = XLDataType.Boolean AndAlso Not Cell.IsEmpty Then Return If(Cell.GetBoolean, "TRUE", "FALSE")
        Dim Nf As IXLNumberFormat = Cell.Style.NumberFormat
        Dim Fmt As String = Nf.Format
        If Fmt = "" Then Fmt = BuiltinFormat(Nf.NumberFormatId)
        If Fmt <> "" AndAlso Fmt <> "General" AndAlso Not Cell.IsEmpty AndAlso Not Cell.HasFormula AndAlso Cell.DataType <> XLDataType.Text Then
            Dim Enf As New ExcelNumberFormat.NumberFormat(Fmt)
            If Enf.IsValid Then Return Enf.Format(Cell.Value, Globalization.CultureInfo.CurrentCulture, False)
        End If
        Return Cell.GetFormattedString
    End Function

    Private Shared Function BuiltinFormat(Id As Integer) As String
        Select Case Id
            Case 1 : Return "0"
            Case 2 : Return "0.00"
            Case 3 : Return "#,##0"
            Case 4 : Return "#,##0.00"
            Case 9 : Return "0%"
            Case 10 : Return "0.00%"
            Case 11 : Return "0.00E+00"
            Case 12 : Return "# ?/?"
            Case 13 : Return "# ??/??"
            Case 14 : Return "m/d/yyyy"
            Case 15 : Return "d-mmm-yy"
            Case 16 : Return "d-mmm"
            Case 17 : Return "mmm-yy"
            Case 18 : Return "h:mm AM/PM"
            Case 19 : Return "h:mm:ss AM/PM"
            Case 20 : Return "h:mm"
            Case 21 : Return "h:mm:ss"
            Case 22 : Return "m/d/yyyy h:mm"
            Case 37 : Return "#,##0 ;(#,##0)"
            Case 38 : Return "#,##0 ;[Red](#,##0)"
            Case 39 : Return "#,##0.00;(#,##0.00)"
            Case 40 : Return "#,##0.00;[Red](#,##0.00)"
            Case 45 : Return "mm:ss"
            Case 46 : Return "[h]:mm:ss"
            Case 47 : Return "mmss.0"
            Case 48 : Return "##0.0E+0"
            Case Else : Return ""
        End Select
    End Function

    ' ---- formatting ----

    Public Property NumberFormat As Object
        Get
            Dim Nf As IXLNumberFormat = First.Style.NumberFormat
            If Nf.Format <> "" Then Return Nf.Format
            If Nf.NumberFormatId = 49 Then Return "@"
            Return "General"
        End Get
        Set(V As Object)
            XRange.Style.NumberFormat.Format = CStr(V)
            Touch()
        End Set
    End Property

    Public Property WrapText As Object
        Get
            Return First.Style.Alignment.WrapText
        End Get
        Set(V As Object)
            XRange.Style.Alignment.WrapText = CBool(V)
            Touch()
        End Set
    End Property

    ''' <summary>-4131 left, -4108 centre, -4152 right, 1 general (and 5 fill, -4130 justify, 7 across selection).</summary>
    Public Property HorizontalAlignment As Object
        Get
            Select Case First.Style.Alignment.Horizontal
                Case XLAlignmentHorizontalValues.Left : Return -4131
                Case XLAlignmentHorizontalValues.Center : Return -4108
                Case XLAlignmentHorizontalValues.Right : Return -4152
                Case XLAlignmentHorizontalValues.Fill : Return 5
                Case XLAlignmentHorizontalValues.Justify : Return -4130
                Case XLAlignmentHorizontalValues.CenterContinuous : Return 7
                Case Else : Return 1
            End Select
        End Get
        Set(V As Object)
            Dim H As XLAlignmentHorizontalValues
            Select Case CInt(V)
                Case -4131 : H = XLAlignmentHorizontalValues.Left
                Case -4108 : H = XLAlignmentHorizontalValues.Center
                Case -4152 : H = XLAlignmentHorizontalValues.Right
                Case 5 : H = XLAlignmentHorizontalValues.Fill
                Case -4130 : H = XLAlignmentHorizontalValues.Justify
                Case 7 : H = XLAlignmentHorizontalValues.CenterContinuous
                Case Else : H = XLAlignmentHorizontalValues.General
            End Select
            XRange.Style.Alignment.Horizontal = H
            Touch()
        End Set
    End Property

    ''' <summary>-4160 top, -4108 centre, -4107 bottom (-4130 justify).</summary>
    Public Property VerticalAlignment As Object
        Get
            Select Case First.Style.Alignment.Vertical
                Case XLAlignmentVerticalValues.Top : Return -4160
                Case XLAlignmentVerticalValues.Center : Return -4108
                Case XLAlignmentVerticalValues.Justify : Return -4130
                Case Else : Return -4107
            End Select
        End Get
        Set(V As Object)
            Dim Va As XLAlignmentVerticalValues
            Select Case CInt(V)
                Case -4160 : Va = XLAlignmentVerticalValues.Top
                Case -4108 : Va = XLAlignmentVerticalValues.Center
                Case -4130 : Va = XLAlignmentVerticalValues.Justify
                Case Else : Va = XLAlignmentVerticalValues.Bottom
            End Select
            XRange.Style.Alignment.Vertical = Va
            Touch()
        End Set
    End Property

    ''' <summary>Text rotation in degrees (-90..90); -4128 horizontal, -4171 upward, -4170 downward, -4166 vertical.</summary>
    Public Property Orientation As Object
        Get
            Dim T As Integer = First.Style.Alignment.TextRotation
            If T = 255 Then Return -4166
            If T > 90 Then Return 90 - T
            Return T
        End Get
        Set(V As Object)
            Dim D As Integer = CInt(V)
            Select Case D
                Case -4128 : D = 0
                Case -4171 : D = 90
                Case -4170 : D = -90
                Case -4166 : D = 255
            End Select
            If D < 0 AndAlso D >= -90 Then D = 90 - D
            XRange.Style.Alignment.TextRotation = D
            Touch()
        End Set
    End Property

    Public ReadOnly Property Font As ExlFont
        Get
            Return New ExlFont(Me)
        End Get
    End Property

    Public ReadOnly Property Interior As ExlInterior
        Get
            Return New ExlInterior(Me)
        End Get
    End Property

    Public ReadOnly Property Borders(Optional Index As Object = Nothing) As Object
        Get
            Dim Coll As New ExlBorders(Me)
            If IsMissing(Index) Then Return Coll
            Return Coll.Item(Index)
        End Get
    End Property

    ' ---- names and comments ----

    ''' <summary>The defined name covering exactly this range; throws when there is none.</summary>
    Public Property Name As Object
        Get
            For Each Nm As ExlName In New ExlNames(Sheet.Book).All
                If Nm.Covers(Sheet, R1, C1, R2, C2) Then Return Nm
            Next
            Throw ExlError("Unable to get the Name property of the Range class")
        End Get
        Set(V As Object)
            Dim Coll As New ExlNames(Sheet.Book)
            Coll.Add(CStr(V), Me)
        End Set
    End Property

    Public ReadOnly Property Comment As ExlComment
        Get
            If Not First.HasComment Then Return Nothing
            Return New ExlComment(Me)
        End Get
    End Property

    ''' <summary>Adds a comment to the top-left cell; throws when it already has one.</summary>
    Public Function AddComment(Optional Text As Object = Nothing) As ExlComment
        If First.HasComment Then Throw ExlError("Application-defined or object-defined error")
        Dim Cm As IXLComment = First.Comment
        If Not IsMissing(Text) Then Cm.AddText(CStr(Text))
        Touch()
        Return New ExlComment(Me)
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Dim Items As New List(Of Object)
        Select Case Mode
            Case ModeRows
                For R As Integer = R1 To Math.Min(R2, R1 + 100000) : Items.Add(New ExlRange(Sheet, R, C1, R, C2, ModeRows))
                Next
            Case ModeColumns
                For C As Integer = C1 To C2 : Items.Add(New ExlRange(Sheet, R1, C, R2, C, ModeColumns))
                Next
            Case Else
                For Each Cell As IXLCell In Existing()
                    Items.Add(New ExlRange(Sheet, Cell.Address.RowNumber, Cell.Address.ColumnNumber, Cell.Address.RowNumber, Cell.Address.ColumnNumber))
                Next
        End Select
        Return New ExlEnumerator(Items.ToArray)
    End Function
End Class

''' <summary>Colour conversions: Excel's BGR Long (R + G×256 + B×65536).</summary>
Public Module ExlColors
    Public Function ToBgr(Color As XLColor, Book As ExlWorkbook) As Integer
        Dim Dc As Drawing.Color
        Try
            If Color.ColorType = XLColorType.Theme Then
                Dim Th As IXLTheme = Book.Wb.Theme
                Select Case Color.ThemeColor
                    Case XLThemeColor.Background1 : Dc = Th.Background1.Color
                    Case XLThemeColor.Text1 : Dc = Th.Text1.Color
                    Case XLThemeColor.Background2 : Dc = Th.Background2.Color
                    Case XLThemeColor.Text2 : Dc = Th.Text2.Color
                    Case XLThemeColor.Accent1 : Dc = Th.Accent1.Color
                    Case XLThemeColor.Accent2 : Dc = Th.Accent2.Color
                    Case XLThemeColor.Accent3 : Dc = Th.Accent3.Color
                    Case XLThemeColor.Accent4 : Dc = Th.Accent4.Color
                    Case XLThemeColor.Accent5 : Dc = Th.Accent5.Color
                    Case XLThemeColor.Accent6 : Dc = Th.Accent6.Color
                    Case XLThemeColor.Hyperlink : Dc = Th.Hyperlink.Color
                    Case Else : Dc = Th.FollowedHyperlink.Color
                End Select
            Else
                Dc = Color.Color
            End If
        Catch
            Dc = Drawing.Color.Black
        End Try
        Return Dc.R + Dc.G * 256 + Dc.B * 65536
    End Function

    Public Function FromBgr(Value As Object) As XLColor
        Dim V As Integer = CInt(Value)
        Return XLColor.FromArgb(V And &HFF, (V >> 8) And &HFF, (V >> 16) And &HFF)
    End Function
End Module

''' <summary>Range.Font.</summary>
Public Class ExlFont
    Inherits ExlObject
    Private ReadOnly _Rng As ExlRange
    Friend Sub New(Rng As ExlRange)
        _Rng = Rng
    End Sub

    Private ReadOnly Property Fnt As IXLFont
        Get
            Return _Rng.First.Style.Font
        End Get
    End Property

    Private Sub Apply(Act As Action(Of IXLFont))
        Act(_Rng.XRange.Style.Font)
        _Rng.Sheet.Book.Touch()
    End Sub

    Public Property Bold As Object
        Get
            Return Fnt.Bold
        End Get
        Set(V As Object)
            Apply(Sub(F) F.Bold = CBool(V))
        End Set
    End Property

    Public Property Name As Object
        Get
            Return Fnt.FontName
        End Get
        Set(V As Object)
            Apply(Sub(F) F.FontName = CStr(V))
        End Set
    End Property

    Public Property Size As Object
        Get
            Return Fnt.FontSize
        End Get
        Set(V As Object)
            Apply(Sub(F) F.FontSize = CDbl(V))
        End Set
    End Property

    Public Property Color As Object
        Get
            Return ToBgr(Fnt.FontColor, _Rng.Sheet.Book)
        End Get
        Set(V As Object)
            Apply(Sub(F) F.FontColor = FromBgr(V))
        End Set
    End Property
End Class

''' <summary>Range.Interior: Color (BGR), ColorIndex and Pattern (-4142 when there is no fill).</summary>
Public Class ExlInterior
    Inherits ExlObject
    Private ReadOnly _Rng As ExlRange
    Friend Sub New(Rng As ExlRange)
        _Rng = Rng
    End Sub

    Private ReadOnly Property HasFill As Boolean
        Get
            Return _Rng.First.Style.Fill.PatternType <> XLFillPatternValues.None
        End Get
    End Property

    Public Property Color As Object
        Get
            If Not HasFill Then Return 16777215
            Return ToBgr(_Rng.First.Style.Fill.BackgroundColor, _Rng.Sheet.Book)
        End Get
        Set(V As Object)
            _Rng.XRange.Style.Fill.BackgroundColor = FromBgr(V)
            _Rng.Sheet.Book.Touch()
        End Set
    End Property

    Public Property ColorIndex As Object
        Get
            If Not HasFill Then Return -4142
            Dim C As XLColor = _Rng.First.Style.Fill.BackgroundColor
            If C.ColorType = XLColorType.Indexed Then Return C.Indexed
            Return 1
        End Get
        Set(V As Object)
            If CInt(V) = -4142 OrElse CInt(V) = 0 Then
                _Rng.XRange.Style.Fill.PatternType = XLFillPatternValues.None
            Else
                _Rng.XRange.Style.Fill.BackgroundColor = XLColor.FromIndex(CInt(V))
            End If
            _Rng.Sheet.Book.Touch()
        End Set
    End Property
End Class

''' <summary>Range.Borders: Item(7 left, 8 top, 9 bottom, 10 right); setting LineStyle here sets all four edges.</summary>
Public Class ExlBorders
    Inherits ExlObject
    Private ReadOnly _Rng As ExlRange
    Friend Sub New(Rng As ExlRange)
        _Rng = Rng
    End Sub

    Default Public ReadOnly Property Item(Index As Object) As ExlBorder
        Get
            Return New ExlBorder(_Rng, CInt(Index))
        End Get
    End Property

    Public Property LineStyle As Object
        Get
            Return Item(7).LineStyle
        End Get
        Set(V As Object)
            For Edge As Integer = 7 To 10 : Item(Edge).LineStyle = V
            Next
        End Set
    End Property

    Public Property Weight As Object
        Get
            Return Item(7).Weight
        End Get
        Set(V As Object)
            For Edge As Integer = 7 To 10 : Item(Edge).Weight = V
            Next
        End Set
    End Property

    Public Property Color As Object
        Get
            Return Item(7).Color
        End Get
        Set(V As Object)
            For Edge As Integer = 7 To 10 : Item(Edge).Color = V
            Next
        End Set
    End Property
End Class

''' <summary>One edge of a range: LineStyle (1 continuous, -4142 none, ...), Weight (1 hairline, 2 thin, -4138 medium, 4 thick), Color.</summary>
Public Class ExlBorder
    Inherits ExlObject
    Private ReadOnly _Rng As ExlRange
    Private ReadOnly _Edge As Integer
    Friend Sub New(Rng As ExlRange, Edge As Integer)
        _Rng = Rng
        _Edge = Edge
    End Sub

    ''' <summary>The cells along this edge of the range.</summary>
    Private Iterator Function EdgeCells() As IEnumerable(Of IXLCell)
        Dim Ws As IXLWorksheet = _Rng.Ws
        Select Case _Edge
            Case 7 : For R As Integer = _Rng.R1 To Math.Min(_Rng.R2, _Rng.R1 + 10000) : Yield Ws.Cell(R, _Rng.C1) : Next
            Case 10 : For R As Integer = _Rng.R1 To Math.Min(_Rng.R2, _Rng.R1 + 10000) : Yield Ws.Cell(R, _Rng.C2) : Next
            Case 8 : For C As Integer = _Rng.C1 To Math.Min(_Rng.C2, _Rng.C1 + 1000) : Yield Ws.Cell(_Rng.R1, C) : Next
            Case Else : For C As Integer = _Rng.C1 To Math.Min(_Rng.C2, _Rng.C1 + 1000) : Yield Ws.Cell(_Rng.R2, C) : Next
        End Select
    End Function

    Private Function GetStyle(Cell As IXLCell) As XLBorderStyleValues
        Dim B As IXLBorder = Cell.Style.Border
        Select Case _Edge
            Case 7 : Return B.LeftBorder
            Case 10 : Return B.RightBorder
            Case 8 : Return B.TopBorder
            Case Else : Return B.BottomBorder
        End Select
    End Function

    Private Sub SetStyle(Cell As IXLCell, S As XLBorderStyleValues)
        Dim B As IXLBorder = Cell.Style.Border
        Select Case _Edge
            Case 7 : B.LeftBorder = S
            Case 10 : B.RightBorder = S
            Case 8 : B.TopBorder = S
            Case Else : B.BottomBorder = S
        End Select
    End Sub

    Private Function GetColor(Cell As IXLCell) As XLColor
        Dim B As IXLBorder = Cell.Style.Border
        Select Case _Edge
            Case 7 : Return B.LeftBorderColor
            Case 10 : Return B.RightBorderColor
            Case 8 : Return B.TopBorderColor
            Case Else : Return B.BottomBorderColor
        End Select
    End Function

    Private Function FirstCell() As IXLCell
        Return EdgeCells.First
    End Function

    Public Property LineStyle As Object
        Get
            Select Case GetStyle(FirstCell)
                Case XLBorderStyleValues.None : Return -4142
                Case XLBorderStyleValues.Dashed, XLBorderStyleValues.MediumDashed : Return -4115
                Case XLBorderStyleValues.Dotted, XLBorderStyleValues.Hair : Return -4118
                Case XLBorderStyleValues.Double : Return -4119
                Case XLBorderStyleValues.DashDot, XLBorderStyleValues.MediumDashDot : Return 4
                Case XLBorderStyleValues.DashDotDot, XLBorderStyleValues.MediumDashDotDot : Return 5
                Case XLBorderStyleValues.SlantDashDot : Return 13
                Case Else : Return 1
            End Select
        End Get
        Set(V As Object)
            Dim S As XLBorderStyleValues
            Select Case CInt(V)
                Case -4142 : S = XLBorderStyleValues.None
                Case -4115 : S = XLBorderStyleValues.Dashed
                Case -4118 : S = XLBorderStyleValues.Dotted
                Case -4119 : S = XLBorderStyleValues.Double
                Case 4 : S = XLBorderStyleValues.DashDot
                Case 5 : S = XLBorderStyleValues.DashDotDot
                Case 13 : S = XLBorderStyleValues.SlantDashDot
                Case Else : S = XLBorderStyleValues.Thin
            End Select
            For Each Cell As IXLCell In EdgeCells() : SetStyle(Cell, S) : Next
            _Rng.Sheet.Book.Touch()
        End Set
    End Property

    Public Property Weight As Object
        Get
            Select Case GetStyle(FirstCell)
                Case XLBorderStyleValues.Hair : Return 1
                Case XLBorderStyleValues.Medium, XLBorderStyleValues.MediumDashed, XLBorderStyleValues.MediumDashDot, XLBorderStyleValues.MediumDashDotDot : Return -4138
                Case XLBorderStyleValues.Thick : Return 4
                Case Else : Return 2
            End Select
        End Get
        Set(V As Object)
            Dim S As XLBorderStyleValues
            Select Case CInt(V)
                Case 1 : S = XLBorderStyleValues.Hair
                Case -4138 : S = XLBorderStyleValues.Medium
                Case 4 : S = XLBorderStyleValues.Thick
                Case Else : S = XLBorderStyleValues.Thin
            End Select
            For Each Cell As IXLCell In EdgeCells() : SetStyle(Cell, S) : Next
            _Rng.Sheet.Book.Touch()
        End Set
    End Property

    Public Property Color As Object
        Get
            Return ToBgr(GetColor(FirstCell), _Rng.Sheet.Book)
        End Get
        Set(V As Object)
            Dim Col As XLColor = FromBgr(V)
            For Each Cell As IXLCell In EdgeCells()
                Dim B As IXLBorder = Cell.Style.Border
                Select Case _Edge
                    Case 7 : B.LeftBorderColor = Col
                    Case 10 : B.RightBorderColor = Col
                    Case 8 : B.TopBorderColor = Col
                    Case Else : B.BottomBorderColor = Col
                End Select
            Next
            _Rng.Sheet.Book.Touch()
        End Set
    End Property
End Class

''' <summary>Range.Comment.</summary>
Public Class ExlComment
    Inherits ExlObject
    Private ReadOnly _Rng As ExlRange
    Friend Sub New(Rng As ExlRange)
        _Rng = Rng
    End Sub

    ''' <summary>Text() reads the comment; Text(x) replaces it.</summary>
    Public Function Text(Optional NewText As Object = Nothing, Optional Start As Object = Nothing, Optional Overwrite As Object = Nothing) As String
        Dim Cm As IXLComment = _Rng.First.Comment
        If Not IsMissing(NewText) Then
            Cm.ClearText()
            Cm.AddText(CStr(NewText))
            _Rng.Sheet.Book.Touch()
        End If
        Return Cm.Text
    End Function

    Public Sub Delete()
        _Rng.First.Clear(XLClearOptions.Comments)
        _Rng.Sheet.Book.Touch()
    End Sub
End Class

''' <summary>Worksheet.Shapes: only AddPicture (PNG/JPEG files) and Count.</summary>
Public Class ExlShapes
    Inherits ExlObject
    Private ReadOnly _Sheet As ExlWorksheet
    Friend Sub New(Sheet As ExlWorksheet)
        _Sheet = Sheet
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _Sheet.Ws.Pictures.Count
        End Get
    End Property

    ''' <summary>AddPicture(file, LinkToFile, SaveWithDocument, Left, Top, Width, Height) in points; -1 keeps the picture's size.</summary>
    Public Function AddPicture(Filename As String, LinkToFile As Object, SaveWithDocument As Object, Left As Object, Top As Object,
                               Optional Width As Object = Nothing, Optional Height As Object = Nothing) As String
        Dim Pic As ClosedXML.Excel.Drawings.IXLPicture = _Sheet.Ws.AddPicture(Filename)
        Pic.MoveTo(CInt(CDbl(Left) / 0.75), CInt(CDbl(Top) / 0.75))
        If Not IsMissing(Width) AndAlso Not IsMissing(Height) AndAlso CDbl(Width) > 0 AndAlso CDbl(Height) > 0 Then
            Pic.WithSize(CInt(CDbl(Width) / 0.75), CInt(CDbl(Height) / 0.75))
        End If
        _Sheet.Book.Touch()
        Return Pic.Name
    End Function
End Class
