' Stand-in for the CAD host's .NET API (Teigha.DatabaseServices: old-style polylines, meshes, vertices); not the real product.
' Polyline2d, Polyline3d and PolyFaceMesh own their vertices as separate objects; For Each yields the vertex ids.

Imports Teigha.Geometry

Namespace Teigha.DatabaseServices

    Public Enum Poly2dType
        SimplePoly = 0
        FitCurvePoly = 1
        QuadSplinePoly = 2
        CubicSplinePoly = 3
    End Enum

    Public Enum Poly3dType
        SimplePoly = 0
        QuadSplinePoly = 1
        CubicSplinePoly = 2
    End Enum

    Public Enum PolyMeshType
        SimpleMesh = 0
        QuadSurfaceMesh = 5
        CubicSurfaceMesh = 6
        BezierSurfaceMesh = 8
    End Enum

    ' Base of the vertex objects owned by old-style polylines and meshes.
    Public MustInherit Class Vertex
        Inherits Entity

        Protected Friend mPosition As Point3d = New Point3d(0, 0, 0)

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "VERTEX"
            End Get
        End Property

        Protected Overrides Function ComputeExtents() As Extents3d
            Return New Extents3d(mPosition, mPosition)
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            mPosition = mPosition.TransformBy(m)
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Position", mPosition)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mPosition = If(f.Has("Position"), f.GetPoint3d("Position"), New Point3d(0, 0, 0))
        End Sub
    End Class

    Public Class Vertex2d
        Inherits Vertex

        Private mBulge As Double
        Private mStartWidth As Double
        Private mEndWidth As Double

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDb2dVertex"
            End Get
        End Property

        Public Property Position As Point3d
            Get
                Return mPosition
            End Get
            Set(value As Point3d)
                mPosition = value
            End Set
        End Property

        Public Property Bulge As Double
            Get
                Return mBulge
            End Get
            Set(value As Double)
                mBulge = value
            End Set
        End Property

        Public Property StartWidth As Double
            Get
                Return mStartWidth
            End Get
            Set(value As Double)
                mStartWidth = value
            End Set
        End Property

        Public Property EndWidth As Double
            Get
                Return mEndWidth
            End Get
            Set(value As Double)
                mEndWidth = value
            End Set
        End Property

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Bulge", mBulge)
            f.Put("StartWidth", mStartWidth)
            f.Put("EndWidth", mEndWidth)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mBulge = f.GetDouble("Bulge", 0.0)
            mStartWidth = f.GetDouble("StartWidth", 0.0)
            mEndWidth = f.GetDouble("EndWidth", 0.0)
        End Sub
    End Class

    Public Class PolylineVertex3d
        Inherits Vertex

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDb3dPolylineVertex"
            End Get
        End Property

        Public Property Position As Point3d
            Get
                Return mPosition
            End Get
            Set(value As Point3d)
                mPosition = value
            End Set
        End Property
    End Class

    Public Class PolyFaceMeshVertex
        Inherits Vertex

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbPolyFaceMeshVertex"
            End Get
        End Property

        Public Property Position As Point3d
            Get
                Return mPosition
            End Get
            Set(value As Point3d)
                mPosition = value
            End Set
        End Property
    End Class

    ' Face of a polyface mesh: up to four 1-based vertex numbers (negative = invisible edge).
    Public Class FaceRecord
        Inherits Vertex

        Private mIdx(3) As Short

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbFaceRecord"
            End Get
        End Property

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Indexes", String.Join(",", mIdx))
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mIdx = New Short(3) {}
            Dim S() As String = f.GetString("Indexes", "0,0,0,0").Split(","c)
            For I As Integer = 0 To Math.Min(3, S.Length - 1)
                mIdx(I) = Short.Parse(S(I).Trim())
            Next
        End Sub
    End Class

    ' Curve or entity owning vertex objects: keeps their ids, appends new ones to its database.
    ' Vertices given before the owner is in a database wait in mPending until it is.
    Friend Class VertexOwner
        Friend Subs As New List(Of ObjectId)
        Friend Pending As New List(Of Vertex)

        Friend Sub Flush(owner As DBObject)
            If owner.Database Is Nothing OrElse Pending.Count = 0 Then Exit Sub
            Dim Lst As New List(Of Vertex)(Pending)
            Pending.Clear()
            For Each V As Vertex In Lst
                Subs.Add(owner.Database.AddObject(V, owner.ObjectId))
            Next
        End Sub

        ' Live vertices in order (erased ones left out).
        Friend Function Vertices(owner As DBObject) As List(Of Vertex)
            Dim Res As New List(Of Vertex)
            For Each Id As ObjectId In Subs
                Dim V As Vertex = TryCast(ObjOf(Id), Vertex)
                If V IsNot Nothing AndAlso Not V.IsErased Then Res.Add(V)
            Next
            Res.AddRange(Pending)
            Return Res
        End Function

        Friend Function Ids(owner As DBObject) As List(Of ObjectId)
            Flush(owner)
            Return New List(Of ObjectId)(Subs)
        End Function

        Friend Sub Write(f As DwgFiler)
            For Each Id As ObjectId In Subs
                f.Put("Sub", Id)
            Next
            ' Vertices not yet in a database (a copy or snapshot of an unsaved owner).
            For Each V As Vertex In Pending
                f.Put("PendingVertex", V.GetType().Name & " " & Txt(V.mPosition.X) & "," & Txt(V.mPosition.Y) & "," & Txt(V.mPosition.Z))
            Next
        End Sub

        Friend Sub Read(f As DwgFiler, owner As DBObject)
            Subs = ReadIdList(f, "Sub")
            Pending = New List(Of Vertex)
            ' A copy outside any database takes copies of the vertices instead of sharing them.
            If owner.Database Is Nothing AndAlso Subs.Count > 0 Then
                For Each Id As ObjectId In Subs
                    Dim V As Vertex = TryCast(ObjOf(Id), Vertex)
                    If V IsNot Nothing AndAlso Not V.IsErased Then Pending.Add(DirectCast(V.Clone(), Vertex))
                Next
                Subs.Clear()
            End If
            For Each S As String In f.GetAll("PendingVertex")
                Dim T As String = S.Trim()
                Dim Sp As Integer = T.IndexOf(" "c)
                Dim V As Vertex = TryCast(DBObject.CreateByType(Type.GetType("Teigha.DatabaseServices." & T.Substring(0, Sp))), Vertex)
                If V Is Nothing Then Continue For
                V.mPosition = DwgFiler.ParsePoint3d(T.Substring(Sp + 1))
                Pending.Add(V)
            Next
        End Sub

        Friend Sub Attach(child As DBObject)
            If TypeOf child Is Vertex AndAlso Not Subs.Contains(child.ObjectId) Then Subs.Add(child.ObjectId)
        End Sub
    End Class

    ' 2D polyline (old style): vertices with bulges and widths, in the XY plane at Elevation.
    Public Class Polyline2d
        Inherits Curve
        Implements IEnumerable

        Private mOwn As New VertexOwner()
        Private mClosed As Boolean
        Private mElevation As Double
        Private mWidth As Double
        Private mType As Poly2dType = Poly2dType.SimplePoly

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDb2dPolyline"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "POLYLINE"
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mOwn.Ids(Me).GetEnumerator()
        End Function

        Friend Overrides Function HasChild(id As ObjectId) As Boolean
            Return mOwn.Subs.Contains(id)
        End Function

        Friend Overrides Sub AttachChild(child As DBObject, key As String)
            mOwn.Attach(child)
        End Sub

        Private Function Verts() As List(Of Vertex2d)
            Return mOwn.Vertices(Me).OfType(Of Vertex2d)().ToList()
        End Function

        Private Sub Loop2d(ByRef pts As List(Of Point2d), ByRef bulges As List(Of Double))
            pts = New List(Of Point2d) : bulges = New List(Of Double)
            For Each V As Vertex2d In Verts()
                pts.Add(New Point2d(V.Position.X, V.Position.Y))
                bulges.Add(V.Bulge)
            Next
        End Sub

        Public Property Elevation As Double
            Get
                Return mElevation
            End Get
            Set(value As Double)
                mElevation = value
            End Set
        End Property

        ' Setting it gives every vertex that width.
        Public Property ConstantWidth As Double
            Get
                Return mWidth
            End Get
            Set(value As Double)
                mWidth = value
                For Each V As Vertex2d In Verts()
                    If V.Database IsNot Nothing Then V.Database.TouchForWrite(V)
                    V.StartWidth = value
                    V.EndWidth = value
                Next
            End Set
        End Property

        Public Property DefaultStartWidth As Double
            Get
                Return mWidth
            End Get
            Set(value As Double)
                mWidth = value
            End Set
        End Property

        Public Overrides Property Closed As Boolean
            Get
                Return mClosed
            End Get
            Set(value As Boolean)
                mClosed = value
            End Set
        End Property

        Public Overrides ReadOnly Property StartParam As Double
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property EndParam As Double
            Get
                Dim N As Integer = Verts().Count
                If N = 0 Then Return 0
                Return If(mClosed, N, N - 1)
            End Get
        End Property

        Public Overrides Function GetPointAtParameter(value As Double) As Point3d
            Dim Pts As List(Of Point2d) = Nothing, Bls As List(Of Double) = Nothing
            Loop2d(Pts, Bls)
            If Pts.Count = 0 Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.DegenerateGeometry)
            If Not mClosed AndAlso value >= Pts.Count - 1 Then Return New Point3d(Pts(Pts.Count - 1).X, Pts(Pts.Count - 1).Y, mElevation)
            If mClosed AndAlso value >= Pts.Count Then Return New Point3d(Pts(0).X, Pts(0).Y, mElevation)
            Return LoopPointAt(Pts, Bls, value, mElevation)
        End Function

        Public Overrides Function GetDistanceAtParameter(value As Double) As Double
            Dim Pts As List(Of Point2d) = Nothing, Bls As List(Of Double) = Nothing
            Loop2d(Pts, Bls)
            Return LoopDistanceAt(Pts, Bls, Math.Min(value, EndParam))
        End Function

        Public Overrides ReadOnly Property Length As Double
            Get
                Dim Pts As List(Of Point2d) = Nothing, Bls As List(Of Double) = Nothing
                Loop2d(Pts, Bls)
                Return LoopLength(Pts, Bls, mClosed)
            End Get
        End Property

        Public Overrides ReadOnly Property Area As Double
            Get
                Dim Pts As List(Of Point2d) = Nothing, Bls As List(Of Double) = Nothing
                Loop2d(Pts, Bls)
                Return Math.Abs(LoopArea(Pts, Bls))
            End Get
        End Property

        Protected Overrides Function ComputeExtents() As Extents3d
            Dim Pts As List(Of Point2d) = Nothing, Bls As List(Of Double) = Nothing
            Loop2d(Pts, Bls)
            Return ExtentsOf(LoopPoints(Pts, Bls, mClosed, mElevation))
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            Dim Flip As Boolean = Mirrors(m)
            Dim Sc As Double = ScaleOf(m)
            For Each V As Vertex2d In Verts()
                If V.Database IsNot Nothing Then V.Database.TouchForWrite(V)
                Dim P As Point3d = New Point3d(V.Position.X, V.Position.Y, mElevation).TransformBy(m)
                V.Position = New Point3d(P.X, P.Y, 0)
                If Flip Then V.Bulge = -V.Bulge
                V.StartWidth *= Sc
                V.EndWidth *= Sc
            Next
            mElevation = New Point3d(0, 0, mElevation).TransformBy(m).Z
            mWidth *= Sc
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Closed", mClosed)
            f.Put("Elevation", mElevation)
            f.Put("ConstantWidth", mWidth)
            f.Put("PolyType", CInt(mType))
            mOwn.Write(f)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mClosed = f.GetBool("Closed", False)
            mElevation = f.GetDouble("Elevation", 0.0)
            mWidth = f.GetDouble("ConstantWidth", 0.0)
            mType = CType(f.GetInt("PolyType", 0), Poly2dType)
            mOwn = New VertexOwner()
            mOwn.Read(f, Me)
        End Sub
    End Class

    ' 3D polyline: straight segments through its vertices.
    Public Class Polyline3d
        Inherits Curve
        Implements IEnumerable

        Private mOwn As New VertexOwner()
        Private mClosed As Boolean
        Private mType As Poly3dType = Poly3dType.SimplePoly

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDb3dPolyline"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "POLYLINE"
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mOwn.Ids(Me).GetEnumerator()
        End Function

        Friend Overrides Function HasChild(id As ObjectId) As Boolean
            Return mOwn.Subs.Contains(id)
        End Function

        Friend Overrides Sub AttachChild(child As DBObject, key As String)
            mOwn.Attach(child)
        End Sub

        Private Function Pts() As List(Of Point3d)
            Dim Res As New List(Of Point3d)
            For Each V As Vertex In mOwn.Vertices(Me)
                Res.Add(V.mPosition)
            Next
            Return Res
        End Function

        Public Overrides Property Closed As Boolean
            Get
                Return mClosed
            End Get
            Set(value As Boolean)
                mClosed = value
            End Set
        End Property

        Public Overrides ReadOnly Property StartParam As Double
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property EndParam As Double
            Get
                Dim N As Integer = Pts().Count
                If N = 0 Then Return 0
                Return If(mClosed, N, N - 1)
            End Get
        End Property

        Public Overrides Function GetPointAtParameter(value As Double) As Point3d
            Dim P As List(Of Point3d) = Pts()
            If P.Count = 0 Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.DegenerateGeometry)
            Dim N As Integer = P.Count
            Dim I As Integer = CInt(Math.Floor(value))
            If I < 0 Then I = 0
            If Not mClosed AndAlso I >= N - 1 Then Return P(N - 1)
            If mClosed AndAlso I >= N Then Return P(0)
            Dim T As Double = value - I
            Dim A As Point3d = P(I), B As Point3d = P((I + 1) Mod N)
            Return A + (B - A) * T
        End Function

        Public Overrides Function GetDistanceAtParameter(value As Double) As Double
            Return PathDistanceAt(Pts(), mClosed, Math.Min(value, EndParam))
        End Function

        Public Overrides ReadOnly Property Length As Double
            Get
                Dim P As List(Of Point3d) = Pts()
                Dim Sum As Double = 0
                For I As Integer = 1 To P.Count - 1
                    Sum += P(I - 1).DistanceTo(P(I))
                Next
                If mClosed AndAlso P.Count > 1 Then Sum += P(P.Count - 1).DistanceTo(P(0))
                Return Sum
            End Get
        End Property

        Public Overrides ReadOnly Property Area As Double
            Get
                If Not mClosed Then Return 0
                Dim P2 As New List(Of Point2d)
                For Each P As Point3d In Pts()
                    P2.Add(New Point2d(P.X, P.Y))
                Next
                Return Math.Abs(LoopArea(P2, New List(Of Double)))
            End Get
        End Property

        Protected Overrides Function ComputeExtents() As Extents3d
            Return ExtentsOf(Pts())
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            For Each V As Vertex In mOwn.Vertices(Me)
                If V.Database IsNot Nothing Then V.Database.TouchForWrite(V)
                V.mPosition = V.mPosition.TransformBy(m)
            Next
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Closed", mClosed)
            f.Put("PolyType", CInt(mType))
            mOwn.Write(f)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mClosed = f.GetBool("Closed", False)
            mType = CType(f.GetInt("PolyType", 0), Poly3dType)
            mOwn = New VertexOwner()
            mOwn.Read(f, Me)
        End Sub
    End Class

    ' Polyface mesh: vertices followed by face records; For Each yields both kinds of ids.
    Public Class PolyFaceMesh
        Inherits Entity
        Implements IEnumerable

        Private mOwn As New VertexOwner()

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbPolyFaceMesh"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "POLYLINE"
            End Get
        End Property

        Public ReadOnly Property NumVertices As Integer
            Get
                Return mOwn.Vertices(Me).OfType(Of PolyFaceMeshVertex)().Count()
            End Get
        End Property

        Public ReadOnly Property NumFaces As Integer
            Get
                Return mOwn.Vertices(Me).OfType(Of FaceRecord)().Count()
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mOwn.Ids(Me).GetEnumerator()
        End Function

        Friend Overrides Function HasChild(id As ObjectId) As Boolean
            Return mOwn.Subs.Contains(id)
        End Function

        Friend Overrides Sub AttachChild(child As DBObject, key As String)
            mOwn.Attach(child)
        End Sub

        Protected Overrides Function ComputeExtents() As Extents3d
            Return ExtentsOf(mOwn.Vertices(Me).OfType(Of PolyFaceMeshVertex)().Select(Function(V) V.Position))
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            For Each V As PolyFaceMeshVertex In mOwn.Vertices(Me).OfType(Of PolyFaceMeshVertex)()
                If V.Database IsNot Nothing Then V.Database.TouchForWrite(V)
                V.Position = V.Position.TransformBy(m)
            Next
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            mOwn.Write(f)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mOwn = New VertexOwner()
            mOwn.Read(f, Me)
        End Sub
    End Class

    ' Polygon mesh: an M x N grid of points (kept inline here).
    Public Class PolygonMesh
        Inherits Entity

        Private mPts As New List(Of Point3d)
        Private mM As Short
        Private mN As Short
        Private mMClosed As Boolean
        Private mNClosed As Boolean
        Private mType As PolyMeshType = PolyMeshType.SimpleMesh

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbPolygonMesh"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "POLYLINE"
            End Get
        End Property

        Public ReadOnly Property MSize As Short
            Get
                Return mM
            End Get
        End Property

        Public ReadOnly Property NSize As Short
            Get
                Return mN
            End Get
        End Property

        Public ReadOnly Property IsMClosed As Boolean
            Get
                Return mMClosed
            End Get
        End Property

        Public ReadOnly Property IsNClosed As Boolean
            Get
                Return mNClosed
            End Get
        End Property

        Protected Overrides Function ComputeExtents() As Extents3d
            Return ExtentsOf(mPts)
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            For I As Integer = 0 To mPts.Count - 1
                mPts(I) = mPts(I).TransformBy(m)
            Next
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("MSize", CInt(mM))
            f.Put("NSize", CInt(mN))
            f.Put("MClosed", mMClosed)
            f.Put("NClosed", mNClosed)
            f.Put("MeshType", CInt(mType))
            For Each P As Point3d In mPts
                f.Put("Vertex", P)
            Next
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mM = CShort(f.GetInt("MSize", 0))
            mN = CShort(f.GetInt("NSize", 0))
            mMClosed = f.GetBool("MClosed", False)
            mNClosed = f.GetBool("NClosed", False)
            mType = CType(f.GetInt("MeshType", 0), PolyMeshType)
            mPts = New List(Of Point3d)
            For Each S As String In f.GetAll("Vertex")
                mPts.Add(DwgFiler.ParsePoint3d(S))
            Next
        End Sub
    End Class

End Namespace
