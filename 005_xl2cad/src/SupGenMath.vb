Imports Teigha.Geometry

' Coordinate geometry. Azimuths are degrees clockwise from North (+Y); AngleMath is radians
' counter-clockwise from +X.
Public Module SupGenMath

    ' Angle at the vertex between the directions to Pnt1 and Pnt2, in degrees. FulCir True gives
    ' the clockwise turn from Pnt1 to Pnt2 (0..360); False gives the inner angle (0..180).
    Public Function Angle3P(VtxPnt As Point3d, Pnt1 As Point3d, Pnt2 As Point3d, FulCir As Boolean) As Double
        Dim AngVal As Double = Azimuth(VtxPnt, Pnt2) - Azimuth(VtxPnt, Pnt1)
        While AngVal < 0 : AngVal += 360.0 : End While
        While AngVal >= 360.0 : AngVal -= 360.0 : End While
        If Not FulCir AndAlso AngVal > 180.0 Then AngVal = 360.0 - AngVal
        Return AngVal
    End Function

    ' Direction Pnt1 -> Pnt2 in radians, counter-clockwise from +X (0..2 PI).
    Public Function AngleMath(Pnt1 As Point3d, Pnt2 As Point3d) As Double
        Dim AngVal As Double = Math.Atan2(Pnt2.Y - Pnt1.Y, Pnt2.X - Pnt1.X)
        If AngVal < 0 Then AngVal += 2 * Math.PI
        Return AngVal
    End Function

    Public Function ArcCosine(ChkVal As Double) As Double
        Return Math.Acos(Math.Max(-1.0, Math.Min(1.0, ChkVal)))
    End Function

    Public Function ArcSin(ChkVal As Double) As Double
        Return Math.Asin(Math.Max(-1.0, Math.Min(1.0, ChkVal)))
    End Function

    ' Azimuth Pnt1 -> Pnt2 in degrees clockwise from North (0..360).
    Public Function Azimuth(Pnt1 As Point3d, Pnt2 As Point3d) As Double
        Dim AzmVal As Double = SupGenDouble.ToDegrees(Math.Atan2(Pnt2.X - Pnt1.X, Pnt2.Y - Pnt1.Y))
        If AzmVal < 0 Then AzmVal += 360.0
        Return AzmVal
    End Function

    Public Function Deg2Rad(DegVal As Double) As Double
        Return SupGenDouble.ToRadians(DegVal)
    End Function

    ' Distance between two points, planar (XY) unless Use3D is True.
    Public Function Distance(Pnt1 As Point3d, Pnt2 As Point3d, Use3D As Boolean) As Double
        Return SupExtPoint3d.DistanceTo(Pnt1, Pnt2, Use3D)
    End Function

    ' Intersection of the line through Pnt1-Pnt2 with the line through Pnt3-Pnt4 (XY plane).
    ' Returns 1 and sets RslPnt when they meet; 0 when parallel or degenerate.
    Public Function PntIntDirDir(Pnt1 As Point3d, Pnt2 As Point3d, Pnt3 As Point3d, Pnt4 As Point3d,
                                 ByRef RslPnt As Point3d) As Integer
        Dim Dx1 As Double = Pnt2.X - Pnt1.X, Dy1 As Double = Pnt2.Y - Pnt1.Y
        Dim Dx2 As Double = Pnt4.X - Pnt3.X, Dy2 As Double = Pnt4.Y - Pnt3.Y
        Dim DenVal As Double = Dx1 * Dy2 - Dy1 * Dx2
        Dim LenVal As Double = Math.Sqrt(Dx1 * Dx1 + Dy1 * Dy1) * Math.Sqrt(Dx2 * Dx2 + Dy2 * Dy2)
        If LenVal = 0 OrElse Math.Abs(DenVal) <= 0.000000001 * LenVal Then Return 0
        Dim ParVal As Double = ((Pnt3.X - Pnt1.X) * Dy2 - (Pnt3.Y - Pnt1.Y) * Dx2) / DenVal
        ' The elevation follows the first line.
        RslPnt = New Point3d(Pnt1.X + ParVal * Dx1, Pnt1.Y + ParVal * Dy1,
                             Pnt1.Z + ParVal * (Pnt2.Z - Pnt1.Z))
        Return 1
    End Function

    ' Intersections of two circles (XY plane). True when they meet; a touching pair gives the same
    ' point twice. Results take the elevation of Cen1.
    Public Function PntIntDisDis(Cen1 As Point3d, Rad1 As Double, Cen2 As Point3d, Rad2 As Double,
                                 ByRef Int1 As Point3d, ByRef Int2 As Point3d) As Boolean
        Dim DisVal As Double = Distance(Cen1, Cen2, False)
        If DisVal = 0 OrElse DisVal > Rad1 + Rad2 + 0.000000001 OrElse DisVal < Math.Abs(Rad1 - Rad2) - 0.000000001 Then
            Return False
        End If
        Dim AlgVal As Double = (Rad1 * Rad1 - Rad2 * Rad2 + DisVal * DisVal) / (2 * DisVal)
        Dim HgtVal As Double = Math.Sqrt(Math.Max(0.0, Rad1 * Rad1 - AlgVal * AlgVal))
        Dim UnX As Double = (Cen2.X - Cen1.X) / DisVal
        Dim UnY As Double = (Cen2.Y - Cen1.Y) / DisVal
        Dim BasX As Double = Cen1.X + AlgVal * UnX
        Dim BasY As Double = Cen1.Y + AlgVal * UnY
        Int1 = New Point3d(BasX - HgtVal * UnY, BasY + HgtVal * UnX, Cen1.Z)
        Int2 = New Point3d(BasX + HgtVal * UnY, BasY - HgtVal * UnX, Cen1.Z)
        Return True
    End Function

    ' Point at an azimuth (degrees clockwise from North) and planar distance from a point. NewElv
    ' sets the Z of the result; Double.MinValue keeps the Z of the start point.
    Public Function PntPolar(BasPnt As Point3d, AzmDeg As Double, DisVal As Double,
                             Optional NewElv As Double = Double.MinValue) As Point3d
        Dim AzmRad As Double = Deg2Rad(AzmDeg)
        Dim NewZ As Double = If(NewElv = Double.MinValue, BasPnt.Z, NewElv)
        Return New Point3d(BasPnt.X + DisVal * Math.Sin(AzmRad), BasPnt.Y + DisVal * Math.Cos(AzmRad), NewZ)
    End Function

End Module
