Imports SrvDb = Teigha.DatabaseServices
Imports SrvGe = Teigha.Geometry

Public Module SupExtCircularArc
    ''' <summary>
    ''' The numeric values matter: ArcDirFromBulge returns the raw numbers 1, -1 and 0 rather than
    ''' these members, so changing them breaks that mapping.
    ''' </summary>
    Public Enum ArcDirection
        ClockWise = 1
        CounterClockWise = -1
    End Enum

    ''' <summary>
    ''' Right shares the value 1 with ArcDirection.ClockWise. Text that TurnFromString does not
    ''' recognise comes back as 0, which is neither member.
    ''' </summary>
    Public Enum TurnDirection
        Right = 1
        Left = -1
    End Enum

    ''' <summary>Returns the length of the arc as a linear dimension.</summary>
    ''' <param name="CirArc">The circular arc to evaluate.</param>
    ''' <returns>The length of the arc as a double value.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ArcLength(CirArc As SrvGe.CircularArc2d) As Double
        ' EndAngle is taken as the included angle, so this is the arc length only when StartAngle
        ' is zero. Example: radius 10 and EndAngle π/2 give 15.708.
        Return CirArc.EndAngle * CirArc.Radius
    End Function

    ''' <summary>Returns the cotangent based on the arc's included angle divided by 4.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    <Runtime.CompilerServices.Extension()>
    Public Function ArcCotangent(CirArc As SrvGe.CircularArc3d) As Double
        ' (1/t - t)/2 with t = tan(Δ/4) equals cot(Δ/2). Example: Δ = π/2 gives t = 0.4142 and
        ' (2.4142 - 0.4142)/2 = 1.0. A zero angle divides by zero and yields infinity.
        Dim AngTan As Double = Math.Tan(CirArc.EndAngle / 4)
        Return (1 / AngTan - AngTan) * 0.5
    End Function

    ''' <summary>Returns the length of the arc measured in the planar geometry.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    ''' <returns>3d points are evaluated in 2d and the arc's length is returned.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ArcLength2D(CirArc As SrvGe.CircularArc3d) As Double
        Dim StrPrm As Double
        Dim EndPrm As Double
        ' The start, middle and end points are flattened and refit as a 2D arc, so a sloped arc
        ' returns its plan length. The Using block disposes the temporary 2D arc.
        Using Arc2d As New SrvGe.CircularArc2d(SupExtPoint3d.To2D(CirArc.StartPoint), SupExtPoint3d.To2D(ArcMidPoint(CirArc)), SupExtPoint3d.To2D(CirArc.EndPoint))
            StrPrm = Arc2d.GetParameterOf(Arc2d.StartPoint)
            EndPrm = Arc2d.GetParameterOf(Arc2d.EndPoint)
            Return Arc2d.GetLength(StrPrm, EndPrm)
        End Using
    End Function

    ''' <summary>Returns the length of the arc in the spacial geometry.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    ''' <returns>Returns the double value of the arc length.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ArcLength3D(CirArc As SrvGe.CircularArc3d) As Double
        Return CirArc.GetLength(CirArc.GetParameterOf(CirArc.StartPoint), CirArc.GetParameterOf(CirArc.EndPoint), 0.00000001)
    End Function

    ''' <summary>Returns the point at the middle of the arc's circumference.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    <Runtime.CompilerServices.Extension()>
    Public Function ArcMidPoint(CirArc As SrvGe.CircularArc3d) As SrvGe.Point3d
        ' The curve parameter is an angle, so half of EndAngle is the midpoint only while
        ' StartAngle is zero. Clockwise and ArcLength2D both depend on this point.
        Return CirArc.EvaluatePoint(CirArc.EndAngle * 0.5)
    End Function

    ''' <summary>Returns the azimuth from the arc's center to the start of the arc.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    ''' <returns>Azimuth represented as degrees, clockwise from North.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function BeginAzimuth(CirArc As SrvGe.CircularArc3d) As Double
        Return SupGenMath.Azimuth(CirArc.Center, CirArc.StartPoint)
    End Function

    ''' <summary>Returns the bulge of the arc, negative when the arc runs clockwise.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    <Runtime.CompilerServices.Extension()>
    Public Function BulgeFactor(CirArc As SrvGe.CircularArc3d) As Double
        ' tan(Δ/4) is the bulge. Example: a semicircle gives tan(π/4) = 1, which becomes -1 when
        ' the arc runs clockwise; ArcDirFromBulge reads the sign the same way.
        Dim BulFac As Double = Math.Tan(CirArc.EndAngle / 4)
        If SupExtCircularArc.Clockwise(CirArc) Then
            BulFac = SupGenDouble.Inverted(BulFac)
        End If
        Return BulFac
    End Function

    ''' <summary>Returns the azimuth from the arc's starting point to the end point.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    ''' <returns>Azimuth represented as degrees, clockwise from North.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ChordAzimuth(CirArc As SrvGe.CircularArc3d) As Double
        Return SupGenMath.Azimuth(CirArc.StartPoint, CirArc.EndPoint)
    End Function

    ''' <summary>Returns the length of the chord between the start and end point.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    ''' <returns>Returns the chordal distance.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ChordDistance(CirArc As SrvGe.CircularArc3d) As Double
        ' Example: radius 10 and Δ = π/2 give a chord of 14.142.
        Return 2 * CirArc.Radius * Math.Sin(CirArc.EndAngle / 2)
    End Function

    ''' <summary>Returns the point between the start and end point of the arc's chord.</summary>
    <Runtime.CompilerServices.Extension()>
    Public Function ChordMidPoint(CirArc As SrvGe.CircularArc3d) As SrvGe.Point3d
        Return SupExtPoint3d.HalfWayTo(CirArc.StartPoint, CirArc.EndPoint)
    End Function

    ''' <summary>Reports if the arc's vertices form a clockwise traverse.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    <Runtime.CompilerServices.Extension()>
    Public Function Clockwise(CirArc As SrvGe.CircularArc3d) As Boolean
        ' The midpoint is included so the direction follows the path along the arc; the two ends
        ' alone cannot give a turning sense.
        Dim PntLst() As SrvGe.Point3d = New SrvGe.Point3d() {CirArc.StartPoint, ArcMidPoint(CirArc), CirArc.EndPoint}
        Return SupExtPoint3d.Clockwise(New List(Of SrvGe.Point3d)(PntLst))
    End Function

    ''' <summary>Reports the azimuth from the center to the middle of the arc.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    <Runtime.CompilerServices.Extension()>
    Public Function CurveDirection(CirArc As SrvGe.CircularArc3d) As Double
        Return SupGenMath.Azimuth(CirArc.Center, CirArc.EvaluatePoint(CirArc.EndAngle / 2))
    End Function

    ''' <summary>Returns the degree of the arc as 100 feet divided by the radius.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    ''' <returns>The degree of curve.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function DegreeOfCurve(CirArc As SrvGe.CircularArc3d) As Double
        ' This is the arc definition: 100 units of arc divided by the radius, in radians, then
        ' converted. Example: radius 1000 gives 0.1 rad, or 5.7296°.
        Return SupGenConvert.Rad2Deg(100 / CirArc.Radius)
    End Function

    ''' <summary>Returns the azimuth from the center of the arc to the end point.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    ''' <returns>Azimuth represented as degrees, clockwise from North.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function EndAzimuth(CirArc As SrvGe.CircularArc3d) As Double
        Return SupGenMath.Azimuth(CirArc.Center, CirArc.EndPoint)
    End Function

    ''' <summary>Returns the double value of the external distance.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    ''' <returns>Returns the external.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ExternalDistance(CirArc As SrvGe.CircularArc3d) As Double
        ' At Δ = π, cos(Δ/2) is zero and the secant divides by zero, so the result is forced to 0.
        ' Above π the cosine is negative and the result falls below -Radius.
        If SupGenDouble.FuzzEqual(CirArc.EndAngle, Math.PI, 0.00000001) Then
            Return 0
        End If
        ' Example: radius 10 and Δ = π/2 give 10·(1.4142 - 1) = 4.142.
        Return CirArc.Radius * ((1 / Math.Cos(CirArc.EndAngle / 2)) - 1)
    End Function

    ''' <summary>Returns the double value of the included angle in radians.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    ''' <returns>The angle returns as an in value of Radians.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function InteriorAngle(CirArc As SrvGe.CircularArc3d) As Double
        Return CirArc.EndAngle
    End Function

    ''' <summary>Returns the length of the middle ordinate which is the distance between the arc and mid point.</summary>
    ''' <param name="CirArc">The circular arc to evaluate.</param>
    ''' <returns>The middle ordinate as a double value.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function MiddleOrdinate(CirArc As SrvGe.CircularArc3d) As Double
        ' Example: radius 10 and Δ = π/2 give 10·(1 - 0.7071) = 2.929.
        Return CirArc.Radius * (1 - Math.Cos(CirArc.EndAngle / 2))
    End Function

    ''' <summary>Returns a point along the circumference of an arc.</summary>
    ''' <param name="CirArc">The circular arc to evaluate.</param>
    ''' <param name="DisPrm">The decimal percentage of the length of the arc.</param>
    ''' <returns>A point on the arc.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function Point(CirArc As SrvGe.CircularArc3d, DisPrm As Double) As SrvGe.Point3d
        ' DisPrm is a fraction of the included angle, so 0.5 returns the arc midpoint.
        Return CirArc.EvaluatePoint(CirArc.EndAngle * DisPrm)
    End Function

    ''' <summary>Returns points at a set interval along the circumference of an arc.</summary>
    ''' <param name="CirArc">The circular arc to evaluate.</param>
    ''' <returns>A List of Point3d objects</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function Points(CirArc As SrvGe.CircularArc3d, _
                           Optional MidOrd As Double = 0.1) _
                        As List(Of SrvGe.Point3d)
        Dim PntLst As New List(Of SrvGe.Point3d)
        Dim ArcInc As Double
        ' MidOrd is the largest allowed gap between the arc and each chord. R·2·acos((R - M)/R) is
        ' the arc length of one step with that middle ordinate.
        Dim ChdBet As Double = CirArc.Radius * 2 * _
                SupGenMath.ArcCosine((CirArc.Radius - MidOrd) / CirArc.Radius)
        ' Example: R = 100, M = 0.1 gives a step of 8.944. A π/2 arc is 157.08 long, Fix gives 17,
        ' and the increment is 0.0924 rad. If the arc is shorter than one step, Fix gives 0, the
        ' increment is infinite, and the loop does not run.
        ArcInc = CirArc.EndAngle / Fix(CirArc.ArcLength3D / ChdBet)
        ' The loop starts one increment in and stops just short of EndAngle, so the arc's own
        ' start and end points are never in the list (16 points in the example above). The small
        ' subtraction keeps accumulated rounding from adding the end point.
        For FncVar As Double = ArcInc To CirArc.EndAngle - 0.0000001 Step ArcInc
            PntLst.Add(CirArc.EvaluatePoint(FncVar))
        Next
        Return PntLst
    End Function

    ''' <summary>Returns a point at the intersection of the extended tangent azimuths.</summary>
    ''' <param name="CirArc">The circular arc to evaluate.</param>
    <Runtime.CompilerServices.Extension()>
    Public Function PointOfIntersection(CirArc As SrvGe.CircularArc3d) As SrvGe.Point3d
        ' For Δ of π or more, no point is returned and the function yields the default Point3d
        ' (0,0,0).
        If CirArc.EndAngle < Math.PI Then
            ' This is the external distance: the PI lies on the ray from the center through the
            ' arc midpoint, this far beyond the midpoint.
            Dim TanLen As Double = _
                    CirArc.Radius * ((1 / Math.Cos(CirArc.EndAngle / 2)) - 1)
            Dim MidPnt As SrvGe.Point3d = _
                    CirArc.EvaluatePoint(CirArc.EndAngle / 2)
            Return SupGenMath.PntPolar(MidPnt, _
                                      SupGenMath.Azimuth(CirArc.Center, MidPnt), _
                                      TanLen, Double.MinValue)
        End If
    End Function

    ''' <summary>Returns the positive area of threshold between the starting and ending radii.</summary>
    ''' <param name="CirArc">The circular arc to evaluate.</param>
    ''' <returns>The secant area as a double value.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function SecantArea(CirArc As SrvGe.CircularArc3d) As Double
        ' This is the sector area R²Δ/2. Example: radius 10 and Δ = π/2 give 78.54.
        Return Math.Abs(CirArc.Radius * CirArc.Radius * CirArc.EndAngle / 2)
    End Function

    ''' <summary>Returns the positive area of threshold between the arc and its chord.</summary>
    ''' <param name="CirArc">The circular arc to evaluate.</param>
    ''' <returns>The segmnet area as a double value.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function SegmentArea(CirArc As SrvGe.CircularArc3d) As Double
        ' Sector minus triangle. Example: radius 10 and Δ = π/2 give 100·(1.5708 - 1)/2 = 28.54.
        Return Math.Abs(CirArc.Radius * CirArc.Radius * _
                        (CirArc.EndAngle - Math.Sin(CirArc.EndAngle)) / 2)
    End Function

    ''' <summary>Returns the slope between the start and end point.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    <Runtime.CompilerServices.Extension()>
    Public Function Slope(CirArc As SrvGe.CircularArc3d) As Double
        Dim DelZ As Double = SupGenDouble.Subtract(CirArc.EndPoint.Z, CirArc.StartPoint.Z)
        ' The slope is the rise over the plan-view arc length, e.g. 2 over 100 gives 0.02. IIf
        ' evaluates both arguments, so ArcLength2D runs even when the rise is zero.
        Return IIf(DelZ.Equals(0), 0, DelZ / ArcLength2D(CirArc))
    End Function

    ''' <summary>Returns if the default arc can be changed to a weighted arc. If true, it passes the changes.</summary>
    ''' <param name="CirArc">The arc to evaluate.</param>
    ''' <param name="PntLst">A list of Point3d objects to be averaged.</param>
    ''' <param name="WgtLst">A list of Double values as the averaging weight.</param>
    <Runtime.CompilerServices.Extension()>
    Public Function SetWeighted(ByRef CirArc As SrvGe.CircularArc3d, _
                                PntLst As List(Of SrvGe.Point3d), _
                                WgtLst As List(Of Double)) As Boolean
        SetWeighted = False
        ' At least four points are needed: both ends plus two or more interior points. Otherwise
        ' the method returns False and CirArc is unchanged.
        If PntLst.Count > 3 Then
            Dim BegPnt As SrvGe.Point3d = PntLst(0)
            Dim EndPnt As SrvGe.Point3d = PntLst(PntLst.Count - 1)
            Dim CirLst As New List(Of SrvGe.CircularArc3d)
            ' One arc is built through both ends and each interior point. WgtLst(i) weights the
            ' arc through PntLst(i + 1), so WgtLst needs at least PntLst.Count - 2 entries.
            For FncVar As Integer = 1 To PntLst.Count - 2
                CirLst.Add(New SrvGe.CircularArc3d(BegPnt, PntLst(FncVar), EndPnt))
            Next
            Dim RadLst As New List(Of Double)
            Dim SumXPnt As Double = 0.0
            Dim SumYPnt As Double = 0.0
            Dim SumZPnt As Double = 0.0
            Dim SumWgt As Double = 0.0
            For CirIdx As Integer = 0 To CirLst.Count - 1
                Dim CirObj As SrvGe.CircularArc3d = CirLst(CirIdx)
                SumXPnt += CirObj.Center.X * WgtLst(CirIdx)
                SumYPnt += CirObj.Center.Y * WgtLst(CirIdx)
                SumZPnt += CirObj.Center.Z * WgtLst(CirIdx)
                SumWgt += WgtLst(CirIdx)
                RadLst.Add(CirObj.Radius)
            Next
            Dim AveYPnt As Double = SumYPnt / SumWgt
            Dim AveXPnt As Double = SumXPnt / SumWgt
            Dim AveZPnt As Double = SumZPnt / SumWgt
            Dim AvePnt As New SrvGe.Point3d(AveXPnt, AveYPnt, AveZPnt)
            Dim AveRad As Double = SupGenDouble.Average(RadLst, WgtLst)
            Dim Pnt1 As New SrvGe.Point3d
            Dim Pnt2 As New SrvGe.Point3d
            ' The two candidate centers lie AveRad from both ends. If PntIntDisDis finds none, the
            ' result stays False and CirArc is not replaced.
            If SupGenMath.PntIntDisDis(BegPnt, AveRad, EndPnt, AveRad, Pnt1, Pnt2) Then
                Dim Dis1 As Double = SupGenMath.Distance(AvePnt, Pnt1, False)
                Dim Dis2 As Double = SupGenMath.Distance(AvePnt, Pnt2, False)
                ' The candidate center nearer the averaged center is kept.
                AvePnt = IIf(Dis1 < Dis2, Pnt1, Pnt2)
                Dim ChdMpt As SrvGe.Point3d = SupExtPoint3d.HalfWayTo(BegPnt, EndPnt)
                Dim ChdAzm As Double = SupGenMath.Azimuth(AvePnt, ChdMpt)
                ' Moving from the center toward the chord midpoint by one radius lands on the arc
                ' on the chord-midpoint side.
                Dim ArcMpt As SrvGe.Point3d = SupGenMath.PntPolar(AvePnt, ChdAzm, AveRad, Double.MinValue)
                ' SortByDist runs before the elevation is set, so the two points that give ArcMpt
                ' its Z depend on ArcMpt's position, not on input order.
                SupExtPoint3d.SortByDist(PntLst, ArcMpt)
                ArcMpt.SetElevOnGrade(PntLst(0), PntLst(1))
                CirArc = New SrvGe.CircularArc3d(BegPnt, ArcMpt, EndPnt)
                SetWeighted = True
            End If
        End If
    End Function

    ''' <summary>Returns the length of tagent extending to the PI of the arc from the start or end point.</summary>
    ''' <param name="CirArc">The circular arc to evaluate.</param>
    ''' <returns>The tangent length as a double value.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function TangentLength(CirArc As SrvGe.CircularArc3d) As Double
        ' Example: radius 10 and Δ = π/2 give 10. As Δ nears π, the cosine nears zero and the
        ' length grows without bound.
        Return Math.Abs((Math.Sin(CirArc.EndAngle / 2) / _
                         Math.Cos(CirArc.EndAngle / 2)) * CirArc.Radius)
    End Function

    ''' <summary>Returns the Arc Database object which is conterpart to the Circular Arc class.</summary>
    ''' <param name="CirArc">The circular arc class to be converted.</param>
    ''' <returns> Returns an Arc Object.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ToArc(CirArc As SrvGe.CircularArc3d) As SrvDb.Arc
        ' CircularArc3d measures its angles from ReferenceVector, but Arc measures them in its
        ' plane. The reference vector's angle on that plane is added to both angles.
        Dim RotAng As Double = _
                CirArc.ReferenceVector.AngleOnPlane(New SrvGe.Plane(CirArc.Center, _
                                                                    CirArc.Normal))
        Return New SrvDb.Arc(CirArc.Center, _
                             CirArc.Normal, _
                             CirArc.Radius, _
                             CirArc.StartAngle + RotAng, _
                             CirArc.EndAngle + RotAng)
    End Function

    ''' <summary>Returns a representation of a ArcDirection.</summary>
    ''' <param name="BulVal">The bulge to convert to a Xl2Cad.ArcDirection.</param>
    ''' <returns> Returns an ArcDirection.</returns>
    Public Function ArcDirFromBulge(BulVal As Double) As ArcDirection
        ' A negative bulge means clockwise (1), a positive bulge counterclockwise (-1). Zero gives
        ' 0, which is neither member.
        Return IIf(BulVal < 0, 1, IIf(BulVal > 0, -1, 0))
    End Function

    ''' <summary>Returns a representation of an Xl2Cad.TurnDirecton.</summary>
    ''' <param name="TrnDir">The text conversion to an Xl2Cad.TurnDirecton.</param>
    ''' <returns> Returns an Xl2Cad.TurnDirecton.</returns>
    Public Function TurnFromString(TrnDir As String) As TurnDirection
        ' The comparison is case-sensitive: "R" or "Right" gives Right and "L" or "Left" gives Left.
        ' Any other text returns 0.
        If TrnDir = "R" OrElse TrnDir = "Right" Then
            Return TurnDirection.Right
        ElseIf TrnDir = "L" OrElse TrnDir = "Left" Then
            Return TurnDirection.Left
        End If
    End Function

End Module
