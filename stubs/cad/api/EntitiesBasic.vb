' Stand-in for the CAD host's .NET API (Teigha.DatabaseServices basic entities: Line, Arc, Circle,
' Polyline, DBText, MText, attributes, BlockReference, DBPoint, Solid); not the real product.
' Geometry is real: extents, lengths, areas and transforms are computed from the entity's data.

Imports Teigha.Geometry

Namespace Teigha.DatabaseServices

    ' Object coordinate system of a normal (the arbitrary-axis rule) and small helpers.
    Friend Module Ocs
        Friend Function OcsXAxis(n As Vector3d) As Vector3d
            n = n.GetNormal()
            Dim ax As Vector3d
            If Math.Abs(n.X) < 1.0 / 64 AndAlso Math.Abs(n.Y) < 1.0 / 64 Then
                ax = Vector3d.YAxis.CrossProduct(n)
            Else
                ax = Vector3d.ZAxis.CrossProduct(n)
            End If
            Return ax.GetNormal()
        End Function

        Friend Function OcsYAxis(n As Vector3d) As Vector3d
            Return n.GetNormal().CrossProduct(OcsXAxis(n)).GetNormal()
        End Function

        ' OCS (x, y, elevation) to world.
        Friend Function OcsToWcs(x As Double, y As Double, z As Double, n As Vector3d) As Point3d
            Dim ax = OcsXAxis(n), ay = OcsYAxis(n), nz = n.GetNormal()
            Return New Point3d(ax.X * x + ay.X * y + nz.X * z, ax.Y * x + ay.Y * y + nz.Y * z, ax.Z * x + ay.Z * y + nz.Z * z)
        End Function

        ' World to OCS (x, y, z).
        Friend Function WcsToOcs(p As Point3d, n As Vector3d) As Point3d
            Dim v = New Vector3d(p.X, p.Y, p.Z)
            Return New Point3d(v.DotProduct(OcsXAxis(n)), v.DotProduct(OcsYAxis(n)), v.DotProduct(n.GetNormal()))
        End Function

        ' Angle of a world direction in the OCS plane of n.
        Friend Function OcsAngle(v As Vector3d, n As Vector3d) As Double
            Dim a = Math.Atan2(v.DotProduct(OcsYAxis(n)), v.DotProduct(OcsXAxis(n)))
            If a < 0 Then a += 2 * Math.PI
            Return a
        End Function

        Friend Function NormAngle(a As Double) As Double
            a = a Mod (2 * Math.PI)
            If a < 0 Then a += 2 * Math.PI
            Return a
        End Function

        ' True when m mirrors (negative determinant).
        Friend Function IsMirrorTransform(m As Matrix3d) As Boolean
            Dim x = Vector3d.XAxis.TransformBy(m), y = Vector3d.YAxis.TransformBy(m), z = Vector3d.ZAxis.TransformBy(m)
            Return x.CrossProduct(y).DotProduct(z) < 0
        End Function

        ' Uniform scale of m (length of the transformed X axis).
        Friend Function OcsScale(m As Matrix3d) As Double
            Return Vector3d.XAxis.TransformBy(m).Length
        End Function

        ' Normal after transform: oriented like the transformed plane axes.
        Friend Function OcsTransformNormal(n As Vector3d, m As Matrix3d) As Vector3d
            Dim ax = OcsXAxis(n).TransformBy(m), ay = OcsYAxis(n).TransformBy(m)
            Return ax.CrossProduct(ay).GetNormal()
        End Function

        ' Points of an arc in the plane of n (start angle a0, sweep > 0) at its ends and quadrant angles.
        Friend Function OcsArcPoints(c As Point3d, r As Double, a0 As Double, sweep As Double, n As Vector3d) As List(Of Point3d)
            Dim pts As New List(Of Point3d)
            Dim ax = OcsXAxis(n), ay = OcsYAxis(n)
            Dim addAt = Sub(a As Double) pts.Add(c + ax * (r * Math.Cos(a)) + ay * (r * Math.Sin(a)))
            addAt(a0)
            addAt(a0 + sweep)
            Dim k = Math.Ceiling(a0 / (Math.PI / 2))
            While k * Math.PI / 2 < a0 + sweep
                addAt(k * Math.PI / 2)
                k += 1
            End While
            If Math.Abs(n.Z) < 0.999999 Then
                For i = 1 To 63
                    addAt(a0 + sweep * i / 64)
                Next
            End If
            Return pts
        End Function

        Friend Function StandInTextWidth(text As String, height As Double, widthFactor As Double) As Double
            Return If(text, "").Length * 0.8 * height * widthFactor
        End Function
    End Module

    ' ----------------------------------------------------------------------------------------------
    Public Class Line
        Inherits Curve

        Private mStart As Point3d
        Private mEnd As Point3d
        Private mNormal As Vector3d = Vector3d.ZAxis
        Private mThickness As Double

        Public Sub New()
        End Sub

        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            mStart = pointer1
            mEnd = pointer2
        End Sub

        Public Overrides Property StartPoint As Point3d
            Get
                Return mStart
            End Get
            Set(value As Point3d)
                mStart = value
            End Set
        End Property

        Public Overrides Property EndPoint As Point3d
            Get
                Return mEnd
            End Get
            Set(value As Point3d)
                mEnd = value
            End Set
        End Property

        Public Overrides Property Normal As Vector3d
            Get
                Return mNormal
            End Get
            Set(value As Vector3d)
                mNormal = value
            End Set
        End Property

        Public Property Thickness As Double
            Get
                Return mThickness
            End Get
            Set(value As Double)
                mThickness = value
            End Set
        End Property

        Public ReadOnly Property Delta As Vector3d
            Get
                Return mStart.GetVectorTo(mEnd)
            End Get
        End Property

        Public ReadOnly Property Angle As Double
            Get
                Return NormAngle(Math.Atan2(mEnd.Y - mStart.Y, mEnd.X - mStart.X))
            End Get
        End Property

        Public Overrides ReadOnly Property Length As Double
            Get
                Return mStart.DistanceTo(mEnd)
            End Get
        End Property

        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return Length
            End Get
        End Property

        Public Overrides Function GetPointAtParameter(value As Double) As Point3d
            Dim len = Length
            If len = 0 Then Return mStart
            Return mStart + Delta * (value / len)
        End Function

        Public Overrides Function GetDistanceAtParameter(value As Double) As Double
            Return value
        End Function

        Public Overrides Sub ReverseCurve()
            Dim t = mStart
            mStart = mEnd
            mEnd = t
        End Sub

        Protected Overrides Sub TransformCore(transform As Matrix3d)
            mStart = mStart.TransformBy(transform)
            mEnd = mEnd.TransformBy(transform)
            mNormal = mNormal.TransformBy(transform).GetNormal()
        End Sub

        Protected Overrides Function ComputeExtents() As Extents3d
            Return ExtentsOf({mStart, mEnd})
        End Function

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("StartPoint", mStart)
            f.Put("EndPoint", mEnd)
            If Not mNormal.Equals(Vector3d.ZAxis) Then f.Put("Normal", mNormal)
            If mThickness <> 0 Then f.Put("Thickness", mThickness)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mStart = f.GetPoint3d("StartPoint")
            mEnd = f.GetPoint3d("EndPoint")
            mNormal = f.GetVector3d("Normal", Vector3d.ZAxis)
            mThickness = f.GetDouble("Thickness", 0)
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    Public Class Circle
        Inherits Curve

        Private mCenter As Point3d
        Private mRadius As Double
        Private mNormal As Vector3d = Vector3d.ZAxis
        Private mThickness As Double

        Public Sub New()
        End Sub

        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            mCenter = center
            mNormal = normal.GetNormal()
            mRadius = radius
        End Sub

        Public Property Center As Point3d
            Get
                Return mCenter
            End Get
            Set(value As Point3d)
                mCenter = value
            End Set
        End Property

        Public Property Radius As Double
            Get
                Return mRadius
            End Get
            Set(value As Double)
                mRadius = value
            End Set
        End Property

        Public Property Diameter As Double
            Get
                Return 2 * mRadius
            End Get
            Set(value As Double)
                mRadius = value / 2
            End Set
        End Property

        Public Property Circumference As Double
            Get
                Return 2 * Math.PI * mRadius
            End Get
            Set(value As Double)
                mRadius = value / (2 * Math.PI)
            End Set
        End Property

        Public Property Thickness As Double
            Get
                Return mThickness
            End Get
            Set(value As Double)
                mThickness = value
            End Set
        End Property

        Public Overrides Property Normal As Vector3d
            Get
                Return mNormal
            End Get
            Set(value As Vector3d)
                mNormal = value.GetNormal()
            End Set
        End Property

        Public Overrides Property Closed As Boolean
            Get
                Return True
            End Get
            Set(value As Boolean)
            End Set
        End Property

        Public Overrides ReadOnly Property Area As Double
            Get
                Return Math.PI * mRadius * mRadius
            End Get
        End Property

        Public Overrides ReadOnly Property Length As Double
            Get
                Return 2 * Math.PI * mRadius
            End Get
        End Property

        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return 2 * Math.PI
            End Get
        End Property

        Public Overrides Function GetPointAtParameter(value As Double) As Point3d
            Return mCenter + OcsXAxis(mNormal) * (mRadius * Math.Cos(value)) + OcsYAxis(mNormal) * (mRadius * Math.Sin(value))
        End Function

        Public Overrides Function GetDistanceAtParameter(value As Double) As Double
            Return mRadius * value
        End Function

        Public Overrides Sub ReverseCurve()
            mNormal = mNormal.Negate()
        End Sub

        Protected Overrides Sub TransformCore(transform As Matrix3d)
            Dim ax = OcsXAxis(mNormal)
            mRadius = ax.TransformBy(transform).Length * mRadius
            mNormal = OcsTransformNormal(mNormal, transform)
            mCenter = mCenter.TransformBy(transform)
        End Sub

        Protected Overrides Function ComputeExtents() As Extents3d
            Dim n = mNormal.GetNormal()
            Dim hx = mRadius * Math.Sqrt(Math.Max(0, 1 - n.X * n.X))
            Dim hy = mRadius * Math.Sqrt(Math.Max(0, 1 - n.Y * n.Y))
            Dim hz = mRadius * Math.Sqrt(Math.Max(0, 1 - n.Z * n.Z))
            Return New Extents3d(New Point3d(mCenter.X - hx, mCenter.Y - hy, mCenter.Z - hz), New Point3d(mCenter.X + hx, mCenter.Y + hy, mCenter.Z + hz))
        End Function

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Center", mCenter)
            f.Put("Radius", mRadius)
            If Not mNormal.Equals(Vector3d.ZAxis) Then f.Put("Normal", mNormal)
            If mThickness <> 0 Then f.Put("Thickness", mThickness)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mCenter = f.GetPoint3d("Center")
            mRadius = f.GetDouble("Radius", 0)
            mNormal = f.GetVector3d("Normal", Vector3d.ZAxis)
            mThickness = f.GetDouble("Thickness", 0)
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    ' Arc: counterclockwise about Normal from StartAngle to EndAngle (angles in the OCS).
    Public Class Arc
        Inherits Curve

        Private mCenter As Point3d
        Private mRadius As Double
        Private mStart As Double
        Private mEnd As Double
        Private mNormal As Vector3d = Vector3d.ZAxis
        Private mThickness As Double

        Public Sub New()
        End Sub

        Public Sub New(center As Point3d, normal As Vector3d, radius As Double, startAngle As Double, endAngle As Double)
            mCenter = center
            mNormal = normal.GetNormal()
            mRadius = radius
            mStart = NormAngle(startAngle)
            mEnd = NormAngle(endAngle)
        End Sub

        Public Property Center As Point3d
            Get
                Return mCenter
            End Get
            Set(value As Point3d)
                mCenter = value
            End Set
        End Property

        Public Property Radius As Double
            Get
                Return mRadius
            End Get
            Set(value As Double)
                mRadius = value
            End Set
        End Property

        Public Property StartAngle As Double
            Get
                Return mStart
            End Get
            Set(value As Double)
                mStart = NormAngle(value)
            End Set
        End Property

        Public Property EndAngle As Double
            Get
                Return mEnd
            End Get
            Set(value As Double)
                mEnd = NormAngle(value)
            End Set
        End Property

        Public ReadOnly Property TotalAngle As Double
            Get
                Dim s = mEnd - mStart
                If s <= 0 Then s += 2 * Math.PI
                Return s
            End Get
        End Property

        Public Property Thickness As Double
            Get
                Return mThickness
            End Get
            Set(value As Double)
                mThickness = value
            End Set
        End Property

        Public Overrides Property Normal As Vector3d
            Get
                Return mNormal
            End Get
            Set(value As Vector3d)
                mNormal = value.GetNormal()
            End Set
        End Property

        Public Overrides ReadOnly Property StartParam As Double
            Get
                Return mStart
            End Get
        End Property

        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return mStart + TotalAngle
            End Get
        End Property

        Public Overrides Property StartPoint As Point3d
            Get
                Return GetPointAtParameter(mStart)
            End Get
            Set(value As Point3d)
                mStart = OcsAngle(mCenter.GetVectorTo(value), mNormal)
            End Set
        End Property

        Public Overrides Property EndPoint As Point3d
            Get
                Return GetPointAtParameter(mEnd)
            End Get
            Set(value As Point3d)
                mEnd = OcsAngle(mCenter.GetVectorTo(value), mNormal)
            End Set
        End Property

        Public Overrides ReadOnly Property Length As Double
            Get
                Return mRadius * TotalAngle
            End Get
        End Property

        ' Area between the arc and its chord.
        Public Overrides ReadOnly Property Area As Double
            Get
                Dim t = TotalAngle
                Return mRadius * mRadius / 2 * (t - Math.Sin(t))
            End Get
        End Property

        Public Overrides Function GetPointAtParameter(value As Double) As Point3d
            Return mCenter + OcsXAxis(mNormal) * (mRadius * Math.Cos(value)) + OcsYAxis(mNormal) * (mRadius * Math.Sin(value))
        End Function

        Public Overrides Function GetDistanceAtParameter(value As Double) As Double
            Return mRadius * (value - mStart)
        End Function

        Public Overrides Sub ReverseCurve()
            ' Same points, run the other way: flip the normal; OCS angles follow.
            Dim sp = StartPoint, ep = EndPoint
            mNormal = mNormal.Negate()
            mStart = OcsAngle(mCenter.GetVectorTo(ep), mNormal)
            mEnd = OcsAngle(mCenter.GetVectorTo(sp), mNormal)
        End Sub

        Protected Overrides Sub TransformCore(transform As Matrix3d)
            Dim sp = StartPoint.TransformBy(transform), ep = EndPoint.TransformBy(transform)
            Dim c = mCenter.TransformBy(transform)
            Dim n = OcsTransformNormal(mNormal, transform)
            If IsMirrorTransform(transform) Then
                n = n.Negate()
                Dim t = sp : sp = ep : ep = t
            End If
            mRadius = c.DistanceTo(sp)
            mCenter = c
            mNormal = n
            mStart = OcsAngle(c.GetVectorTo(sp), n)
            mEnd = OcsAngle(c.GetVectorTo(ep), n)
        End Sub

        Protected Overrides Function ComputeExtents() As Extents3d
            Return ExtentsOf(OcsArcPoints(mCenter, mRadius, mStart, TotalAngle, mNormal))
        End Function

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Center", mCenter)
            f.Put("Radius", mRadius)
            f.Put("StartAngle", mStart)
            f.Put("EndAngle", mEnd)
            If Not mNormal.Equals(Vector3d.ZAxis) Then f.Put("Normal", mNormal)
            If mThickness <> 0 Then f.Put("Thickness", mThickness)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mCenter = f.GetPoint3d("Center")
            mRadius = f.GetDouble("Radius", 0)
            mStart = NormAngle(f.GetDouble("StartAngle", 0))
            mEnd = NormAngle(f.GetDouble("EndAngle", 0))
            mNormal = f.GetVector3d("Normal", Vector3d.ZAxis)
            mThickness = f.GetDouble("Thickness", 0)
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    ' Lightweight polyline: 2D vertices (OCS) at an elevation, with bulges and widths.
    Public Class Polyline
        Inherits Curve

        Private Structure Vertex
            Public Pt As Point2d
            Public Bulge As Double
            Public StartWidth As Double
            Public EndWidth As Double
        End Structure

        Private mVerts As New List(Of Vertex)
        Private mClosed As Boolean
        Private mElevation As Double
        Private mNormal As Vector3d = Vector3d.ZAxis
        Private mThickness As Double

        Public Sub New()
        End Sub

        Public Sub New(vertices As Integer)
            mVerts = New List(Of Vertex)(Math.Max(0, vertices))
        End Sub

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "LWPOLYLINE"
            End Get
        End Property

        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return mVerts.Count
            End Get
        End Property

        Private Sub CheckIndex(index As Integer)
            If index < 0 OrElse index >= mVerts.Count Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidIndex)
        End Sub

        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            If index < 0 OrElse index > mVerts.Count Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidIndex)
            mVerts.Insert(index, New Vertex With {.Pt = pt, .Bulge = bulge, .StartWidth = startWidth, .EndWidth = endWidth})
        End Sub

        Public Sub RemoveVertexAt(index As Integer)
            CheckIndex(index)
            mVerts.RemoveAt(index)
        End Sub

        Public Function GetPoint2dAt(index As Integer) As Point2d
            CheckIndex(index)
            Return mVerts(index).Pt
        End Function

        Public Function GetPoint3dAt(index As Integer) As Point3d
            CheckIndex(index)
            Return OcsToWcs(mVerts(index).Pt.X, mVerts(index).Pt.Y, mElevation, mNormal)
        End Function

        Public Sub SetPointAt(index As Integer, pt As Point2d)
            CheckIndex(index)
            Dim v = mVerts(index)
            v.Pt = pt
            mVerts(index) = v
        End Sub

        Public Function GetBulgeAt(index As Integer) As Double
            CheckIndex(index)
            Return mVerts(index).Bulge
        End Function

        Public Sub SetBulgeAt(index As Integer, bulge As Double)
            CheckIndex(index)
            Dim v = mVerts(index)
            v.Bulge = bulge
            mVerts(index) = v
        End Sub

        Public Function GetStartWidthAt(index As Integer) As Double
            CheckIndex(index)
            Return mVerts(index).StartWidth
        End Function

        Public Sub SetStartWidthAt(index As Integer, startWidth As Double)
            CheckIndex(index)
            Dim v = mVerts(index)
            v.StartWidth = startWidth
            mVerts(index) = v
        End Sub

        Public Function GetEndWidthAt(index As Integer) As Double
            CheckIndex(index)
            Return mVerts(index).EndWidth
        End Function

        Public Sub SetEndWidthAt(index As Integer, endWidth As Double)
            CheckIndex(index)
            Dim v = mVerts(index)
            v.EndWidth = endWidth
            mVerts(index) = v
        End Sub

        ' The common width of all segments (0 when they differ).
        Public Property ConstantWidth As Double
            Get
                If mVerts.Count = 0 Then Return 0
                Dim w = mVerts(0).StartWidth
                For Each v In mVerts
                    If v.StartWidth <> w OrElse v.EndWidth <> w Then Return 0
                Next
                Return w
            End Get
            Set(value As Double)
                For i = 0 To mVerts.Count - 1
                    Dim v = mVerts(i)
                    v.StartWidth = value
                    v.EndWidth = value
                    mVerts(i) = v
                Next
            End Set
        End Property

        Public ReadOnly Property HasBulges As Boolean
            Get
                For Each v In mVerts
                    If v.Bulge <> 0 Then Return True
                Next
                Return False
            End Get
        End Property

        Public ReadOnly Property HasWidth As Boolean
            Get
                For Each v In mVerts
                    If v.StartWidth <> 0 OrElse v.EndWidth <> 0 Then Return True
                Next
                Return False
            End Get
        End Property

        Public ReadOnly Property IsOnlyLines As Boolean
            Get
                Return Not HasBulges
            End Get
        End Property

        Public Overrides Property Closed As Boolean
            Get
                Return mClosed
            End Get
            Set(value As Boolean)
                mClosed = value
            End Set
        End Property

        Public Property Elevation As Double
            Get
                Return mElevation
            End Get
            Set(value As Double)
                mElevation = value
            End Set
        End Property

        Public Property Thickness As Double
            Get
                Return mThickness
            End Get
            Set(value As Double)
                mThickness = value
            End Set
        End Property

        Public Overrides Property Normal As Vector3d
            Get
                Return mNormal
            End Get
            Set(value As Vector3d)
                mNormal = value.GetNormal()
            End Set
        End Property

        Private ReadOnly Property SegmentCount As Integer
            Get
                If mVerts.Count < 2 Then Return 0
                Return If(mClosed, mVerts.Count, mVerts.Count - 1)
            End Get
        End Property

        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return SegmentCount
            End Get
        End Property

        Public Overrides Property StartPoint As Point3d
            Get
                If mVerts.Count = 0 Then Return Point3d.Origin
                Return GetPoint3dAt(0)
            End Get
            Set(value As Point3d)
                If mVerts.Count > 0 Then
                    Dim o = WcsToOcs(value, mNormal)
                    SetPointAt(0, New Point2d(o.X, o.Y))
                End If
            End Set
        End Property

        Public Overrides Property EndPoint As Point3d
            Get
                If mVerts.Count = 0 Then Return Point3d.Origin
                Return If(mClosed, GetPoint3dAt(0), GetPoint3dAt(mVerts.Count - 1))
            End Get
            Set(value As Point3d)
                If mVerts.Count > 0 Then
                    Dim o = WcsToOcs(value, mNormal)
                    SetPointAt(If(mClosed, 0, mVerts.Count - 1), New Point2d(o.X, o.Y))
                End If
            End Set
        End Property

        ' Segment i in the OCS: from a to b with bulge; arc center, radius, start angle and signed sweep.
        Private Sub SegmentArc(i As Integer, ByRef c As Point2d, ByRef r As Double, ByRef a0 As Double, ByRef sweep As Double)
            Dim a = mVerts(i).Pt, b = mVerts((i + 1) Mod mVerts.Count).Pt
            Dim bulge = mVerts(i).Bulge
            sweep = 4 * Math.Atan(bulge)
            Dim chord = a.GetDistanceTo(b)
            r = chord / (2 * Math.Abs(Math.Sin(sweep / 2)))
            ' Center: from the chord midpoint along the left normal by the signed sagitta offset.
            Dim mx = (a.X + b.X) / 2, my = (a.Y + b.Y) / 2
            Dim dx = (b.X - a.X) / chord, dy = (b.Y - a.Y) / chord
            Dim h = r * Math.Cos(sweep / 2) * Math.Sign(bulge)
            ' Left normal of the chord is (-dy, dx); a positive bulge (counterclockwise) has its center on the left.
            c = New Point2d(mx - dy * h, my + dx * h)
            a0 = Math.Atan2(a.Y - c.Y, a.X - c.X)
        End Sub

        Private Function SegmentLength(i As Integer) As Double
            Dim a = mVerts(i).Pt, b = mVerts((i + 1) Mod mVerts.Count).Pt
            Dim chord = a.GetDistanceTo(b)
            If mVerts(i).Bulge = 0 OrElse chord = 0 Then Return chord
            Dim c As Point2d, r, a0, sweep As Double
            SegmentArc(i, c, r, a0, sweep)
            Return Math.Abs(r * sweep)
        End Function

        Private Function PointOnSegment(i As Integer, t As Double) As Point2d
            Dim a = mVerts(i).Pt, b = mVerts((i + 1) Mod mVerts.Count).Pt
            If mVerts(i).Bulge = 0 OrElse a.GetDistanceTo(b) = 0 Then Return New Point2d(a.X + (b.X - a.X) * t, a.Y + (b.Y - a.Y) * t)
            Dim c As Point2d, r, a0, sweep As Double
            SegmentArc(i, c, r, a0, sweep)
            Dim ang = a0 + sweep * t
            Return New Point2d(c.X + r * Math.Cos(ang), c.Y + r * Math.Sin(ang))
        End Function

        Public Overrides ReadOnly Property Length As Double
            Get
                Dim total = 0.0
                For i = 0 To SegmentCount - 1
                    total += SegmentLength(i)
                Next
                Return total
            End Get
        End Property

        ' Enclosed area (as if closed), arcs included.
        Public Overrides ReadOnly Property Area As Double
            Get
                If mVerts.Count < 2 Then Return 0
                Dim sum = 0.0
                Dim n = mVerts.Count
                For i = 0 To n - 1
                    Dim a = mVerts(i).Pt, b = mVerts((i + 1) Mod n).Pt
                    sum += a.X * b.Y - b.X * a.Y
                Next
                sum /= 2
                For i = 0 To n - 1
                    If Not mClosed AndAlso i = n - 1 Then Exit For
                    If mVerts(i).Bulge = 0 Then Continue For
                    Dim c As Point2d, r, a0, sweep As Double
                    SegmentArc(i, c, r, a0, sweep)
                    Dim t = Math.Abs(sweep)
                    sum += Math.Sign(mVerts(i).Bulge) * r * r / 2 * (t - Math.Sin(t))
                Next
                Return Math.Abs(sum)
            End Get
        End Property

        Public Overrides Function GetPointAtParameter(value As Double) As Point3d
            If mVerts.Count = 0 Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidInput)
            If SegmentCount = 0 Then Return GetPoint3dAt(0)
            value = Math.Max(0, Math.Min(SegmentCount, value))
            Dim i = CInt(Math.Floor(value))
            If i >= SegmentCount Then i = SegmentCount - 1
            Dim p = PointOnSegment(i, value - i)
            Return OcsToWcs(p.X, p.Y, mElevation, mNormal)
        End Function

        Public Overrides Function GetDistanceAtParameter(value As Double) As Double
            Dim total = 0.0
            Dim i = 0
            While i < SegmentCount AndAlso i + 1 <= value
                total += SegmentLength(i)
                i += 1
            End While
            If i < SegmentCount AndAlso value > i Then total += SegmentLength(i) * (value - i)
            Return total
        End Function

        Public Overrides Sub ReverseCurve()
            Dim n = mVerts.Count
            If n < 2 Then Return
            Dim old = New List(Of Vertex)(mVerts)
            Dim res As New List(Of Vertex)
            If mClosed Then
                ' Keep vertex 0 first: 0, n-1, ..., 1; segment k of the result is old segment (n-k) mod n reversed.
                Dim order As New List(Of Integer) From {0}
                For i = n - 1 To 1 Step -1
                    order.Add(i)
                Next
                For k = 0 To n - 1
                    Dim seg = (order((k + 1) Mod n))  ' old segment from order(k+1) to order(k)
                    Dim v = old(order(k))
                    v.Bulge = -old(seg).Bulge
                    v.StartWidth = old(seg).EndWidth
                    v.EndWidth = old(seg).StartWidth
                    res.Add(v)
                Next
            Else
                For k = 0 To n - 1
                    Dim v = old(n - 1 - k)
                    If k < n - 1 Then
                        Dim seg = old(n - 2 - k)
                        v.Bulge = -seg.Bulge
                        v.StartWidth = seg.EndWidth
                        v.EndWidth = seg.StartWidth
                    Else
                        v.Bulge = 0
                        v.StartWidth = 0
                        v.EndWidth = 0
                    End If
                    res.Add(v)
                Next
            End If
            mVerts = res
        End Sub

        Protected Overrides Sub TransformCore(transform As Matrix3d)
            Dim pts As New List(Of Point3d)
            For i = 0 To mVerts.Count - 1
                pts.Add(GetPoint3dAt(i).TransformBy(transform))
            Next
            Dim n = OcsTransformNormal(mNormal, transform)
            Dim flip = IsMirrorTransform(transform)
            If flip Then n = n.Negate()
            Dim s = OcsScale(transform)
            mNormal = n
            For i = 0 To mVerts.Count - 1
                Dim o = WcsToOcs(pts(i), n)
                Dim v = mVerts(i)
                v.Pt = New Point2d(o.X, o.Y)
                If flip Then v.Bulge = -v.Bulge
                v.StartWidth *= s
                v.EndWidth *= s
                mVerts(i) = v
                mElevation = o.Z
            Next
        End Sub

        Protected Overrides Function ComputeExtents() As Extents3d
            Dim pts As New List(Of Point3d)
            For i = 0 To mVerts.Count - 1
                pts.Add(GetPoint3dAt(i))
            Next
            For i = 0 To SegmentCount - 1
                If mVerts(i).Bulge = 0 Then Continue For
                Dim c As Point2d, r, a0, sweep As Double
                SegmentArc(i, c, r, a0, sweep)
                Dim start = If(sweep >= 0, a0, a0 + sweep)
                For Each p In OcsArcPoints(New Point3d(c.X, c.Y, mElevation), r, start, Math.Abs(sweep), Vector3d.ZAxis)
                    pts.Add(OcsToWcs(p.X, p.Y, mElevation, mNormal))
                Next
            Next
            Return ExtentsOf(pts)
        End Function

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            If mClosed Then f.Put("Closed", True)
            If mElevation <> 0 Then f.Put("Elevation", mElevation)
            If Not mNormal.Equals(Vector3d.ZAxis) Then f.Put("Normal", mNormal)
            If mThickness <> 0 Then f.Put("Thickness", mThickness)
            ' Vertex = x,y[,bulge[,startWidth,endWidth]]
            For Each v In mVerts
                Dim t = DwgFiler.Format(v.Pt)
                If v.Bulge <> 0 OrElse v.StartWidth <> 0 OrElse v.EndWidth <> 0 Then t &= "," & DwgFiler.Format(v.Bulge)
                If v.StartWidth <> 0 OrElse v.EndWidth <> 0 Then t &= "," & DwgFiler.Format(v.StartWidth) & "," & DwgFiler.Format(v.EndWidth)
                f.PutRaw("Vertex", t)
            Next
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mClosed = f.GetBool("Closed")
            mElevation = f.GetDouble("Elevation", 0)
            mNormal = f.GetVector3d("Normal", Vector3d.ZAxis)
            mThickness = f.GetDouble("Thickness", 0)
            mVerts = New List(Of Vertex)
            For Each t In f.GetAll("Vertex")
                Dim n = DwgFiler.ParseNumbers(t)
                Dim v As New Vertex With {.Pt = New Point2d(If(n.Length > 0, n(0), 0), If(n.Length > 1, n(1), 0))}
                If n.Length > 2 Then v.Bulge = n(2)
                If n.Length > 4 Then v.StartWidth = n(3) : v.EndWidth = n(4)
                mVerts.Add(v)
            Next
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    Public Class DBPoint
        Inherits Entity

        Private mPosition As Point3d
        Private mNormal As Vector3d = Vector3d.ZAxis
        Private mThickness As Double

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbPoint"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "POINT"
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

        Public Property Thickness As Double
            Get
                Return mThickness
            End Get
            Set(value As Double)
                mThickness = value
            End Set
        End Property

        Protected Overrides Sub TransformCore(transform As Matrix3d)
            mPosition = mPosition.TransformBy(transform)
        End Sub

        Protected Overrides Function ComputeExtents() As Extents3d
            Return New Extents3d(mPosition, mPosition)
        End Function

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Position", mPosition)
            If Not mNormal.Equals(Vector3d.ZAxis) Then f.Put("Normal", mNormal)
            If mThickness <> 0 Then f.Put("Thickness", mThickness)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mPosition = f.GetPoint3d("Position")
            mNormal = f.GetVector3d("Normal", Vector3d.ZAxis)
            mThickness = f.GetDouble("Thickness", 0)
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    ' 2D solid: three or four corners (in the drawing's order 0,1,2,3).
    Public Class Solid
        Inherits Entity

        Private mPts(3) As Point3d
        Private mNormal As Vector3d = Vector3d.ZAxis
        Private mThickness As Double

        Public Sub New()
        End Sub

        Public Sub New(pointer1 As Point3d, pointer2 As Point3d, pointer3 As Point3d, pointer4 As Point3d)
            mPts = {pointer1, pointer2, pointer3, pointer4}
        End Sub

        Public Function GetPointAt(index As Short) As Point3d
            If index < 0 OrElse index > 3 Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidIndex)
            Return mPts(index)
        End Function

        Public Sub SetPointAt(index As Short, point As Point3d)
            If index < 0 OrElse index > 3 Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidIndex)
            mPts(index) = point
        End Sub

        Public Property Thickness As Double
            Get
                Return mThickness
            End Get
            Set(value As Double)
                mThickness = value
            End Set
        End Property

        Protected Overrides Sub TransformCore(transform As Matrix3d)
            For i = 0 To 3
                mPts(i) = mPts(i).TransformBy(transform)
            Next
        End Sub

        Protected Overrides Function ComputeExtents() As Extents3d
            Return ExtentsOf(mPts)
        End Function

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            For i = 0 To 3
                f.Put("Point" & i, mPts(i))
            Next
            If Not mNormal.Equals(Vector3d.ZAxis) Then f.Put("Normal", mNormal)
            If mThickness <> 0 Then f.Put("Thickness", mThickness)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            Dim pts(3) As Point3d
            For i = 0 To 3
                pts(i) = If(f.Has("Point" & i), f.GetPoint3d("Point" & i), pts(Math.Max(0, i - 1)))
            Next
            mPts = pts
            mNormal = f.GetVector3d("Normal", Vector3d.ZAxis)
            mThickness = f.GetDouble("Thickness", 0)
        End Sub
    End Class


    ' ----------------------------------------------------------------------------------------------
    ' Single-line text. Position is the left baseline point; with another justification the
    ' AlignmentPoint is the anchor and Position follows from it.
    Public Class DBText
        Inherits Entity

        Private mPosition As Point3d
        Private mAlign As Point3d
        Private mHeight As Double = 2.5
        Private mText As String = ""
        Private mRotation As Double
        Private mHMode As TextHorizontalMode = TextHorizontalMode.TextLeft
        Private mVMode As TextVerticalMode = TextVerticalMode.TextBase
        Private mWidthFactor As Double = 1.0
        Private mOblique As Double
        Private mStyleName As String = "Standard"
        Private mStyleId As ObjectId
        Private mNormal As Vector3d = Vector3d.ZAxis
        Private mThickness As Double
        Private mMirrorX As Boolean
        Private mMirrorY As Boolean

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbText"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "TEXT"
            End Get
        End Property

        Private ReadOnly Property IsLeftBase As Boolean
            Get
                Return (mHMode = TextHorizontalMode.TextLeft AndAlso mVMode = TextVerticalMode.TextBase) OrElse
                       mHMode = TextHorizontalMode.TextAlign OrElse mHMode = TextHorizontalMode.TextFit
            End Get
        End Property

        Private ReadOnly Property Dir As Vector3d
            Get
                Return OcsXAxis(mNormal) * Math.Cos(mRotation) + OcsYAxis(mNormal) * Math.Sin(mRotation)
            End Get
        End Property

        Private ReadOnly Property Up As Vector3d
            Get
                Return mNormal.GetNormal().CrossProduct(Dir)
            End Get
        End Property

        Private ReadOnly Property TextWidthNow As Double
            Get
                If mHMode = TextHorizontalMode.TextAlign OrElse mHMode = TextHorizontalMode.TextFit Then
                    Dim d = mPosition.DistanceTo(mAlign)
                    If d > 0 Then Return d
                End If
                Return StandInTextWidth(mText, mHeight, mWidthFactor)
            End Get
        End Property

        ' Offset of the left baseline point from the anchor, along the text.
        Private Sub AnchorOffset(ByRef dx As Double, ByRef dy As Double)
            Dim w = TextWidthNow
            Select Case mHMode
                Case TextHorizontalMode.TextCenter, TextHorizontalMode.TextMid : dx = -w / 2
                Case TextHorizontalMode.TextRight : dx = -w
                Case Else : dx = 0
            End Select
            Select Case mVMode
                Case TextVerticalMode.TextVerticalMid : dy = -mHeight / 2
                Case TextVerticalMode.TextTop : dy = -mHeight
                Case Else : dy = If(mHMode = TextHorizontalMode.TextMid, -mHeight / 2, 0)
            End Select
        End Sub

        Public Property Position As Point3d
            Get
                If IsLeftBase Then Return mPosition
                Dim dx, dy As Double
                AnchorOffset(dx, dy)
                Return mAlign + Dir * dx + Up * dy
            End Get
            Set(value As Point3d)
                mPosition = value
            End Set
        End Property

        Public Property AlignmentPoint As Point3d
            Get
                Return mAlign
            End Get
            Set(value As Point3d)
                mAlign = value
            End Set
        End Property

        Public Property Height As Double
            Get
                Return mHeight
            End Get
            Set(value As Double)
                mHeight = value
            End Set
        End Property

        Public Property TextString As String
            Get
                Return mText
            End Get
            Set(value As String)
                mText = If(value, "")
            End Set
        End Property

        Public Property Rotation As Double
            Get
                Return mRotation
            End Get
            Set(value As Double)
                mRotation = value
            End Set
        End Property

        Private Shared ReadOnly JustifyMap As Integer(,) = {
            {AttachmentPoint.BaseLeft, TextHorizontalMode.TextLeft, TextVerticalMode.TextBase},
            {AttachmentPoint.BaseCenter, TextHorizontalMode.TextCenter, TextVerticalMode.TextBase},
            {AttachmentPoint.BaseRight, TextHorizontalMode.TextRight, TextVerticalMode.TextBase},
            {AttachmentPoint.BaseAlign, TextHorizontalMode.TextAlign, TextVerticalMode.TextBase},
            {AttachmentPoint.BaseFit, TextHorizontalMode.TextFit, TextVerticalMode.TextBase},
            {AttachmentPoint.BaseMid, TextHorizontalMode.TextMid, TextVerticalMode.TextBase},
            {AttachmentPoint.BottomLeft, TextHorizontalMode.TextLeft, TextVerticalMode.TextBottom},
            {AttachmentPoint.BottomCenter, TextHorizontalMode.TextCenter, TextVerticalMode.TextBottom},
            {AttachmentPoint.BottomRight, TextHorizontalMode.TextRight, TextVerticalMode.TextBottom},
            {AttachmentPoint.MiddleLeft, TextHorizontalMode.TextLeft, TextVerticalMode.TextVerticalMid},
            {AttachmentPoint.MiddleCenter, TextHorizontalMode.TextCenter, TextVerticalMode.TextVerticalMid},
            {AttachmentPoint.MiddleRight, TextHorizontalMode.TextRight, TextVerticalMode.TextVerticalMid},
            {AttachmentPoint.TopLeft, TextHorizontalMode.TextLeft, TextVerticalMode.TextTop},
            {AttachmentPoint.TopCenter, TextHorizontalMode.TextCenter, TextVerticalMode.TextTop},
            {AttachmentPoint.TopRight, TextHorizontalMode.TextRight, TextVerticalMode.TextTop}}

        Public Property Justify As AttachmentPoint
            Get
                For i = 0 To JustifyMap.GetLength(0) - 1
                    If JustifyMap(i, 1) = mHMode AndAlso JustifyMap(i, 2) = mVMode Then Return CType(JustifyMap(i, 0), AttachmentPoint)
                Next
                Return AttachmentPoint.BaseLeft
            End Get
            Set(value As AttachmentPoint)
                For i = 0 To JustifyMap.GetLength(0) - 1
                    If JustifyMap(i, 0) = value Then
                        mHMode = CType(JustifyMap(i, 1), TextHorizontalMode)
                        mVMode = CType(JustifyMap(i, 2), TextVerticalMode)
                        Return
                    End If
                Next
            End Set
        End Property

        Public ReadOnly Property IsDefaultAlignment As Boolean
            Get
                Return mHMode = TextHorizontalMode.TextLeft AndAlso mVMode = TextVerticalMode.TextBase
            End Get
        End Property

        Public Property WidthFactor As Double
            Get
                Return mWidthFactor
            End Get
            Set(value As Double)
                mWidthFactor = value
            End Set
        End Property

        Public Property Oblique As Double
            Get
                Return mOblique
            End Get
            Set(value As Double)
                mOblique = value
            End Set
        End Property

        Public Property Thickness As Double
            Get
                Return mThickness
            End Get
            Set(value As Double)
                mThickness = value
            End Set
        End Property

        Public Property IsMirroredInX As Boolean
            Get
                Return mMirrorX
            End Get
            Set(value As Boolean)
                mMirrorX = value
            End Set
        End Property

        Public Property IsMirroredInY As Boolean
            Get
                Return mMirrorY
            End Get
            Set(value As Boolean)
                mMirrorY = value
            End Set
        End Property

        Public Property TextStyleId As ObjectId
            Get
                If mStyleId.IsNull AndAlso mDb IsNot Nothing Then ResolveNames(False)
                Return mStyleId
            End Get
            Set(value As ObjectId)
                mStyleId = value
                Dim rec = If(value.IsNull, Nothing, TryCast(value.Db.FindObject(value.HandleValue), SymbolTableRecord))
                If rec IsNot Nothing Then mStyleName = rec.Name
            End Set
        End Property

        Public ReadOnly Property TextStyleName As String
            Get
                Dim rec = If(mStyleId.IsNull, Nothing, TryCast(mStyleId.Db.FindObject(mStyleId.HandleValue), SymbolTableRecord))
                Return If(rec Is Nothing, mStyleName, rec.Name)
            End Get
        End Property

        Friend Overrides Sub ResolveNames(create As Boolean)
            MyBase.ResolveNames(create)
            If mDb Is Nothing OrElse (Not mStyleId.IsNull AndAlso mStyleId.Db Is mDb) Then Return
            Dim id = mDb.FindRecord(mDb.TextStyleTableId, mStyleName)
            If id.IsNull AndAlso create Then id = mDb.AddRecord(mDb.TextStyleTableId, New TextStyleTableRecord() With {.Name = mStyleName})
            If Not id.IsNull Then mStyleId = id
        End Sub

        Protected Overrides Sub SetDefaultsCore(db As Database)
            If db IsNot Nothing AndAlso Not db.Textstyle.IsNull Then TextStyleId = db.Textstyle
        End Sub

        Protected Overrides Sub TransformCore(transform As Matrix3d)
            Dim d = Dir.TransformBy(transform)
            Dim u = Up.TransformBy(transform)
            Dim n = OcsTransformNormal(mNormal, transform)
            If IsMirrorTransform(transform) Then
                n = n.Negate()
                mMirrorX = Not mMirrorX
            End If
            mPosition = mPosition.TransformBy(transform)
            mAlign = mAlign.TransformBy(transform)
            mHeight *= u.Length
            mNormal = n
            mRotation = OcsAngle(d, n)
        End Sub

        Protected Overrides Function ComputeExtents() As Extents3d
            Dim p = Position
            Dim w = TextWidthNow
            Dim d = Dir, u = Up
            Return ExtentsOf({p, p + d * w, p + u * mHeight, p + d * w + u * mHeight})
        End Function

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Position", mPosition)
            If Not IsLeftBase OrElse Not mAlign.Equals(Point3d.Origin) Then f.Put("AlignmentPoint", mAlign)
            f.Put("Height", mHeight)
            f.Put("TextString", mText)
            If mRotation <> 0 Then f.Put("Rotation", mRotation)
            If mHMode <> TextHorizontalMode.TextLeft Then f.Put("HorizontalMode", mHMode)
            If mVMode <> TextVerticalMode.TextBase Then f.Put("VerticalMode", mVMode)
            If mWidthFactor <> 1.0 Then f.Put("WidthFactor", mWidthFactor)
            If mOblique <> 0 Then f.Put("Oblique", mOblique)
            f.Put("Style", TextStyleName)
            If Not mNormal.Equals(Vector3d.ZAxis) Then f.Put("Normal", mNormal)
            If mThickness <> 0 Then f.Put("Thickness", mThickness)
            If mMirrorX Then f.Put("IsMirroredInX", True)
            If mMirrorY Then f.Put("IsMirroredInY", True)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            mStyleName = f.GetString("Style", "Standard")
            mStyleId = ObjectId.Null
            MyBase.ReadFields(f)
            mPosition = f.GetPoint3d("Position")
            mHeight = f.GetDouble("Height", 2.5)
            mText = f.GetString("TextString", "")
            mRotation = f.GetDouble("Rotation", 0)
            mHMode = f.GetEnum("HorizontalMode", TextHorizontalMode.TextLeft)
            mVMode = f.GetEnum("VerticalMode", TextVerticalMode.TextBase)
            If f.Has("Justify") Then Justify = f.GetEnum("Justify", AttachmentPoint.BaseLeft)
            ' A justified text written by hand may give only Position: it is then the anchor.
            mAlign = f.GetPoint3d("AlignmentPoint", If(IsLeftBase, Point3d.Origin, mPosition))
            mWidthFactor = f.GetDouble("WidthFactor", 1.0)
            mOblique = f.GetDouble("Oblique", 0)
            mNormal = f.GetVector3d("Normal", Vector3d.ZAxis)
            mThickness = f.GetDouble("Thickness", 0)
            mMirrorX = f.GetBool("IsMirroredInX")
            mMirrorY = f.GetBool("IsMirroredInY")
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    Public Class AttributeDefinition
        Inherits DBText

        Private mTag As String = ""
        Private mPrompt As String = ""
        Private mInvisible, mConstant, mPreset, mVerifiable As Boolean
        Private mLockPosition As Boolean
        Private mFieldLength As Integer

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbAttributeDefinition"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "ATTDEF"
            End Get
        End Property

        Public Property Tag As String
            Get
                Return mTag
            End Get
            Set(value As String)
                mTag = If(value, "")
            End Set
        End Property

        Public Property Invisible As Boolean
            Get
                Return mInvisible
            End Get
            Set(value As Boolean)
                mInvisible = value
            End Set
        End Property

        Public Property Constant As Boolean
            Get
                Return mConstant
            End Get
            Set(value As Boolean)
                mConstant = value
            End Set
        End Property

        Public Property Preset As Boolean
            Get
                Return mPreset
            End Get
            Set(value As Boolean)
                mPreset = value
            End Set
        End Property

        Public Property Verifiable As Boolean
            Get
                Return mVerifiable
            End Get
            Set(value As Boolean)
                mVerifiable = value
            End Set
        End Property

        Public Property LockPositionInBlock As Boolean
            Get
                Return mLockPosition
            End Get
            Set(value As Boolean)
                mLockPosition = value
            End Set
        End Property

        Public Property FieldLength As Integer
            Get
                Return mFieldLength
            End Get
            Set(value As Integer)
                mFieldLength = value
            End Set
        End Property

        Public ReadOnly Property IsMTextAttributeDefinition As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Tag", mTag)
            If mPrompt <> "" Then f.Put("Prompt", mPrompt)
            If mInvisible Then f.Put("Invisible", True)
            If mConstant Then f.Put("Constant", True)
            If mPreset Then f.Put("Preset", True)
            If mVerifiable Then f.Put("Verifiable", True)
            If mLockPosition Then f.Put("LockPositionInBlock", True)
            If mFieldLength <> 0 Then f.Put("FieldLength", mFieldLength)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mTag = f.GetString("Tag", "")
            mPrompt = f.GetString("Prompt", "")
            mInvisible = f.GetBool("Invisible")
            mConstant = f.GetBool("Constant")
            mPreset = f.GetBool("Preset")
            mVerifiable = f.GetBool("Verifiable")
            mLockPosition = f.GetBool("LockPositionInBlock")
            mFieldLength = f.GetInt("FieldLength", 0)
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    ' An attribute of an insert (owned by the BlockReference).
    Public Class AttributeReference
        Inherits DBText

        Private mTag As String = ""
        Private mInvisible As Boolean
        Private mConstant As Boolean
        Private mLockPosition As Boolean
        Private mFieldLength As Integer

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbAttribute"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "ATTRIB"
            End Get
        End Property

        Public Property Tag As String
            Get
                Return mTag
            End Get
            Set(value As String)
                mTag = If(value, "")
            End Set
        End Property

        Public Property Invisible As Boolean
            Get
                Return mInvisible
            End Get
            Set(value As Boolean)
                mInvisible = value
            End Set
        End Property

        Public ReadOnly Property IsConstant As Boolean
            Get
                Return mConstant
            End Get
        End Property

        Public Property Constant As Boolean
            Get
                Return mConstant
            End Get
            Friend Set(value As Boolean)
                mConstant = value
            End Set
        End Property

        Public Property LockPositionInBlock As Boolean
            Get
                Return mLockPosition
            End Get
            Set(value As Boolean)
                mLockPosition = value
            End Set
        End Property

        Public Property FieldLength As Integer
            Get
                Return mFieldLength
            End Get
            Set(value As Integer)
                mFieldLength = value
            End Set
        End Property

        Public ReadOnly Property IsMTextAttribute As Boolean
            Get
                Return False
            End Get
        End Property

        ' Copies the definition's text, tag, modes and properties, placed by the insert's transform.
        Public Sub SetAttributeFromBlock(attDef As AttributeDefinition, blockTransform As Matrix3d)
            If attDef Is Nothing Then Return
            Dim f As New DwgFiler(attDef.Database)
            attDef.WriteFields(f)
            ReadFields(f)
            TransformCore(blockTransform)
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Tag", mTag)
            If mInvisible Then f.Put("Invisible", True)
            If mConstant Then f.Put("Constant", True)
            If mLockPosition Then f.Put("LockPositionInBlock", True)
            If mFieldLength <> 0 Then f.Put("FieldLength", mFieldLength)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mTag = f.GetString("Tag", "")
            mInvisible = f.GetBool("Invisible")
            mConstant = f.GetBool("Constant")
            mLockPosition = f.GetBool("LockPositionInBlock")
            mFieldLength = f.GetInt("FieldLength", 0)
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    ' The attributes of an insert. For Each yields their ids.
    Public Class AttributeCollection
        Implements IEnumerable(Of ObjectId)

        Private ReadOnly mOwner As BlockReference

        Friend Sub New(owner As BlockReference)
            mOwner = owner
        End Sub

        Private Function Live() As List(Of ObjectId)
            Dim res As New List(Of ObjectId)
            For Each id In mOwner.mAttributes
                If Not id.IsErased Then res.Add(id)
            Next
            Return res
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Live().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return Live()(index)
            End Get
        End Property

        Public Function AppendAttribute(attributeToAdd As AttributeReference) As ObjectId
            Dim db = mOwner.Database
            If db Is Nothing Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NotApplicable, "insert not in a database")
            Dim id = db.AddObject(attributeToAdd, mOwner.ObjectId)
            If Not mOwner.mAttributes.Contains(id) Then mOwner.mAttributes.Add(id)
            Return id
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Live().GetEnumerator()
        End Function

        Private Function GetEnumeratorObj() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ' ----------------------------------------------------------------------------------------------
    ' An insert of a block: position, rotation, scale and its attributes.
    Public Class BlockReference
        Inherits Entity

        Private mPosition As Point3d
        Private mBtr As ObjectId
        Private mBlockName As String = ""
        Private mRotation As Double
        Private mScale As New Scale3d(1, 1, 1)
        Private mNormal As Vector3d = Vector3d.ZAxis
        Friend mAttributes As New List(Of ObjectId)

        Public Sub New()
        End Sub

        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            mPosition = position
            mBtr = blockTableRecord
        End Sub

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "INSERT"
            End Get
        End Property

        Private Function Btr() As BlockTableRecord
            If mBtr.IsNull Then Return Nothing
            Return TryCast(mBtr.Db.FindObject(mBtr.HandleValue), BlockTableRecord)
        End Function

        Public ReadOnly Property Name As String
            Get
                Dim b = Btr()
                Return If(b Is Nothing, mBlockName, b.Name)
            End Get
        End Property

        Public Property BlockTableRecord As ObjectId
            Get
                Return mBtr
            End Get
            Set(value As ObjectId)
                mBtr = value
            End Set
        End Property

        Public ReadOnly Property IsDynamicBlock As Boolean
            Get
                Return False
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

        Public Property Rotation As Double
            Get
                Return mRotation
            End Get
            Set(value As Double)
                mRotation = value
            End Set
        End Property

        Public Property ScaleFactors As Scale3d
            Get
                Return mScale
            End Get
            Set(value As Scale3d)
                mScale = value
            End Set
        End Property

        Public ReadOnly Property AttributeCollection As AttributeCollection
            Get
                Return New AttributeCollection(Me)
            End Get
        End Property

        ' Block coordinates to world: move the base point to the origin, scale, rotate, go to the
        ' insert's plane and position.
        Public Property BlockTransform As Matrix3d
            Get
                Dim b = Btr()
                Dim origin = If(b Is Nothing, Point3d.Origin, b.Origin)
                Return Matrix3d.Displacement(mPosition.GetAsVector()) *
                       Matrix3d.PlaneToWorld(mNormal) *
                       Matrix3d.Rotation(mRotation, Vector3d.ZAxis, Point3d.Origin) *
                       mScale.GetMatrix() *
                       Matrix3d.Displacement(origin.GetAsVector().Negate())
            End Get
            Set(value As Matrix3d)
                Dim b = Btr()
                Dim origin = If(b Is Nothing, Point3d.Origin, b.Origin)
                mPosition = origin.TransformBy(value)
                Dim x = Vector3d.XAxis.TransformBy(value), y = Vector3d.YAxis.TransformBy(value), z = Vector3d.ZAxis.TransformBy(value)
                mNormal = x.CrossProduct(y).GetNormal()
                mRotation = OcsAngle(x, mNormal)
                mScale = New Scale3d(x.Length, y.Length, z.Length)
            End Set
        End Property

        Protected Overrides Sub TransformCore(transform As Matrix3d)
            Dim x = (OcsXAxis(mNormal) * Math.Cos(mRotation) + OcsYAxis(mNormal) * Math.Sin(mRotation)).TransformBy(transform)
            Dim s = OcsScale(transform)
            Dim n = OcsTransformNormal(mNormal, transform)
            Dim sx = mScale.X * s, sy = mScale.Y * s, sz = mScale.Z * s
            If IsMirrorTransform(transform) Then
                n = n.Negate()
                sx = -sx
                x = x.Negate()
            End If
            mPosition = mPosition.TransformBy(transform)
            mNormal = n
            mRotation = OcsAngle(x, n)
            mScale = New Scale3d(sx, sy, sz)
            ' Attributes move with the insert.
            For Each id In mAttributes
                Dim att = TryCast(id.Db.FindObject(id.HandleValue), Entity)
                If att IsNot Nothing AndAlso Not att.IsErased Then att.TransformBy(transform)
            Next
        End Sub

        Protected Overrides Function ComputeExtents() As Extents3d
            Dim e As New Extents3d()
            Dim b = Btr()
            If b IsNot Nothing Then
                Dim m = BlockTransform
                For Each id In b.EntityIds(False)
                    Dim ent = TryCast(id.Db.FindObject(id.HandleValue), Entity)
                    If ent Is Nothing OrElse TypeOf ent Is AttributeDefinition Then Continue For
                    Try
                        e.AddExtents(ent.GetTransformedCopy(m).GeometricExtents)
                    Catch ex As System.Exception
                        Try
                            Dim be = ent.GeometricExtents
                            be.TransformBy(m)
                            e.AddExtents(be)
                        Catch ex2 As System.Exception
                        End Try
                    End Try
                Next
            End If
            For Each id In mAttributes
                Dim att = TryCast(id.Db.FindObject(id.HandleValue), AttributeReference)
                If att Is Nothing OrElse att.IsErased OrElse att.Invisible OrElse att.TextString = "" Then Continue For
                e.AddExtents(att.GeometricExtents)
            Next
            If Not e.IsSet Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidExtents)
            Return e
        End Function

        Friend Overrides Sub AttachChild(child As DBObject, key As String)
            If TypeOf child Is AttributeReference AndAlso Not mAttributes.Contains(child.ObjectId) Then mAttributes.Add(child.ObjectId)
        End Sub

        Friend Overrides Function HasChild(id As ObjectId) As Boolean
            Return mAttributes.Contains(id)
        End Function

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Position", mPosition)
            f.Put("BlockTableRecord", mBtr)
            f.Put("Name", Name)
            If mRotation <> 0 Then f.Put("Rotation", mRotation)
            If Not (mScale.X = 1 AndAlso mScale.Y = 1 AndAlso mScale.Z = 1) Then f.Put("ScaleFactors", mScale)
            If Not mNormal.Equals(Vector3d.ZAxis) Then f.Put("Normal", mNormal)
            For Each id In mAttributes
                If Not id.IsErased Then f.Put("Sub", id)
            Next
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mPosition = f.GetPoint3d("Position")
            mBtr = f.GetObjectId("BlockTableRecord")
            mBlockName = f.GetString("Name", "")
            If mBtr.IsNull AndAlso mBlockName <> "" AndAlso f.Database IsNot Nothing Then
                mBtr = f.Database.FindRecord(f.Database.BlockTableId, mBlockName)
            End If
            mRotation = f.GetDouble("Rotation", 0)
            Dim sc = DwgFiler.ParseNumbers(f.GetString("ScaleFactors", "1,1,1"))
            mScale = New Scale3d(If(sc.Length > 0, sc(0), 1), If(sc.Length > 1, sc(1), If(sc.Length > 0, sc(0), 1)), If(sc.Length > 2, sc(2), If(sc.Length > 0, sc(0), 1)))
            mNormal = f.GetVector3d("Normal", Vector3d.ZAxis)
            mAttributes = New List(Of ObjectId)
            For Each t In f.GetAll("Sub")
                Dim id = f.ParseId(t)
                If Not id.IsNull Then mAttributes.Add(id)
            Next
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    ' Multi-line text. Contents keeps the format codes; Text is the plain text.
    Public Class MText
        Inherits Entity

        Private mLocation As Point3d
        Private mContents As String = ""
        Private mHeight As Double = 2.5
        Private mWidth As Double
        Private mAttach As AttachmentPoint = AttachmentPoint.TopLeft
        Private mRotation As Double
        Private mStyleName As String = "Standard"
        Private mStyleId As ObjectId
        Private mBackground As Boolean
        Private mLineSpacing As Double = 1.0
        Private mNormal As Vector3d = Vector3d.ZAxis

        Public Sub New()
        End Sub

        Public Property Location As Point3d
            Get
                Return mLocation
            End Get
            Set(value As Point3d)
                mLocation = value
            End Set
        End Property

        Public Property Contents As String
            Get
                Return mContents
            End Get
            Set(value As String)
                mContents = If(value, "")
            End Set
        End Property

        ' Contents without format codes; paragraphs end with CR LF.
        Public ReadOnly Property Text As String
            Get
                Return StripCodes(mContents)
            End Get
        End Property

        Friend Shared Function StripCodes(s As String) As String
            Dim sb As New System.Text.StringBuilder()
            Dim i = 0
            While i < s.Length
                Dim c = s(i)
                If c = "\"c AndAlso i + 1 < s.Length Then
                    Dim k = s(i + 1)
                    Select Case k
                        Case "P"c
                            sb.Append(vbCrLf) : i += 2
                        Case "~"c
                            sb.Append(" "c) : i += 2
                        Case "\"c, "{"c, "}"c
                            sb.Append(k) : i += 2
                        Case "L"c, "l"c, "O"c, "o"c, "K"c, "k"c, "N"c
                            i += 2
                        Case "S"c
                            ' Stacked text a^b / a/b / a#b -> a/b
                            Dim e = s.IndexOf(";"c, i)
                            If e < 0 Then e = s.Length
                            Dim st = s.Substring(i + 2, e - i - 2)
                            sb.Append(st.Replace("^", "/").Replace("#", "/"))
                            i = e + 1
                        Case Else
                            ' \A1; \C1; \fArial|b0; \H2.5x; \Q15; \T1.1; \W0.8; \p...; \c...; \F...;
                            Dim e = s.IndexOf(";"c, i)
                            If e < 0 Then i += 2 Else i = e + 1
                    End Select
                ElseIf c = "{"c OrElse c = "}"c Then
                    i += 1
                ElseIf c = "%"c AndAlso i + 2 < s.Length AndAlso s(i + 1) = "%"c Then
                    Select Case Char.ToLowerInvariant(s(i + 2))
                        Case "d"c : sb.Append(ChrW(176))
                        Case "p"c : sb.Append(ChrW(177))
                        Case "c"c : sb.Append(ChrW(8960))
                        Case "%"c : sb.Append("%"c)
                        Case Else : sb.Append(s.Substring(i, 3))
                    End Select
                    i += 3
                Else
                    sb.Append(c)
                    i += 1
                End If
            End While
            Return sb.ToString()
        End Function

        Public Property TextHeight As Double
            Get
                Return mHeight
            End Get
            Set(value As Double)
                mHeight = value
            End Set
        End Property

        Public Property Height As Double
            Get
                Return ActualHeight
            End Get
            Set(value As Double)
            End Set
        End Property

        Public Property Width As Double
            Get
                Return mWidth
            End Get
            Set(value As Double)
                mWidth = value
            End Set
        End Property

        Public Property Attachment As AttachmentPoint
            Get
                Return mAttach
            End Get
            Set(value As AttachmentPoint)
                mAttach = value
            End Set
        End Property

        Public Property Rotation As Double
            Get
                Return mRotation
            End Get
            Set(value As Double)
                mRotation = value
            End Set
        End Property

        Public Property Direction As Vector3d
            Get
                Return OcsXAxis(mNormal) * Math.Cos(mRotation) + OcsYAxis(mNormal) * Math.Sin(mRotation)
            End Get
            Set(value As Vector3d)
                mRotation = OcsAngle(value, mNormal)
            End Set
        End Property

        Public Property LineSpacingFactor As Double
            Get
                Return mLineSpacing
            End Get
            Set(value As Double)
                mLineSpacing = value
            End Set
        End Property

        Public Property BackgroundFill As Boolean
            Get
                Return mBackground
            End Get
            Set(value As Boolean)
                mBackground = value
            End Set
        End Property

        Public Property UseBackgroundColor As Boolean

        Public Property BackgroundScaleFactor As Double = 1.5

        Public Property TextStyleId As ObjectId
            Get
                If mStyleId.IsNull AndAlso mDb IsNot Nothing Then ResolveNames(False)
                Return mStyleId
            End Get
            Set(value As ObjectId)
                mStyleId = value
                Dim rec = If(value.IsNull, Nothing, TryCast(value.Db.FindObject(value.HandleValue), SymbolTableRecord))
                If rec IsNot Nothing Then mStyleName = rec.Name
            End Set
        End Property

        Public ReadOnly Property TextStyleName As String
            Get
                Dim rec = If(mStyleId.IsNull, Nothing, TryCast(mStyleId.Db.FindObject(mStyleId.HandleValue), SymbolTableRecord))
                Return If(rec Is Nothing, mStyleName, rec.Name)
            End Get
        End Property

        Friend Overrides Sub ResolveNames(create As Boolean)
            MyBase.ResolveNames(create)
            If mDb Is Nothing OrElse (Not mStyleId.IsNull AndAlso mStyleId.Db Is mDb) Then Return
            Dim id = mDb.FindRecord(mDb.TextStyleTableId, mStyleName)
            If id.IsNull AndAlso create Then id = mDb.AddRecord(mDb.TextStyleTableId, New TextStyleTableRecord() With {.Name = mStyleName})
            If Not id.IsNull Then mStyleId = id
        End Sub

        Protected Overrides Sub SetDefaultsCore(db As Database)
            If db IsNot Nothing AndAlso Not db.Textstyle.IsNull Then TextStyleId = db.Textstyle
        End Sub

        Private Function Lines() As String()
            Return Text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ChrW(10))
        End Function

        Public ReadOnly Property ActualWidth As Double
            Get
                If mWidth > 0 Then Return mWidth
                Dim w = 0.0
                For Each l In Lines()
                    w = Math.Max(w, StandInTextWidth(l, mHeight, 1.0))
                Next
                Return w
            End Get
        End Property

        Public ReadOnly Property ActualHeight As Double
            Get
                Dim n = Lines().Length
                Return mHeight + (n - 1) * mHeight * 5.0 / 3.0 * mLineSpacing
            End Get
        End Property

        Protected Overrides Sub TransformCore(transform As Matrix3d)
            Dim d = Direction.TransformBy(transform)
            Dim s = OcsScale(transform)
            Dim n = OcsTransformNormal(mNormal, transform)
            If IsMirrorTransform(transform) Then n = n.Negate()
            mLocation = mLocation.TransformBy(transform)
            mHeight *= s
            mWidth *= s
            mNormal = n
            mRotation = OcsAngle(d, n)
        End Sub

        Protected Overrides Function ComputeExtents() As Extents3d
            Dim w = ActualWidth, h = ActualHeight
            Dim a = CInt(mAttach)
            If a < 1 OrElse a > 9 Then a = 1
            Dim col = (a - 1) Mod 3, row = (a - 1) \ 3
            Dim x0 = -col * w / 2
            Dim yTop = row * h / 2
            Dim d = Direction, u = mNormal.GetNormal().CrossProduct(d)
            Dim p0 = mLocation + d * x0 + u * (yTop - h)
            Return ExtentsOf({p0, p0 + d * w, p0 + u * h, p0 + d * w + u * h})
        End Function

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Location", mLocation)
            f.Put("Contents", mContents)
            f.Put("TextHeight", mHeight)
            If mWidth <> 0 Then f.Put("Width", mWidth)
            f.Put("Attachment", mAttach)
            If mRotation <> 0 Then f.Put("Rotation", mRotation)
            f.Put("Style", TextStyleName)
            If mBackground Then f.Put("BackgroundFill", True)
            If mLineSpacing <> 1.0 Then f.Put("LineSpacingFactor", mLineSpacing)
            If Not mNormal.Equals(Vector3d.ZAxis) Then f.Put("Normal", mNormal)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            mStyleName = f.GetString("Style", "Standard")
            mStyleId = ObjectId.Null
            MyBase.ReadFields(f)
            mLocation = f.GetPoint3d("Location")
            mContents = f.GetString("Contents", "")
            mHeight = f.GetDouble("TextHeight", 2.5)
            mWidth = f.GetDouble("Width", 0)
            mAttach = f.GetEnum("Attachment", AttachmentPoint.TopLeft)
            mRotation = f.GetDouble("Rotation", 0)
            mBackground = f.GetBool("BackgroundFill")
            mLineSpacing = f.GetDouble("LineSpacingFactor", 1.0)
            mNormal = f.GetVector3d("Normal", Vector3d.ZAxis)
        End Sub
    End Class

End Namespace
