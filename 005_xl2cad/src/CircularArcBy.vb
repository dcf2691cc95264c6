Imports SrvGe = Teigha.Geometry

Public Module CircularArcBy

    ''' <summary>Returns an arc defined by its center point and two ends</summary>
    ''' <param name="BegPnt">The start of the arc.</param>
    ''' <param name="CenPnt">The center of the arc.</param>
    ''' <param name="EndPnt">The end of the arc.</param>
    ''' <returns> Returns a Circular Arc.</returns>
    Public Function CenterEnds(BegPnt As SrvGe.Point3d, _
                               CenPnt As SrvGe.Point3d, EndPnt As SrvGe.Point3d) _
                            As SrvGe.CircularArc3d
        Dim MiddlePoint As SrvGe.Point3d
        Dim LengthList As New List(Of Double)
        LengthList.Add(SupGenMath.Distance(CenPnt, BegPnt, False))
        LengthList.Add(SupGenMath.Distance(CenPnt, EndPnt, False))
        MiddlePoint = SupExtPoint3d.HalfWayTo(BegPnt, EndPnt)
        ' The radius is the mean of the two center distances, so ends at unequal distances from
        ' the center are reconciled.
        Dim RadVal As Double = SupGenDouble.Average(LengthList)
        ' The arc midpoint is set from the center toward the chord midpoint. When the ends are
        ' opposite the center, the two points coincide and the azimuth has no defined direction.
        Dim MidPnt As SrvGe.Point3d = _
                SupGenMath.PntPolar(CenPnt, _
                                    SupGenMath.Azimuth(CenPnt, MiddlePoint), _
                                    RadVal, Double.MinValue)
        Return New SrvGe.CircularArc3d(BegPnt, MidPnt, EndPnt)
    End Function

    ''' <summary>Returns an arc defined by the bulge and its endpoints.</summary>
    ''' <param name="ChdBeg">The start of the arc.</param>
    ''' <param name="ChdEnd">The the end of the arc.</param>
    ''' <param name="BulFac">The ratio between the chord and the length of the arc.</param>
    ''' <param name="ArcDir">Specifies if the bulge is clockwise or counterclokwise.</param>
    ''' <returns> Returns a Circular Arc.</returns>
    Public Function ChordBulge(ChdBeg As SrvGe.Point3d, ChdEnd As SrvGe.Point3d, _
                               BulFac As Double, ArcDir As ArcDirection) _
                        As SrvGe.CircularArc3d
        ' A zero bulge builds nothing and the function returns Nothing. Only the magnitude of
        ' BulFac is used; ArcDir alone chooses the side.
        If BulFac Then
            Dim BulAng As Double = Math.Atan(Math.Abs(BulFac)) * 4
            Dim ChdAzm As Double = SupGenMath.Azimuth(ChdBeg, ChdEnd)
            Dim ChdLen As Double = SupGenMath.Distance(ChdBeg, ChdEnd, False)
            Dim ChdMpt As SrvGe.Point3d = SupExtPoint3d.HalfWayTo(ChdBeg, ChdEnd)
            Dim RadVal As Double
            ' Example: chord 10 and bulge 1 give Δ = π, radius 5, and a sagitta (RadVal) of 5,
            ' which is a semicircle.
            Dim RadLen As Double = ChdLen / (2 * Math.Sin(BulAng / 2))
            RadVal = RadLen * (1 - Math.Cos(BulAng / 2))
            Dim MidPnt As New SrvGe.Point3d
            ' Azimuths run clockwise from North, so +90 puts the midpoint right of the chord and
            ' the path turns counterclockwise. Any other ArcDir leaves MidPnt at the origin.
            If ArcDir = ArcDirection.CounterClockWise Then
                MidPnt = SupGenMath.PntPolar(ChdMpt, SupGenMath.Azimuth(ChdBeg, ChdEnd) + 90, RadVal, Double.MinValue)
            ElseIf ArcDir = ArcDirection.ClockWise Then
                MidPnt = SupGenMath.PntPolar(ChdMpt, SupGenMath.Azimuth(ChdBeg, ChdEnd) + 270, RadVal, Double.MinValue)
            End If
            Return New SrvGe.CircularArc3d(ChdBeg, MidPnt, ChdEnd)
        End If
    End Function

    ''' <summary>Returns an arc a defined by its starting point, chordal distance and radius value.</summary>
    ''' <param name="BegPnt">The start of the arc.</param>
    ''' <param name="BakPnt">The backhand point to determine the forward azimuth.</param>
    ''' <param name="ChdDis">The distance of the chord.</param>
    ''' <param name="RadVal">The distance of the radius.</param>
    ''' <param name="TrnDir">Specifies if the arc is clockwise or counterclockwise.</param>
    ''' <returns> Returns a Circular Arc.</returns>
    Public Function ChordRadius(BegPnt As SrvGe.Point3d, BakPnt As SrvGe.Point3d, _
                                ChdDis As Double, RadVal As Double, _
                                TrnDir As TurnDirection) _
                        As SrvGe.CircularArc3d
        Dim TrnAng As Double = IIf(TrnDir = TurnDirection.Right, 90, 270)
        Dim IntAng, ArcAng As Double
        Dim EndPnt, MidPnt, CntPnt As New SrvGe.Point3d
        ' The center lies RadVal to the right (90) or left (270) of the incoming line
        ' BakPnt→BegPnt, so the arc is tangent to that line at BegPnt.
        CntPnt = SupGenMath.PntPolar(BegPnt, SupGenMath.Azimuth(BakPnt, BegPnt) + TrnAng, RadVal, Double.MinValue)
        ' IntAng here is the arc length 2R·asin(c/2R), and dividing by R gives the included angle.
        ' Example: R = 10 and c = 10 give 10.47, then 1.047 rad, or 60°. ChdDis must not exceed
        ' 2·RadVal.
        IntAng = 2 * RadVal * SupGenMath.ArcSin(ChdDis / (2 * RadVal))
        ArcAng = SupGenDouble.ToDegrees(SupGenDouble.DivideBy(IntAng, RadVal))
        Dim StrAng As Double = SupGenMath.Azimuth(CntPnt, BegPnt)
        If TrnDir = TurnDirection.Right Then
            MidPnt = SupGenMath.PntPolar(CntPnt, StrAng + (ArcAng * 0.5), RadVal, Double.MinValue)
            EndPnt = SupGenMath.PntPolar(CntPnt, StrAng + (ArcAng * 1), RadVal, Double.MinValue)
        ElseIf TrnDir = TurnDirection.Left Then
            MidPnt = SupGenMath.PntPolar(CntPnt, StrAng - (ArcAng * 0.5), RadVal, Double.MinValue)
            EndPnt = SupGenMath.PntPolar(CntPnt, StrAng - (ArcAng * 1), RadVal, Double.MinValue)
        End If
        Return New SrvGe.CircularArc3d(BegPnt, MidPnt, EndPnt)
    End Function

    ''' <summary>Returns an arc defined by its chord, beginning or ending point along with a tangent point.</summary>
    ''' <param name="ChdBeg">The start end side of the arc.</param>
    ''' <param name="ChdEnd">The end side end side of the arc.</param>
    ''' <param name="TanPnt">The point that is tangent to the arc.</param>
    ''' <param name="BegEnd">Specifies if the chord's start or end is tangent from the arc.</param>
    Public Function ChordTangent(ChdBeg As SrvGe.Point3d, ChdEnd As SrvGe.Point3d, _
                                 TanPnt As SrvGe.Point3d, BegEnd As String) _
                            As SrvGe.CircularArc3d
        Dim ChdAzm As Double = SupGenMath.Azimuth(ChdBeg, ChdEnd)
        Dim ChdLen As Double = SupGenMath.Distance(ChdBeg, ChdEnd, False)
        Dim ChdMpt As SrvGe.Point3d = SupExtPoint3d.HalfWayTo(ChdBeg, ChdEnd)
        Dim PerPnt As SrvGe.Point3d = SupGenMath.PntPolar(ChdMpt, ChdAzm + 90, 1, Double.MinValue)
        Dim TngPnt As SrvGe.Point3d _
                = IIf(BegEnd = "B", ChdBeg, ChdEnd)
        Dim RsltInt As New SrvGe.Point3d
        ' The PI is found where the tangent line meets the chord's perpendicular bisector. The
        ' bisector is defined by ChdMpt and a point one unit off it. A result of zero or less
        ' builds nothing and returns Nothing.
        Dim ChkVal As Integer = SupGenMath.PntIntDirDir(ChdMpt, PerPnt, _
                                                        TanPnt, TngPnt, RsltInt)
        If ChkVal > 0 Then
            Dim IntAng, ArcAng, RadVal, RadLen As Double
            ArcAng = SupGenMath.Angle3P(RsltInt, ChdBeg, ChdEnd, True)
            ' The angle at the PI is turned into the included angle (its supplement), within 0..180,
            ' before the same radius and sagitta steps as ChordBulge.
            ArcAng = IIf(ArcAng > 180, ArcAng - 180, 180 - ArcAng)
            IntAng = SupGenDouble.ToRadians(ArcAng)
            RadLen = ChdLen / (2 * Math.Sin(IntAng / 2))
            RadVal = RadLen * (1 - Math.Cos(IntAng / 2))
            Dim MidPnt As SrvGe.Point3d = _
                    SupGenMath.PntPolar(ChdMpt, SupGenMath.Azimuth(ChdMpt, RsltInt), RadVal, Double.MinValue)
            Return New SrvGe.CircularArc3d(ChdBeg, MidPnt, ChdEnd)
        End If
    End Function

    ''' <summary>Returns an arc defined by its starting point, interior angle and radius value.</summary>
    ''' <param name="BegPnt">The start of the arc.</param>
    ''' <param name="BakPnt">The backhand point to determine the forward azimuth.</param>
    ''' <param name="IntAng">The interior angle of the arc.</param>
    ''' <param name="RadVal">The distance of the radius.</param>
    ''' <param name="TrnDir">Specifies if the arc is clockwise or counterclockwise.</param>
    ''' <returns> Returns a Circular Arc.</returns>
    Public Function DeltaRadius(BegPnt As SrvGe.Point3d, BakPnt As SrvGe.Point3d, _
                                IntAng As Double, RadVal As Double, _
                                TrnDir As TurnDirection) _
                        As SrvGe.CircularArc3d
        Dim TrnAng As Double = IIf(TrnDir = TurnDirection.Right, 90, 270)
        Dim EndPnt, MidPnt, CntPnt As New SrvGe.Point3d
        ' The center is placed the same way as in ChordRadius, so the arc leaves BegPnt tangent to
        ' BakPnt→BegPnt.
        CntPnt = SupGenMath.PntPolar(BegPnt, SupGenMath.Azimuth(BakPnt, BegPnt) + TrnAng, RadVal, Double.MinValue)
        Dim ArcLen As Double = SupGenDouble.ToRadians(IntAng) * RadVal
        Dim StrAng As Double = SupGenMath.Azimuth(CntPnt, BegPnt)
        If TrnDir = TurnDirection.Right Then
            ' IntAng is in degrees here, added directly to azimuths. Example: 90 with Right ends a
            ' quarter turn clockwise around the center.
            MidPnt = SupGenMath.PntPolar(CntPnt, StrAng + (IntAng * 0.5), RadVal, Double.MinValue)
            EndPnt = SupGenMath.PntPolar(CntPnt, StrAng + (IntAng * 1), RadVal, Double.MinValue)
        ElseIf TrnDir = TurnDirection.Left Then
            MidPnt = SupGenMath.PntPolar(CntPnt, StrAng - (IntAng * 0.5), RadVal, Double.MinValue)
            EndPnt = SupGenMath.PntPolar(CntPnt, StrAng - (IntAng * 1), RadVal, Double.MinValue)
        End If
        Return New SrvGe.CircularArc3d(BegPnt, MidPnt, EndPnt)
    End Function

End Module
