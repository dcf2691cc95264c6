' Stand-in for the CAD host's .NET API (Teigha.DatabaseServices: Table and its cells, rows and columns); not the real product.
' A table is a grid of text cells placed at Position, rows running down and columns to the right.

Imports Teigha.Geometry

Namespace Teigha.DatabaseServices

    Public Enum FormatOption
        FormatOptionNone = 0
        ForEditing = 1
        ForExpression = 2
        UseMaximumPrecision = 4
        IgnoreMtextFormat = 8
    End Enum

    Public Enum CellAlignment
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
    End Enum

    ' A view of one cell of a table.
    Public Class Cell
        Private ReadOnly mTable As Table
        Private ReadOnly mRow As Integer
        Private ReadOnly mCol As Integer

        Friend Sub New(tbl As Table, row As Integer, col As Integer)
            mTable = tbl
            mRow = row
            mCol = col
        End Sub

        Private ReadOnly Property Data As Table.CellData
            Get
                Return mTable.CellAt(mRow, mCol)
            End Get
        End Property

        Public Property TextString As String
            Get
                Return Data.Text
            End Get
            Set(value As String)
                Data.Text = If(value, "")
            End Set
        End Property

        Public Property Value As Object
            Get
                Return Data.Text
            End Get
            Set(value As Object)
                Data.Text = If(value Is Nothing, "", Convert.ToString(value, Globalization.CultureInfo.CurrentCulture))
            End Set
        End Property

        Public Function GetTextString(nOption As FormatOption) As String
            Return Data.Text
        End Function

        Public Property Alignment As CellAlignment?
            Get
                Return Data.Alignment
            End Get
            Set(value As CellAlignment?)
                If value.HasValue Then Data.Alignment = value.Value
            End Set
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return mRow
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return mCol
            End Get
        End Property
    End Class

    ' The cells of a table, indexed by row and column.
    Public Class CellRange
        Private ReadOnly mTable As Table

        Friend Sub New(tbl As Table)
            mTable = tbl
        End Sub

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                mTable.CellAt(row, column)
                Return New Cell(mTable, row, column)
            End Get
        End Property
    End Class

    Public Class Row
        Private ReadOnly mTable As Table
        Private ReadOnly mIndex As Integer

        Friend Sub New(tbl As Table, index As Integer)
            mTable = tbl
            mIndex = index
        End Sub

        Public Property Height As Double
            Get
                Return mTable.RowHeightList(mIndex)
            End Get
            Set(value As Double)
                mTable.RowHeightList(mIndex) = value
            End Set
        End Property
    End Class

    Public Class Column
        Private ReadOnly mTable As Table
        Private ReadOnly mIndex As Integer

        Friend Sub New(tbl As Table, index As Integer)
            mTable = tbl
            mIndex = index
        End Sub

        Public Property Width As Double
            Get
                Return mTable.ColumnWidthList(mIndex)
            End Get
            Set(value As Double)
                mTable.ColumnWidthList(mIndex) = value
            End Set
        End Property
    End Class

    Public Class RowsCollection
        Implements IEnumerable

        Private ReadOnly mTable As Table

        Friend Sub New(tbl As Table)
            mTable = tbl
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mTable.RowHeightList.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                If index < 0 OrElse index >= Count Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidIndex)
                Return New Row(mTable, index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim Lst As New List(Of Row)
            For I As Integer = 0 To Count - 1
                Lst.Add(New Row(mTable, I))
            Next
            Return Lst.GetEnumerator()
        End Function
    End Class

    Public Class ColumnsCollection
        Implements IEnumerable

        Private ReadOnly mTable As Table

        Friend Sub New(tbl As Table)
            mTable = tbl
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mTable.ColumnWidthList.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                If index < 0 OrElse index >= Count Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidIndex)
                Return New Column(mTable, index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim Lst As New List(Of Column)
            For I As Integer = 0 To Count - 1
                Lst.Add(New Column(mTable, I))
            Next
            Return Lst.GetEnumerator()
        End Function
    End Class

    ' Table entity: rows of given heights and columns of given widths, one text per cell.
    Public Class Table
        Inherits BlockReference

        Friend Class CellData
            Public Text As String = ""
            Public TextHeight As Double = 0.18
            Public Alignment As CellAlignment = CellAlignment.TopLeft
        End Class

        Friend RowHeightList As New List(Of Double)
        Friend ColumnWidthList As New List(Of Double)
        Private mCells As New List(Of List(Of CellData))

        Public Sub New()
            MyBase.New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbTable"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "ACAD_TABLE"
            End Get
        End Property

        Friend Function CellAt(row As Integer, col As Integer) As CellData
            If row < 0 OrElse row >= RowHeightList.Count OrElse col < 0 OrElse col >= ColumnWidthList.Count Then
                Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidIndex)
            End If
            Return mCells(row)(col)
        End Function

        ' New rows and columns take the size of the last one (or 1 and 5 for the first).
        Public Sub SetSize(rows As Integer, columns As Integer)
            If rows < 1 OrElse columns < 1 Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidInput)
            While RowHeightList.Count > rows : RowHeightList.RemoveAt(RowHeightList.Count - 1) : mCells.RemoveAt(mCells.Count - 1) : End While
            While ColumnWidthList.Count > columns : ColumnWidthList.RemoveAt(ColumnWidthList.Count - 1) : End While
            While ColumnWidthList.Count < columns
                ColumnWidthList.Add(If(ColumnWidthList.Count > 0, ColumnWidthList(ColumnWidthList.Count - 1), 2.5))
            End While
            While RowHeightList.Count < rows
                RowHeightList.Add(If(RowHeightList.Count > 0, RowHeightList(RowHeightList.Count - 1), 0.5))
                mCells.Add(New List(Of CellData))
            End While
            For Each R As List(Of CellData) In mCells
                While R.Count > columns : R.RemoveAt(R.Count - 1) : End While
                While R.Count < columns : R.Add(New CellData()) : End While
            Next
        End Sub

        Public ReadOnly Property NumRows As Integer
            Get
                Return RowHeightList.Count
            End Get
        End Property

        Public ReadOnly Property NumColumns As Integer
            Get
                Return ColumnWidthList.Count
            End Get
        End Property

        Public ReadOnly Property Rows As RowsCollection
            Get
                Return New RowsCollection(Me)
            End Get
        End Property

        Public ReadOnly Property Columns As ColumnsCollection
            Get
                Return New ColumnsCollection(Me)
            End Get
        End Property

        Public ReadOnly Property Cells As CellRange
            Get
                Return New CellRange(Me)
            End Get
        End Property

        Public ReadOnly Property Width As Double
            Get
                Return ColumnWidthList.Sum()
            End Get
        End Property

        Public ReadOnly Property Height As Double
            Get
                Return RowHeightList.Sum()
            End Get
        End Property

        ' Corners of the grid: from Position right by the width and down by the height, turned by Rotation.
        Protected Overrides Function ComputeExtents() As Extents3d
            Dim Ang As Double = Rotation
            Dim Sx As Double = ScaleFactors.X
            Dim Xd As New Vector3d(Math.Cos(Ang) * Width * Sx, Math.Sin(Ang) * Width * Sx, 0)
            Dim Yd As New Vector3d(Math.Sin(Ang) * Height * Sx, -Math.Cos(Ang) * Height * Sx, 0)
            Dim P As Point3d = Position
            Return ExtentsOf(New Point3d() {P, P + Xd, P + Xd + Yd, P + Yd})
        End Function

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            For Each H As Double In RowHeightList
                f.Put("RowHeight", H)
            Next
            For Each W As Double In ColumnWidthList
                f.Put("ColumnWidth", W)
            Next
            ' Cells row by row: height, alignment and the quoted text.
            For Each R As List(Of CellData) In mCells
                For Each C As CellData In R
                    f.Put("Cell", Txt(C.TextHeight) & " " & CInt(C.Alignment).ToString() & " " & Quote(C.Text))
                Next
            Next
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            RowHeightList = New List(Of Double)
            ColumnWidthList = New List(Of Double)
            mCells = New List(Of List(Of CellData))
            Dim Hs As List(Of String) = f.GetAll("RowHeight")
            Dim Ws As List(Of String) = f.GetAll("ColumnWidth")
            If Hs.Count = 0 OrElse Ws.Count = 0 Then Exit Sub
            SetSize(Hs.Count, Ws.Count)
            For I As Integer = 0 To Hs.Count - 1 : RowHeightList(I) = Num(Hs(I)) : Next
            For I As Integer = 0 To Ws.Count - 1 : ColumnWidthList(I) = Num(Ws(I)) : Next
            Dim K As Integer = 0
            For Each S As String In f.GetAll("Cell")
                Dim Rw As Integer = K \ Ws.Count, Cl As Integer = K Mod Ws.Count
                K += 1
                If Rw >= Hs.Count Then Exit For
                Dim T As String = S.TrimStart()
                Dim Sp1 As Integer = T.IndexOf(" "c)
                Dim Sp2 As Integer = If(Sp1 >= 0, T.IndexOf(" "c, Sp1 + 1), -1)
                Dim C As CellData = mCells(Rw)(Cl)
                Dim Hgt As Double, Aln As Integer
                ' "height alignment text" as written; a hand-written line may hold the text alone.
                If Sp2 > 0 AndAlso Double.TryParse(T.Substring(0, Sp1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Hgt) _
                    AndAlso Integer.TryParse(T.Substring(Sp1 + 1, Sp2 - Sp1 - 1), Aln) AndAlso Aln >= 1 AndAlso Aln <= 9 Then
                    C.TextHeight = Hgt
                    C.Alignment = CType(Aln, CellAlignment)
                    C.Text = Unquote(T.Substring(Sp2 + 1))
                Else
                    C.Text = Unquote(T)
                End If
            Next
        End Sub
    End Class

End Namespace
