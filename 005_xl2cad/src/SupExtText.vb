Imports System.Linq
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

''' <summary>Text helpers: turn drawing text laid out as a table into a grid.</summary>
Public Module SupExtText

    ' One piece of text with its extents, centre, height and rotation (degrees).
    Private Class TextItem
        Public Text As String
        Public Ext As Extents3d
        Public Center As Point3d
        Public Height As Double
        Public Rotation As Double
    End Class

    ''' <summary>
    ''' Builds a grid from drawing text. UseLines False: Ids are TEXT/MTEXT laid out in rows and
    ''' columns. UseLines True: Ids are LINE/LWPOLYLINE forming the cell borders, and the text
    ''' of the same space lying inside them fills the cells. Each cell's Tag holds the text
    ''' rotation in degrees (0 = none). The caller holds a transaction.
    ''' </summary>
    Public Function Array2Table(ByVal Ids As List(Of ObjectId), ByVal UseLines As Boolean, ByVal Flag As Boolean) As DataGridView
        If Ids Is Nothing OrElse Ids.Count = 0 Then Return Nothing
        Dim Dbs As Database = Ids(0).Database
        Dim Cells(,) As TextItem = SupExtDatabase.InTrn(Dbs, Function(Trn) If(UseLines, FromLines(Trn, Ids), FromText(Trn, Ids)))
        If Cells Is Nothing Then Return Nothing
        Return ToGrid(Cells)
    End Function

    ' Free text: one column holds the texts whose X extents overlap, one row those whose Y extents
    ' overlap (top row first), so left, centred, right-aligned and turned texts share their cell.
    Private Function FromText(ByVal Trn As Transaction, ByVal Ids As List(Of ObjectId)) As TextItem(,)
        Dim Items As New List(Of TextItem)
        For Each Oid As ObjectId In Ids
            Dim Itm As TextItem = ReadText(Trn.GetObject(Oid, OpenMode.ForRead))
            If Itm IsNot Nothing Then Items.Add(Itm)
        Next
        If Items.Count = 0 Then Return Nothing
        Dim RowIdx As Dictionary(Of TextItem, Integer) = Overlap(Items, Function(I) -I.Ext.MaxPoint.Y, Function(I) -I.Ext.MinPoint.Y)
        Dim ColIdx As Dictionary(Of TextItem, Integer) = Overlap(Items, Function(I) I.Ext.MinPoint.X, Function(I) I.Ext.MaxPoint.X)
        Dim Res(RowIdx.Values.Max, ColIdx.Values.Max) As TextItem
        For Each Itm As TextItem In Items
            Place(Res, RowIdx(Itm), ColIdx(Itm), Itm)
        Next
        Return Res
    End Function

    ' Group index of each text: spans Lo..Hi, taken in ascending order, share a group while they
    ' overlap the group's spans so far.
    Private Function Overlap(ByVal Items As List(Of TextItem), ByVal Lo As Func(Of TextItem, Double), ByVal Hi As Func(Of TextItem, Double)) As Dictionary(Of TextItem, Integer)
        Dim Res As New Dictionary(Of TextItem, Integer)
        Dim Grp As Integer = -1
        Dim Top As Double = Double.MinValue
        For Each Itm As TextItem In Items.OrderBy(Lo)
            If Lo(Itm) > Top Then Grp += 1
            Top = Math.Max(Top, Hi(Itm))
            Res(Itm) = Grp
        Next
        Return Res
    End Function

    ' Linework: horizontal segments give the row borders, vertical ones the column borders.
    Private Function FromLines(ByVal Trn As Transaction, ByVal Ids As List(Of ObjectId)) As TextItem(,)
        Dim HorY As New List(Of Double)
        Dim VerX As New List(Of Double)
        Dim Ext As New Extents3d
        Dim HasExt As Boolean = False
        Dim SpcOid As ObjectId = ObjectId.Null
        For Each Oid As ObjectId In Ids
            Dim Ent As Entity = TryCast(Trn.GetObject(Oid, OpenMode.ForRead), Entity)
            If Ent Is Nothing Then Continue For
            SpcOid = Ent.OwnerId
            Dim Pts As New List(Of Point3d)
            Dim Closed As Boolean = False
            If TypeOf Ent Is Line Then
                Pts.Add(CType(Ent, Line).StartPoint)
                Pts.Add(CType(Ent, Line).EndPoint)
            ElseIf TypeOf Ent Is Polyline Then
                Dim Pli As Polyline = Ent
                For Idx As Integer = 0 To Pli.NumberOfVertices - 1
                    Pts.Add(Pli.GetPoint3dAt(Idx))
                Next
                Closed = Pli.Closed
            End If
            Dim SegCnt As Integer = If(Closed, Pts.Count, Pts.Count - 1)
            For Idx As Integer = 0 To SegCnt - 1
                Dim P1 As Point3d = Pts(Idx)
                Dim P2 As Point3d = Pts((Idx + 1) Mod Pts.Count)
                Dim Dx As Double = Math.Abs(P2.X - P1.X)
                Dim Dy As Double = Math.Abs(P2.Y - P1.Y)
                If Dx + Dy = 0 Then Continue For
                If Dy <= Dx * 0.01 Then HorY.Add((P1.Y + P2.Y) / 2)
                If Dx <= Dy * 0.01 Then VerX.Add((P1.X + P2.X) / 2)
            Next
            For Each Pnt As Point3d In Pts
                If HasExt Then
                    Ext.AddPoint(Pnt)
                Else
                    Ext = New Extents3d(Pnt, Pnt)
                    HasExt = True
                End If
            Next
        Next
        If Not HasExt OrElse SpcOid.IsNull Then Return Nothing
        Dim Tol As Double = Math.Max(Ext.MaxPoint.X - Ext.MinPoint.X, Ext.MaxPoint.Y - Ext.MinPoint.Y) * 0.001
        If Tol <= 0 Then Tol = 0.001
        Dim RowBnd As List(Of Double) = Cluster(HorY.Select(Function(Y) -Y), Tol)
        Dim ColBnd As List(Of Double) = Cluster(VerX, Tol)
        If RowBnd.Count < 2 OrElse ColBnd.Count < 2 Then Return Nothing
        Dim Res(RowBnd.Count - 2, ColBnd.Count - 2) As TextItem
        ' The text inside the borders is searched in the space holding the lines.
        Dim SpcRec As BlockTableRecord = Trn.GetObject(SpcOid, OpenMode.ForRead)
        For Each EntOid As ObjectId In SpcRec
            Dim Itm As TextItem = ReadText(Trn.GetObject(EntOid, OpenMode.ForRead))
            If Itm Is Nothing Then Continue For
            Dim RowIdx As Integer = Band(RowBnd, -Itm.Center.Y)
            Dim ColIdx As Integer = Band(ColBnd, Itm.Center.X)
            If RowIdx >= 0 AndAlso ColIdx >= 0 Then Place(Res, RowIdx, ColIdx, Itm)
        Next
        Return Res
    End Function

    ' Text, centre, height and rotation of a TEXT or MTEXT (Nothing for other objects).
    Private Function ReadText(ByVal Obj As DBObject) As TextItem
        Dim Itm As New TextItem
        If TypeOf Obj Is MText Then
            Dim Mtx As MText = Obj
            Itm.Text = Mtx.Text
            Itm.Height = Mtx.TextHeight
            Itm.Rotation = Mtx.Rotation
        ElseIf TypeOf Obj Is DBText AndAlso Not TypeOf Obj Is AttributeDefinition Then
            Dim Txt As DBText = Obj
            Itm.Text = Txt.TextString
            Itm.Height = Txt.Height
            Itm.Rotation = Txt.Rotation
        Else
            Return Nothing
        End If
        Dim Ent As Entity = Obj
        Try
            Itm.Ext = Ent.GeometricExtents
        Catch
            Itm.Ext = New Extents3d(SupExtEntity.Points(Ent, 0)(0), SupExtEntity.Points(Ent, 0)(0))
        End Try
        Itm.Center = New Point3d((Itm.Ext.MinPoint.X + Itm.Ext.MaxPoint.X) / 2, (Itm.Ext.MinPoint.Y + Itm.Ext.MaxPoint.Y) / 2, 0)
        Itm.Rotation = SupGenDouble.ToDegrees(Itm.Rotation)
        Return Itm
    End Function

    ' Sorted distinct values, values closer than Tol merged to their mean.
    Private Function Cluster(ByVal Vals As IEnumerable(Of Double), ByVal Tol As Double) As List(Of Double)
        Dim Srt As List(Of Double) = Vals.OrderBy(Function(V) V).ToList
        Dim Res As New List(Of Double)
        Dim Grp As New List(Of Double)
        For Each Val As Double In Srt
            If Grp.Count > 0 AndAlso Val - Grp(Grp.Count - 1) > Tol Then
                Res.Add(Grp.Average)
                Grp.Clear()
            End If
            Grp.Add(Val)
        Next
        If Grp.Count > 0 Then Res.Add(Grp.Average)
        Return Res
    End Function

    ' Index of the band between two borders holding Val (-1 when outside).
    Private Function Band(ByVal Bnd As List(Of Double), ByVal Val As Double) As Integer
        For Idx As Integer = 0 To Bnd.Count - 2
            If Val >= Bnd(Idx) AndAlso Val <= Bnd(Idx + 1) Then Return Idx
        Next
        Return -1
    End Function

    ' Puts a text into a cell; a second text in the same cell is added on a new line.
    Private Sub Place(ByVal Cells(,) As TextItem, ByVal Row As Integer, ByVal Col As Integer, ByVal Itm As TextItem)
        If Cells(Row, Col) Is Nothing Then
            Cells(Row, Col) = Itm
        Else
            Dim Old As TextItem = Cells(Row, Col)
            Dim Upper As Boolean = Itm.Center.Y > Old.Center.Y
            Cells(Row, Col) = New TextItem With {
                .Text = If(Upper, Itm.Text & vbLf & Old.Text, Old.Text & vbLf & Itm.Text),
                .Center = Old.Center, .Height = Old.Height, .Rotation = Old.Rotation}
        End If
    End Sub

    Private Function ToGrid(ByVal Cells(,) As TextItem) As DataGridView
        Dim Grd As New DataGridView
        Grd.AllowUserToAddRows = False
        Dim RowCnt As Integer = Cells.GetLength(0)
        Dim ColCnt As Integer = Cells.GetLength(1)
        Grd.ColumnCount = ColCnt
        If RowCnt > 0 Then Grd.Rows.Add(RowCnt)
        For Row As Integer = 0 To RowCnt - 1
            For Col As Integer = 0 To ColCnt - 1
                Dim Itm As TextItem = Cells(Row, Col)
                Dim Cel As DataGridViewCell = Grd.Item(Col, Row)
                Cel.Value = If(Itm Is Nothing, "", Itm.Text)
                Cel.Tag = If(Itm Is Nothing, 0.0, CellRotation(Itm.Rotation))
            Next
        Next
        Return Grd
    End Function

    ' Rotation in whole degrees within -90..90 (upside-down text reads as turned the other way).
    Private Function CellRotation(ByVal Deg As Double) As Double
        Dim Res As Double = Deg Mod 360
        If Res > 180 Then Res -= 360
        If Res <= -180 Then Res += 360
        If Res > 90 Then Res -= 180
        If Res < -90 Then Res += 180
        Return Math.Round(Res)
    End Function

End Module
