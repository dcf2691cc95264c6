' Stand-in for the CAD host's .NET API (Teigha.DatabaseServices: Solid3d, Region, dimensions); not the real product.
' A solid is one box (centre, three edge vectors); a region is one closed loop with bulges.

Imports Teigha.Geometry

Namespace Teigha.DatabaseServices

    ' Mass properties of a solid of unit density.
    Public Structure Solid3dMassProperties
        Private mVolume As Double
        Private mCentroid As Point3d
        Private mExtents As Extents3d
        Private mMoments As Vector3d
        Private mProducts As Vector3d
        Private mRadii As Vector3d

        Friend Sub New(volume As Double, centroid As Point3d, extents As Extents3d, moments As Vector3d,
                       products As Vector3d, radii As Vector3d)
            mVolume = volume
            mCentroid = centroid
            mExtents = extents
            mMoments = moments
            mProducts = products
            mRadii = radii
        End Sub

        Public ReadOnly Property Volume As Double
            Get
                Return mVolume
            End Get
        End Property

        Public ReadOnly Property Centroid As Point3d
            Get
                Return mCentroid
            End Get
        End Property

        Public ReadOnly Property Extents As Extents3d
            Get
                Return mExtents
            End Get
        End Property

        ' The real API spells these two "Intertia".
        Public ReadOnly Property MomentsOfIntertia As Vector3d
            Get
                Return mMoments
            End Get
        End Property

        Public ReadOnly Property ProductsOfIntertia As Vector3d
            Get
                Return mProducts
            End Get
        End Property

        Public ReadOnly Property RadiiOfGyration As Vector3d
            Get
                Return mRadii
            End Get
        End Property
    End Structure

    ' 3D solid: at most one box, centred on mCenter with edge vectors mA, mB, mC (full edge lengths).
    Public Class Solid3d
        Inherits Entity

        Private mHasBox As Boolean = False
        Private mCenter As Point3d = New Point3d(0, 0, 0)
        Private mA As Vector3d = New Vector3d(0, 0, 0)
        Private mB As Vector3d = New Vector3d(0, 0, 0)
        Private mC As Vector3d = New Vector3d(0, 0, 0)
        Private mChanges As Integer = 0

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDb3dSolid"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "3DSOLID"
            End Get
        End Property

        Public ReadOnly Property NumChanges As Integer
            Get
                Return mChanges
            End Get
        End Property

        Private Function Corners() As List(Of Point3d)
            Dim Lst As New List(Of Point3d)
            For Each Sa As Integer In {-1, 1}
                For Each Sb As Integer In {-1, 1}
                    For Each Sc As Integer In {-1, 1}
                        Lst.Add(mCenter + mA * (Sa / 2.0) + mB * (Sb / 2.0) + mC * (Sc / 2.0))
                    Next
                Next
            Next
            Return Lst
        End Function

        ' Surface area of the box.
        Public ReadOnly Property Area As Double
            Get
                If Not mHasBox Then Return 0.0
                Return 2.0 * (mA.CrossProduct(mB).Length + mB.CrossProduct(mC).Length + mC.CrossProduct(mA).Length)
            End Get
        End Property

        ' Inertia about the world axes through the origin, products as the sums of x*y etc.
        Public ReadOnly Property MassProperties As Solid3dMassProperties
            Get
                If Not mHasBox Then
                    Dim O As New Point3d(0, 0, 0)
                    Dim Z As New Vector3d(0, 0, 0)
                    Return New Solid3dMassProperties(0, O, New Extents3d(O, O), Z, Z, Z)
                End If
                Dim V As Double = Math.Abs(mA.DotProduct(mB.CrossProduct(mC)))
                Dim La As Double = mA.Length, Lb As Double = mB.Length, Lc As Double = mC.Length
                ' Centroidal principal moments along each edge direction.
                Dim Ia As Double = V * (Lb * Lb + Lc * Lc) / 12.0
                Dim Ib As Double = V * (La * La + Lc * Lc) / 12.0
                Dim Ic As Double = V * (La * La + Lb * Lb) / 12.0
                ' Centroidal tensor in world axes: sum of I_k * u_k u_k^T.
                Dim T(2, 2) As Double
                AddDyad(T, mA, Ia)
                AddDyad(T, mB, Ib)
                AddDyad(T, mC, Ic)
                Dim Cx As Double = mCenter.X, Cy As Double = mCenter.Y, Cz As Double = mCenter.Z
                ' Parallel axis shift to the world origin.
                Dim Ixx As Double = T(0, 0) + V * (Cy * Cy + Cz * Cz)
                Dim Iyy As Double = T(1, 1) + V * (Cx * Cx + Cz * Cz)
                Dim Izz As Double = T(2, 2) + V * (Cx * Cx + Cy * Cy)
                ' Products of inertia as integrals of xy, yz, zx (the tensor holds their negatives).
                Dim Pxy As Double = -T(0, 1) + V * Cx * Cy
                Dim Pyz As Double = -T(1, 2) + V * Cy * Cz
                Dim Pzx As Double = -T(2, 0) + V * Cz * Cx
                Dim Radii As New Vector3d(Math.Sqrt(Ixx / V), Math.Sqrt(Iyy / V), Math.Sqrt(Izz / V))
                Return New Solid3dMassProperties(V, mCenter, ExtentsOf(Corners()), New Vector3d(Ixx, Iyy, Izz),
                                                 New Vector3d(Pxy, Pyz, Pzx), Radii)
            End Get
        End Property

        Private Shared Sub AddDyad(t(,) As Double, v As Vector3d, moment As Double)
            Dim L As Double = v.Length
            If L = 0 Then Exit Sub
            Dim U() As Double = {v.X / L, v.Y / L, v.Z / L}
            For I As Integer = 0 To 2
                For J As Integer = 0 To 2
                    t(I, J) += moment * U(I) * U(J)
                Next
            Next
        End Sub

        Protected Overrides Function ComputeExtents() As Extents3d
            If Not mHasBox Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidExtents)
            Return ExtentsOf(Corners())
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            mCenter = mCenter.TransformBy(m)
            mA = mA.TransformBy(m)
            mB = mB.TransformBy(m)
            mC = mC.TransformBy(m)
            mChanges += 1
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("HasBox", mHasBox)
            If mHasBox Then
                f.Put("Center", mCenter)
                f.Put("EdgeX", mA)
                f.Put("EdgeY", mB)
                f.Put("EdgeZ", mC)
            End If
            f.Put("NumChanges", mChanges)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mHasBox = f.GetBool("HasBox", False)
            ' A hand-written box may give Size = x,y,z and Center instead of the edge vectors.
            If f.GetString("Size", "") <> "" Then
                Dim S As Point3d = DwgFiler.ParsePoint3d(f.GetString("Size"))
                mHasBox = True
                mA = New Vector3d(S.X, 0, 0) : mB = New Vector3d(0, S.Y, 0) : mC = New Vector3d(0, 0, S.Z)
            Else
                mA = f.GetVector3d("EdgeX", New Vector3d(0, 0, 0))
                mB = f.GetVector3d("EdgeY", New Vector3d(0, 0, 0))
                mC = f.GetVector3d("EdgeZ", New Vector3d(0, 0, 0))
            End If
            mCenter = If(f.GetString("Center", "") <> "", f.GetPoint3d("Center"), New Point3d(0, 0, 0))
            mChanges = f.GetInt("NumChanges", 0)
        End Sub
    End Class

    ' Planar region bounded by one closed loop with bulges, in the XY plane at mElevation.
    Public Class Region
        Inherits Entity

        Private mPts As New List(Of Point2d)
        Private mBulges As New List(Of Double)
        Private mElevation As Double = 0.0

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbRegion"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "REGION"
            End Get
        End Property

        Public ReadOnly Property Area As Double
            Get
                Return Math.Abs(LoopArea(mPts, mBulges))
            End Get
        End Property

        Public ReadOnly Property Perimeter As Double
            Get
                Return LoopLength(mPts, mBulges, True)
            End Get
        End Property

        Protected Overrides Function ComputeExtents() As Extents3d
            Return ExtentsOf(LoopPoints(mPts, mBulges, True, mElevation))
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            Dim Flip As Boolean = Mirrors(m)
            Dim NewZ As Double = mElevation
            For I As Integer = 0 To mPts.Count - 1
                Dim P As Point3d = New Point3d(mPts(I).X, mPts(I).Y, mElevation).TransformBy(m)
                mPts(I) = New Point2d(P.X, P.Y)
                NewZ = P.Z
                If Flip Then mBulges(I) = -mBulges(I)
            Next
            mElevation = NewZ
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Elevation", mElevation)
            For I As Integer = 0 To mPts.Count - 1
                f.Put("Vertex", Txt(mPts(I).X) & "," & Txt(mPts(I).Y) & "," & Txt(mBulges(I)))
            Next
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mElevation = f.GetDouble("Elevation", 0.0)
            mPts = New List(Of Point2d)
            mBulges = New List(Of Double)
            For Each S As String In f.GetAll("Vertex")
                Dim V() As String = S.Split(","c)
                mPts.Add(New Point2d(Num(V(0)), Num(V(1))))
                mBulges.Add(If(V.Length > 2, Num(V(2)), 0.0))
            Next
        End Sub
    End Class

    ' Dimension base: the measured value comes from the definition points.
    Public MustInherit Class Dimension
        Inherits Entity

        Private mText As String = ""
        Private mTextPos As Point3d = New Point3d(0, 0, 0)
        Private mStyle As ObjectId = ObjectId.Null

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "DIMENSION"
            End Get
        End Property

        Public MustOverride ReadOnly Property Measurement As Double

        ' Definition points of the subclass, in a fixed order.
        Friend MustOverride Property DefPoints As Point3d()

        Protected Overrides Function ComputeExtents() As Extents3d
            Return ExtentsOf(DefPoints)
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            Dim Pts() As Point3d = DefPoints
            For I As Integer = 0 To Pts.Length - 1
                Pts(I) = Pts(I).TransformBy(m)
            Next
            DefPoints = Pts
            mTextPos = mTextPos.TransformBy(m)
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("DimensionText", Quote(mText))
            f.Put("TextPosition", mTextPos)
            If Not mStyle.IsNull Then f.Put("DimensionStyle", mStyle)
            For Each P As Point3d In DefPoints
                f.Put("DefPoint", P)
            Next
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mText = Unquote(f.GetString("DimensionText", ""))
            If f.GetString("TextPosition", "") <> "" Then mTextPos = f.GetPoint3d("TextPosition")
            If f.GetString("DimensionStyle", "") <> "" Then mStyle = f.GetObjectId("DimensionStyle")
            Dim Pts() As Point3d = DefPoints
            Dim Raw As List(Of String) = f.GetAll("DefPoint")
            For I As Integer = 0 To Math.Min(Raw.Count, Pts.Length) - 1
                Pts(I) = DwgFiler.ParsePoint3d(Raw(I))
            Next
            DefPoints = Pts
        End Sub
    End Class

    ' Linear dimension measured along the direction at Rotation.
    Public Class RotatedDimension
        Inherits Dimension

        Private mX1 As Point3d, mX2 As Point3d, mLine As Point3d
        Private mRotation As Double

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbRotatedDimension"
            End Get
        End Property

        Public Property Rotation As Double
            Get
                Return mRotation
            End Get
            Set(value As Double)
                mRotation = value
            End Set
        End Property

        Public Overrides ReadOnly Property Measurement As Double
            Get
                Dim D As Vector3d = mX2 - mX1
                Return Math.Abs(D.X * Math.Cos(mRotation) + D.Y * Math.Sin(mRotation))
            End Get
        End Property

        Friend Overrides Property DefPoints As Point3d()
            Get
                Return New Point3d() {mX1, mX2, mLine}
            End Get
            Set(value As Point3d())
                mX1 = value(0) : mX2 = value(1) : mLine = value(2)
            End Set
        End Property

        Protected Overrides Sub TransformCore(m As Matrix3d)
            MyBase.TransformCore(m)
            mRotation += AngleOfX(m)
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Rotation", mRotation)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mRotation = f.GetDouble("Rotation", 0.0)
        End Sub
    End Class

    ' Linear dimension measured between its two extension line points.
    Public Class AlignedDimension
        Inherits Dimension

        Private mX1 As Point3d, mX2 As Point3d, mLine As Point3d

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbAlignedDimension"
            End Get
        End Property

        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return mX1.DistanceTo(mX2)
            End Get
        End Property

        Friend Overrides Property DefPoints As Point3d()
            Get
                Return New Point3d() {mX1, mX2, mLine}
            End Get
            Set(value As Point3d())
                mX1 = value(0) : mX2 = value(1) : mLine = value(2)
            End Set
        End Property
    End Class

    ' Radius dimension from the centre to a point on the curve.
    Public Class RadialDimension
        Inherits Dimension

        Private mCenter As Point3d, mChord As Point3d
        Private mLeader As Double

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbRadialDimension"
            End Get
        End Property

        Public Property LeaderLength As Double
            Get
                Return mLeader
            End Get
            Set(value As Double)
                mLeader = value
            End Set
        End Property

        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return mCenter.DistanceTo(mChord)
            End Get
        End Property

        Friend Overrides Property DefPoints As Point3d()
            Get
                Return New Point3d() {mCenter, mChord}
            End Get
            Set(value As Point3d())
                mCenter = value(0) : mChord = value(1)
            End Set
        End Property

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("LeaderLength", mLeader)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mLeader = f.GetDouble("LeaderLength", 0.0)
        End Sub
    End Class

    ' Diameter dimension between two opposite points of a circle.
    Public Class DiametricDimension
        Inherits Dimension

        Private mChord As Point3d, mFar As Point3d

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbDiametricDimension"
            End Get
        End Property

        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return mChord.DistanceTo(mFar)
            End Get
        End Property

        Friend Overrides Property DefPoints As Point3d()
            Get
                Return New Point3d() {mChord, mFar}
            End Get
            Set(value As Point3d())
                mChord = value(0) : mFar = value(1)
            End Set
        End Property
    End Class

    ' Angle between two lines, in radians.
    Public Class LineAngularDimension2
        Inherits Dimension

        Private mS1 As Point3d, mE1 As Point3d, mS2 As Point3d, mE2 As Point3d, mArc As Point3d

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDb2LineAngularDimension"
            End Get
        End Property

        Public Overrides ReadOnly Property Measurement As Double
            Get
                Dim V1 As Vector3d = mE1 - mS1, V2 As Vector3d = mE2 - mS2
                If V1.Length = 0 OrElse V2.Length = 0 Then Return 0.0
                Return V1.GetAngleTo(V2)
            End Get
        End Property

        Friend Overrides Property DefPoints As Point3d()
            Get
                Return New Point3d() {mS1, mE1, mS2, mE2, mArc}
            End Get
            Set(value As Point3d())
                mS1 = value(0) : mE1 = value(1) : mS2 = value(2) : mE2 = value(3) : mArc = value(4)
            End Set
        End Property
    End Class

End Namespace
