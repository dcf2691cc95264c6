' Stand-in for the CAD host's .NET API (Teigha.Geometry); not the real product.
' Points, vectors, matrices, planes and the few analytic curves the plug-in evaluates.

Imports System.Globalization

Namespace Teigha.Geometry

    ' Equality tolerances used by IsEqualTo and the curve code.
    Public NotInheritable Class Tolerance

        Private ReadOnly mEqualVector As Double
        Private ReadOnly mEqualPoint As Double

        Public Sub New(equalVector As Double, equalPoint As Double)
            mEqualVector = equalVector
            mEqualPoint = equalPoint
        End Sub

        Public Shared ReadOnly Property [Global] As Tolerance
            Get
                Return New Tolerance(0.000000000001, 0.0000000001)
            End Get
        End Property

        Public ReadOnly Property EqualVector As Double
            Get
                Return mEqualVector
            End Get
        End Property

        Public ReadOnly Property EqualPoint As Double
            Get
                Return mEqualPoint
            End Get
        End Property
    End Class

    ' Formats numbers for ToString, invariant culture.
    Friend Module GeFormat
        Friend Function Num(value As Double) As String
            Return value.ToString("R", CultureInfo.InvariantCulture)
        End Function
    End Module

    Public Structure Point2d

        Private ReadOnly mX As Double
        Private ReadOnly mY As Double

        Public Sub New(x As Double, y As Double)
            mX = x
            mY = y
        End Sub

        Public Shared ReadOnly Property Origin As Point2d
            Get
                Return New Point2d(0, 0)
            End Get
        End Property

        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property

        Public Function GetDistanceTo(point As Point2d) As Double
            Return Math.Sqrt((point.mX - mX) ^ 2 + (point.mY - mY) ^ 2)
        End Function

        Public Function GetVectorTo(point As Point2d) As Vector2d
            Return New Vector2d(point.mX - mX, point.mY - mY)
        End Function

        Public Function Add(vector As Vector2d) As Point2d
            Return New Point2d(mX + vector.X, mY + vector.Y)
        End Function

        Public Overloads Function Equals(point As Point2d) As Boolean
            Return mX = point.mX AndAlso mY = point.mY
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Point2d AndAlso Equals(DirectCast(obj, Point2d))
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return mX.GetHashCode() Xor (mY.GetHashCode() << 1)
        End Function

        Public Overrides Function ToString() As String
            Return "(" & Num(mX) & "," & Num(mY) & ")"
        End Function

        Public Shared Operator +(point As Point2d, vector As Vector2d) As Point2d
            Return point.Add(vector)
        End Operator

    End Structure

    Public Structure Vector2d

        Private ReadOnly mX As Double
        Private ReadOnly mY As Double

        Public Sub New(x As Double, y As Double)
            mX = x
            mY = y
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property

        ' Angle from the X axis, counter-clockwise, 0..2pi.
        Public ReadOnly Property Angle As Double
            Get
                Dim Ang As Double = Math.Atan2(mY, mX)
                If Ang < 0 Then Ang += 2 * Math.PI
                Return Ang
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(mX * mX + mY * mY)
            End Get
        End Property

        Public Function GetNormal() As Vector2d
            Dim Len As Double = Length
            If Len = 0 Then Return Me
            Return New Vector2d(mX / Len, mY / Len)
        End Function

        Public Function DotProduct(vector As Vector2d) As Double
            Return mX * vector.mX + mY * vector.mY
        End Function

        Public Overloads Function Equals(vector As Vector2d) As Boolean
            Return mX = vector.mX AndAlso mY = vector.mY
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Vector2d AndAlso Equals(DirectCast(obj, Vector2d))
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return mX.GetHashCode() Xor (mY.GetHashCode() << 1)
        End Function

        Public Overrides Function ToString() As String
            Return "(" & Num(mX) & "," & Num(mY) & ")"
        End Function

        Public Shared Operator +(a As Vector2d, b As Vector2d) As Vector2d
            Return New Vector2d(a.mX + b.mX, a.mY + b.mY)
        End Operator

        Public Shared Operator *(a As Vector2d, factor As Double) As Vector2d
            Return New Vector2d(a.mX * factor, a.mY * factor)
        End Operator

    End Structure

    Public Structure Point3d

        Private ReadOnly mX As Double
        Private ReadOnly mY As Double
        Private ReadOnly mZ As Double

        Public Sub New(x As Double, y As Double, z As Double)
            mX = x
            mY = y
            mZ = z
        End Sub

        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property

        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property

        Public ReadOnly Property Z As Double
            Get
                Return mZ
            End Get
        End Property

        Public Function Add(vector As Vector3d) As Point3d
            Return New Point3d(mX + vector.X, mY + vector.Y, mZ + vector.Z)
        End Function

        Public Function GetVectorTo(point As Point3d) As Vector3d
            Return New Vector3d(point.mX - mX, point.mY - mY, point.mZ - mZ)
        End Function

        Public Function DistanceTo(point As Point3d) As Double
            Return GetVectorTo(point).Length
        End Function

        Public Function GetAsVector() As Vector3d
            Return New Vector3d(mX, mY, mZ)
        End Function

        Public Function TransformBy(matrix As Matrix3d) As Point3d
            Return matrix.Apply(Me)
        End Function

        Public Function IsEqualTo(point As Point3d) As Boolean
            Return IsEqualTo(point, Tolerance.Global)
        End Function

        Public Function IsEqualTo(point As Point3d, tolerance As Tolerance) As Boolean
            Return DistanceTo(point) <= tolerance.EqualPoint
        End Function

        Public Overloads Function Equals(point As Point3d) As Boolean
            Return mX = point.mX AndAlso mY = point.mY AndAlso mZ = point.mZ
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Point3d AndAlso Equals(DirectCast(obj, Point3d))
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return mX.GetHashCode() Xor (mY.GetHashCode() << 1) Xor (mZ.GetHashCode() << 2)
        End Function

        Public Overrides Function ToString() As String
            Return "(" & Num(mX) & "," & Num(mY) & "," & Num(mZ) & ")"
        End Function

        Public Shared Operator +(point As Point3d, vector As Vector3d) As Point3d
            Return point.Add(vector)
        End Operator

        Public Shared Operator -(a As Point3d, b As Point3d) As Vector3d
            Return b.GetVectorTo(a)
        End Operator

    End Structure

    Public Structure Vector3d

        Private ReadOnly mX As Double
        Private ReadOnly mY As Double
        Private ReadOnly mZ As Double

        Public Sub New(x As Double, y As Double, z As Double)
            mX = x
            mY = y
            mZ = z
        End Sub

        Public Shared ReadOnly Property XAxis As Vector3d
            Get
                Return New Vector3d(1, 0, 0)
            End Get
        End Property

        Public Shared ReadOnly Property YAxis As Vector3d
            Get
                Return New Vector3d(0, 1, 0)
            End Get
        End Property

        Public Shared ReadOnly Property ZAxis As Vector3d
            Get
                Return New Vector3d(0, 0, 1)
            End Get
        End Property

        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property

        Public ReadOnly Property Z As Double
            Get
                Return mZ
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(mX * mX + mY * mY + mZ * mZ)
            End Get
        End Property

        ' Unit vector; a zero vector stays zero.
        Public Function GetNormal() As Vector3d
            Dim Len As Double = Length
            If Len = 0 Then Return Me
            Return New Vector3d(mX / Len, mY / Len, mZ / Len)
        End Function

        Public Function CrossProduct(vector As Vector3d) As Vector3d
            Return New Vector3d(mY * vector.mZ - mZ * vector.mY,
                                mZ * vector.mX - mX * vector.mZ,
                                mX * vector.mY - mY * vector.mX)
        End Function

        Public Function DotProduct(vector As Vector3d) As Double
            Return mX * vector.mX + mY * vector.mY + mZ * vector.mZ
        End Function

        Public Function Negate() As Vector3d
            Return New Vector3d(-mX, -mY, -mZ)
        End Function

        Public Function MultiplyBy(factor As Double) As Vector3d
            Return New Vector3d(mX * factor, mY * factor, mZ * factor)
        End Function

        Public Function DivideBy(divisor As Double) As Vector3d
            Return New Vector3d(mX / divisor, mY / divisor, mZ / divisor)
        End Function

        ' Smallest angle between the two vectors, 0..pi.
        Public Function GetAngleTo(vector As Vector3d) As Double
            Return Math.Atan2(CrossProduct(vector).Length, DotProduct(vector))
        End Function

        ' Angle of the projection onto the plane, measured from the plane's X axis
        ' (arbitrary-axis rule) counter-clockwise about its normal, 0..2pi.
        Public Function AngleOnPlane(plane As Plane) As Double
            Dim Cs As CoordinateSystem3d = plane.GetCoordinateSystem()
            Dim Ang As Double = Math.Atan2(DotProduct(Cs.Yaxis), DotProduct(Cs.Xaxis))
            If Ang < 0 Then Ang += 2 * Math.PI
            Return Ang
        End Function

        ' Transforms as a direction: the translation part is ignored.
        Public Function TransformBy(matrix As Matrix3d) As Vector3d
            Return matrix.ApplyVector(Me)
        End Function

        Public Overloads Function Equals(vector As Vector3d) As Boolean
            Return mX = vector.mX AndAlso mY = vector.mY AndAlso mZ = vector.mZ
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Vector3d AndAlso Equals(DirectCast(obj, Vector3d))
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return mX.GetHashCode() Xor (mY.GetHashCode() << 1) Xor (mZ.GetHashCode() << 2)
        End Function

        Public Overrides Function ToString() As String
            Return "(" & Num(mX) & "," & Num(mY) & "," & Num(mZ) & ")"
        End Function

        Public Shared Operator +(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.mX + b.mX, a.mY + b.mY, a.mZ + b.mZ)
        End Operator

        Public Shared Operator *(a As Vector3d, factor As Double) As Vector3d
            Return a.MultiplyBy(factor)
        End Operator

        Public Shared Operator /(a As Vector3d, divisor As Double) As Vector3d
            Return a.DivideBy(divisor)
        End Operator

    End Structure

    ' Non-uniform scale factors (block references).
    Public Structure Scale3d

        Private ReadOnly mX As Double
        Private ReadOnly mY As Double
        Private ReadOnly mZ As Double
        Private ReadOnly mSet As Boolean

        Public Sub New(x As Double, y As Double, z As Double)
            mX = x
            mY = y
            mZ = z
            mSet = True
        End Sub

        ' A default Scale3d is 1,1,1 as in the real API.
        Public ReadOnly Property X As Double
            Get
                Return If(mSet, mX, 1.0)
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return If(mSet, mY, 1.0)
            End Get
        End Property

        Public ReadOnly Property Z As Double
            Get
                Return If(mSet, mZ, 1.0)
            End Get
        End Property

        ' The matrix that scales about the origin by these factors.
        Public Function GetMatrix() As Matrix3d
            Return New Matrix3d(New Double() {X, 0, 0, 0, 0, Y, 0, 0, 0, 0, Z, 0, 0, 0, 0, 1})
        End Function

        Public Overrides Function ToString() As String
            Return "(" & Num(X) & "," & Num(Y) & "," & Num(Z) & ")"
        End Function
    End Structure

    ' An origin with three axes.
    Public Structure CoordinateSystem3d

        Private ReadOnly mOrigin As Point3d
        Private ReadOnly mXaxis As Vector3d
        Private ReadOnly mYaxis As Vector3d

        Public Sub New(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d)
            mOrigin = origin
            mXaxis = xAxis
            mYaxis = yAxis
        End Sub

        Public ReadOnly Property Origin As Point3d
            Get
                Return mOrigin
            End Get
        End Property

        Public ReadOnly Property Xaxis As Vector3d
            Get
                Return mXaxis
            End Get
        End Property

        Public ReadOnly Property Yaxis As Vector3d
            Get
                Return mYaxis
            End Get
        End Property

        Public ReadOnly Property Zaxis As Vector3d
            Get
                Return mXaxis.CrossProduct(mYaxis).GetNormal()
            End Get
        End Property
    End Structure

    ' A 4x4 transformation matrix (row-major; points are column vectors).
    Public Structure Matrix3d

        Private ReadOnly mData() As Double

        ' 16 values, row by row.
        Public Sub New(data() As Double)
            If data Is Nothing OrElse data.Length <> 16 Then
                Throw New ArgumentException("Matrix3d needs 16 values.")
            End If
            mData = CType(data.Clone(), Double())
        End Sub

        ' A default Matrix3d behaves as the identity.
        Private ReadOnly Property Data As Double()
            Get
                If mData Is Nothing Then Return IdentityData()
                Return mData
            End Get
        End Property

        Private Shared Function IdentityData() As Double()
            Return New Double() {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1}
        End Function

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Double
            Get
                Return Data(row * 4 + column)
            End Get
        End Property

        Public Shared Function Displacement(vector As Vector3d) As Matrix3d
            Return New Matrix3d(New Double() {1, 0, 0, vector.X, 0, 1, 0, vector.Y, 0, 0, 1, vector.Z, 0, 0, 0, 1})
        End Function

        ' Uniform scaling about a base point.
        Public Shared Function Scaling(scaleAll As Double, center As Point3d) As Matrix3d
            Dim S As Double = scaleAll
            Return New Matrix3d(New Double() {S, 0, 0, center.X * (1 - S),
                                              0, S, 0, center.Y * (1 - S),
                                              0, 0, S, center.Z * (1 - S),
                                              0, 0, 0, 1})
        End Function

        ' Rotation by angle (radians, right-hand rule) about an axis through center.
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim U As Vector3d = axis.GetNormal()
            Dim C As Double = Math.Cos(angle)
            Dim S As Double = Math.Sin(angle)
            Dim T As Double = 1 - C
            Dim R As New Matrix3d(New Double() {
                T * U.X * U.X + C, T * U.X * U.Y - S * U.Z, T * U.X * U.Z + S * U.Y, 0,
                T * U.X * U.Y + S * U.Z, T * U.Y * U.Y + C, T * U.Y * U.Z - S * U.X, 0,
                T * U.X * U.Z - S * U.Y, T * U.Y * U.Z + S * U.X, T * U.Z * U.Z + C, 0,
                0, 0, 0, 1})
            Dim ToCenter As Vector3d = center.GetAsVector()
            Return Displacement(ToCenter) * R * Displacement(ToCenter.Negate())
        End Function

        ' Maps plane coordinates (arbitrary-axis rule for the normal) to world coordinates.
        Public Shared Function PlaneToWorld(normal As Vector3d) As Matrix3d
            Return PlaneToWorld(New Plane(Point3d.Origin, normal))
        End Function

        Public Shared Function PlaneToWorld(plane As Plane) As Matrix3d
            Dim Cs As CoordinateSystem3d = plane.GetCoordinateSystem()
            Return FromAxes(Cs.Origin, Cs.Xaxis, Cs.Yaxis, Cs.Zaxis)
        End Function

        Private Shared Function FromAxes(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d, zAxis As Vector3d) As Matrix3d
            Return New Matrix3d(New Double() {xAxis.X, yAxis.X, zAxis.X, origin.X,
                                              xAxis.Y, yAxis.Y, zAxis.Y, origin.Y,
                                              xAxis.Z, yAxis.Z, zAxis.Z, origin.Z,
                                              0, 0, 0, 1})
        End Function

        ' Product a*b: b is applied first.
        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim A1() As Double = a.Data
            Dim B1() As Double = b.Data
            Dim Res(15) As Double
            For Row As Integer = 0 To 3
                For Col As Integer = 0 To 3
                    Dim Sum As Double = 0
                    For K As Integer = 0 To 3
                        Sum += A1(Row * 4 + K) * B1(K * 4 + Col)
                    Next
                    Res(Row * 4 + Col) = Sum
                Next
            Next
            Return New Matrix3d(Res)
        End Operator

        Friend Function Apply(point As Point3d) As Point3d
            Dim D() As Double = Data
            Return New Point3d(D(0) * point.X + D(1) * point.Y + D(2) * point.Z + D(3),
                               D(4) * point.X + D(5) * point.Y + D(6) * point.Z + D(7),
                               D(8) * point.X + D(9) * point.Y + D(10) * point.Z + D(11))
        End Function

        Friend Function ApplyVector(vector As Vector3d) As Vector3d
            Dim D() As Double = Data
            Return New Vector3d(D(0) * vector.X + D(1) * vector.Y + D(2) * vector.Z,
                                D(4) * vector.X + D(5) * vector.Y + D(6) * vector.Z,
                                D(8) * vector.X + D(9) * vector.Y + D(10) * vector.Z)
        End Function

        Public Overrides Function ToString() As String
            Dim Parts As New List(Of String)
            For Row As Integer = 0 To 3
                Parts.Add("(" & Num(Item(Row, 0)) & "," & Num(Item(Row, 1)) & "," & Num(Item(Row, 2)) & "," & Num(Item(Row, 3)) & ")")
            Next
            Return "(" & String.Join(",", Parts) & ")"
        End Function
    End Structure

    ' Base of the geometric (non-database) objects; disposing does nothing.
    Public MustInherit Class Entity3d
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class Entity2d
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ' An infinite plane through a point with a normal.
    Public Class Plane
        Inherits Entity3d

        Private mOrigin As Point3d
        Private mNormal As Vector3d

        ' The XY plane.
        Public Sub New()
            Me.New(Point3d.Origin, Vector3d.ZAxis)
        End Sub

        Public Sub New(origin As Point3d, normal As Vector3d)
            If normal.Length = 0 Then
                Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.DegenerateGeometry, "Plane normal is zero.")
            End If
            mOrigin = origin
            mNormal = normal.GetNormal()
        End Sub

        ' Axes by the arbitrary-axis rule (the rule drawings use for object coordinate systems).
        Public Function GetCoordinateSystem() As CoordinateSystem3d
            Dim Xax As Vector3d = ArbitraryXAxis(mNormal)
            Return New CoordinateSystem3d(mOrigin, Xax, mNormal.CrossProduct(Xax).GetNormal())
        End Function

        Friend Shared Function ArbitraryXAxis(normal As Vector3d) As Vector3d
            Dim N As Vector3d = normal.GetNormal()
            If Math.Abs(N.X) < 1.0 / 64 AndAlso Math.Abs(N.Y) < 1.0 / 64 Then
                Return Vector3d.YAxis.CrossProduct(N).GetNormal()
            End If
            Return Vector3d.ZAxis.CrossProduct(N).GetNormal()
        End Function
    End Class

    ' A parametric curve in space.
    Public MustInherit Class Curve3d
        Inherits Entity3d

        Public MustOverride ReadOnly Property StartPoint As Point3d
        Public MustOverride ReadOnly Property EndPoint As Point3d
        Public MustOverride Function EvaluatePoint(param As Double) As Point3d
        Public MustOverride Function GetLength(fromParameter As Double, toParameter As Double, tolerance As Double) As Double
    End Class

    ' A parametric curve in the plane.
    Public MustInherit Class Curve2d
        Inherits Entity2d

        Public MustOverride ReadOnly Property StartPoint As Point2d
        Public MustOverride ReadOnly Property EndPoint As Point2d
        Public MustOverride Function EvaluatePoint(param As Double) As Point2d
        Public MustOverride Function GetParameterOf(point As Point2d) As Double
        Public MustOverride Function GetLength(fromParameter As Double, toParameter As Double, tolerance As Double) As Double

        Public Function GetLength(fromParameter As Double, toParameter As Double) As Double
            Return GetLength(fromParameter, toParameter, Geometry.Tolerance.Global.EqualPoint)
        End Function
    End Class

    ' Circular arc in space. The parameter is the angle (radians) from ReferenceVector,
    ' counter-clockwise about Normal; the arc runs from StartAngle to EndAngle.
    Public Class CircularArc3d
        Inherits Curve3d

        Private mCenter As Point3d
        Private mNormal As Vector3d
        Private mRefVec As Vector3d
        Private mRadius As Double
        Private mStartAngle As Double
        Private mEndAngle As Double

        ' Arc through three points: StartAngle 0 at the first point, EndAngle at the third.
        Public Sub New(startPoint As Point3d, pointOnArc As Point3d, endPoint As Point3d)
            Dim Ab As Vector3d = startPoint.GetVectorTo(pointOnArc)
            Dim Ac As Vector3d = startPoint.GetVectorTo(endPoint)
            Dim Nrm As Vector3d = Ab.CrossProduct(Ac)
            Dim Nrm2 As Double = Nrm.DotProduct(Nrm)
            If Nrm.Length <= Tolerance.Global.EqualVector * Math.Max(1.0, Ab.Length * Ac.Length) Then
                Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.DegenerateGeometry, "The three points are collinear.")
            End If
            Dim ToCen As Vector3d = (Nrm.CrossProduct(Ab) * Ac.DotProduct(Ac) + Ac.CrossProduct(Nrm) * Ab.DotProduct(Ab)) / (2 * Nrm2)
            mCenter = startPoint + ToCen
            mRadius = ToCen.Length
            mNormal = Nrm.GetNormal()
            mRefVec = mCenter.GetVectorTo(startPoint).GetNormal()
            mStartAngle = 0
            mEndAngle = AngleOf(endPoint)
        End Sub

        Public ReadOnly Property Center As Point3d
            Get
                Return mCenter
            End Get
        End Property

        Public ReadOnly Property Radius As Double
            Get
                Return mRadius
            End Get
        End Property

        Public ReadOnly Property Normal As Vector3d
            Get
                Return mNormal
            End Get
        End Property

        Public ReadOnly Property ReferenceVector As Vector3d
            Get
                Return mRefVec
            End Get
        End Property

        Public ReadOnly Property StartAngle As Double
            Get
                Return mStartAngle
            End Get
        End Property

        Public ReadOnly Property EndAngle As Double
            Get
                Return mEndAngle
            End Get
        End Property

        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return EvaluatePoint(mStartAngle)
            End Get
        End Property

        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return EvaluatePoint(mEndAngle)
            End Get
        End Property

        Public Overrides Function EvaluatePoint(param As Double) As Point3d
            Dim Perp As Vector3d = mNormal.CrossProduct(mRefVec)
            Return mCenter + (mRefVec * Math.Cos(param) + Perp * Math.Sin(param)) * mRadius
        End Function

        Public Function GetParameterOf(point As Point3d) As Double
            Dim Ang As Double = AngleOf(point)
            If Ang - mStartAngle >= 2 * Math.PI - 0.000000001 Then Ang -= 2 * Math.PI
            Return Ang
        End Function

        Public Overrides Function GetLength(fromParameter As Double, toParameter As Double, tolerance As Double) As Double
            Return Math.Abs(toParameter - fromParameter) * mRadius
        End Function

        ' Angle 0..2pi of a point from ReferenceVector about Normal.
        Private Function AngleOf(point As Point3d) As Double
            Dim V As Vector3d = mCenter.GetVectorTo(point)
            Dim Ang As Double = Math.Atan2(mNormal.DotProduct(mRefVec.CrossProduct(V)), mRefVec.DotProduct(V))
            If Ang < 0 Then Ang += 2 * Math.PI
            Return Ang
        End Function
    End Class

    ' Circular arc in the plane. The parameter is the angle (radians) from ReferenceVector,
    ' counter-clockwise, or clockwise when IsClockWise; the arc runs from StartAngle to EndAngle.
    Public Class CircularArc2d
        Inherits Curve2d

        Private mCenter As Point2d
        Private mRefVec As Vector2d
        Private mRadius As Double
        Private mStartAngle As Double
        Private mEndAngle As Double
        Private mClockWise As Boolean

        ' Arc through three points: StartAngle 0 at the first point, EndAngle at the third.
        Public Sub New(startPoint As Point2d, pointOnArc As Point2d, endPoint As Point2d)
            Dim Ax As Double = startPoint.X, Ay As Double = startPoint.Y
            Dim Bx As Double = pointOnArc.X, By As Double = pointOnArc.Y
            Dim Cx As Double = endPoint.X, Cy As Double = endPoint.Y
            Dim D As Double = 2 * (Ax * (By - Cy) + Bx * (Cy - Ay) + Cx * (Ay - By))
            If Math.Abs(D) <= 1.0E-20 Then
                Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.DegenerateGeometry, "The three points are collinear.")
            End If
            Dim A2 As Double = Ax * Ax + Ay * Ay
            Dim B2 As Double = Bx * Bx + By * By
            Dim C2 As Double = Cx * Cx + Cy * Cy
            mCenter = New Point2d((A2 * (By - Cy) + B2 * (Cy - Ay) + C2 * (Ay - By)) / D,
                                  (A2 * (Cx - Bx) + B2 * (Ax - Cx) + C2 * (Bx - Ax)) / D)
            mRadius = mCenter.GetDistanceTo(startPoint)
            mRefVec = mCenter.GetVectorTo(startPoint).GetNormal()
            ' D < 0 means the points turn clockwise.
            mClockWise = D < 0
            mStartAngle = 0
            mEndAngle = AngleOf(endPoint)
        End Sub

        Public ReadOnly Property Radius As Double
            Get
                Return mRadius
            End Get
        End Property

        Public ReadOnly Property EndAngle As Double
            Get
                Return mEndAngle
            End Get
        End Property

        Public Overrides ReadOnly Property StartPoint As Point2d
            Get
                Return EvaluatePoint(mStartAngle)
            End Get
        End Property

        Public Overrides ReadOnly Property EndPoint As Point2d
            Get
                Return EvaluatePoint(mEndAngle)
            End Get
        End Property

        Public Overrides Function EvaluatePoint(param As Double) As Point2d
            Dim Sgn As Double = If(mClockWise, -1.0, 1.0)
            Dim Perp As New Vector2d(-mRefVec.Y * Sgn, mRefVec.X * Sgn)
            Return mCenter + (mRefVec * Math.Cos(param) + Perp * Math.Sin(param)) * mRadius
        End Function

        Public Overrides Function GetParameterOf(point As Point2d) As Double
            Dim Ang As Double = AngleOf(point)
            If Ang < mStartAngle Then Ang += 2 * Math.PI * Math.Ceiling((mStartAngle - Ang) / (2 * Math.PI))
            If Ang - mStartAngle >= 2 * Math.PI - 0.000000001 Then Ang -= 2 * Math.PI
            Return Ang
        End Function

        Public Overrides Function GetLength(fromParameter As Double, toParameter As Double, tolerance As Double) As Double
            Return Math.Abs(toParameter - fromParameter) * mRadius
        End Function

        ' Angle 0..2pi of a point from ReferenceVector in the arc's direction.
        Private Function AngleOf(point As Point2d) As Double
            Dim V As Vector2d = mCenter.GetVectorTo(point)
            Dim Ang As Double = Math.Atan2(mRefVec.X * V.Y - mRefVec.Y * V.X, mRefVec.DotProduct(V))
            If mClockWise Then Ang = -Ang
            If Ang < 0 Then Ang += 2 * Math.PI
            Return Ang
        End Function
    End Class

End Namespace
