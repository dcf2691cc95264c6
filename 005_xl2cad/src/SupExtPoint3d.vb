Imports System.Globalization
Imports Teigha.Geometry
Imports Teigha.DatabaseServices

' Helpers for Point3d values and point lists.
Public Module SupExtPoint3d

    ' Tolerance used by the fuzzy comparisons.
    Private Const FuzTol As Double = 0.000001

    ' Signed area (shoelace, XY plane) of the polygon through the points; negative = clockwise.
    Private Function SignedArea(PntLst As List(Of Point3d)) As Double
        Dim SumVal As Double = 0.0
        For PntIdx As Integer = 0 To PntLst.Count - 1
            Dim ThiPnt As Point3d = PntLst(PntIdx)
            Dim NxtPnt As Point3d = PntLst((PntIdx + 1) Mod PntLst.Count)
            SumVal += ThiPnt.X * NxtPnt.Y - NxtPnt.X * ThiPnt.Y
        Next
        Return SumVal / 2.0
    End Function

    ' True when the polygon through the points runs clockwise.
    Public Function Clockwise(PntLst As List(Of Point3d)) As Boolean
        If PntLst Is Nothing OrElse PntLst.Count < 3 Then Return False
        Return SignedArea(PntLst) < 0
    End Function

    ' Opens (ClsFlg False: drops a last point equal to the first) or closes (True: appends the first
    ' point when missing) a vertex list; returns a new list.
    Public Function Closed(PntLst As List(Of Point3d), ClsFlg As Boolean, ChkTol As Double) As List(Of Point3d)
        Dim OutLst As New List(Of Point3d)(PntLst)
        If OutLst.Count < 2 Then Return OutLst
        Dim SamEnd As Boolean = DistanceTo(OutLst(0), OutLst(OutLst.Count - 1), True) <= ChkTol
        If ClsFlg Then
            If Not SamEnd Then OutLst.Add(OutLst(0))
        Else
            If SamEnd Then OutLst.RemoveAt(OutLst.Count - 1)
        End If
        Return OutLst
    End Function

    ' Orders two points by X, then Y, then Z within the fuzz tolerance.
    Public Function CompareTo(Pnt1 As Point3d, Pnt2 As Point3d) As Integer
        Dim ChkVal As Integer = CompareValue(Pnt1.X, Pnt2.X)
        If ChkVal <> 0 Then Return ChkVal
        ChkVal = CompareValue(Pnt1.Y, Pnt2.Y)
        If ChkVal <> 0 Then Return ChkVal
        Return CompareValue(Pnt1.Z, Pnt2.Z)
    End Function

    Private Function CompareValue(Val1 As Double, Val2 As Double) As Integer
        If Math.Abs(Val1 - Val2) <= FuzTol Then Return 0
        Return If(Val1 < Val2, -1, 1)
    End Function

    ' Distance between two points, planar (XY) unless Use3D is True.
    <Runtime.CompilerServices.Extension()>
    Public Function DistanceTo(Pnt1 As Point3d, Pnt2 As Point3d, Use3D As Boolean) As Double
        Dim DelX As Double = Pnt2.X - Pnt1.X
        Dim DelY As Double = Pnt2.Y - Pnt1.Y
        Dim DelZ As Double = If(Use3D, Pnt2.Z - Pnt1.Z, 0.0)
        Return Math.Sqrt(DelX * DelX + DelY * DelY + DelZ * DelZ)
    End Function

    ' Bounding box of a point list.
    Public Function Extents(PntLst As List(Of Point3d)) As Extents3d
        Dim MinX, MinY, MinZ As Double
        Dim MaxX, MaxY, MaxZ As Double
        MinX = Double.MaxValue : MinY = Double.MaxValue : MinZ = Double.MaxValue
        MaxX = Double.MinValue : MaxY = Double.MinValue : MaxZ = Double.MinValue
        For Each ThiPnt As Point3d In PntLst
            MinX = Math.Min(MinX, ThiPnt.X) : MaxX = Math.Max(MaxX, ThiPnt.X)
            MinY = Math.Min(MinY, ThiPnt.Y) : MaxY = Math.Max(MaxY, ThiPnt.Y)
            MinZ = Math.Min(MinZ, ThiPnt.Z) : MaxZ = Math.Max(MaxZ, ThiPnt.Z)
        Next
        If PntLst.Count = 0 Then Return New Extents3d(Point3d.Origin, Point3d.Origin)
        Return New Extents3d(New Point3d(MinX, MinY, MinZ), New Point3d(MaxX, MaxY, MaxZ))
    End Function

    ' Point equality within tolerance; Use2D True compares X and Y only.
    <Runtime.CompilerServices.Extension()>
    Public Function FuzzEquals(Pnt1 As Point3d, Pnt2 As Point3d, Use2D As Boolean) As Boolean
        Return DistanceTo(Pnt1, Pnt2, Not Use2D) <= FuzTol
    End Function

    ' Mid point of two points.
    <Runtime.CompilerServices.Extension()>
    Public Function HalfWayTo(Pnt1 As Point3d, Pnt2 As Point3d) As Point3d
        Return New Point3d((Pnt1.X + Pnt2.X) / 2.0, (Pnt1.Y + Pnt2.Y) / 2.0, (Pnt1.Z + Pnt2.Z) / 2.0)
    End Function

    ' True when all points share one elevation: ChkElv, or the first point's Z when ChkElv is -1.
    Public Function IsFlat(PntLst As List(Of Point3d), ChkElv As Double) As Boolean
        If PntLst Is Nothing OrElse PntLst.Count = 0 Then Return True
        Dim RefElv As Double = If(ChkElv = -1, PntLst(0).Z, ChkElv)
        For Each ThiPnt As Point3d In PntLst
            If Math.Abs(ThiPnt.Z - RefElv) > FuzTol Then Return False
        Next
        Return True
    End Function

    ' Sort comparison by X, then Y.
    Public Function Point3dByXY(Pnt1 As Point3d, Pnt2 As Point3d) As Integer
        Dim ChkVal As Integer = Pnt1.X.CompareTo(Pnt2.X)
        If ChkVal <> 0 Then Return ChkVal
        Return Pnt1.Y.CompareTo(Pnt2.Y)
    End Function

    ' Sentinel point that no real point equals.
    Public ReadOnly Property PointMinimum As Point3d
        Get
            Return New Point3d(Double.MinValue, Double.MinValue, Double.MinValue)
        End Get
    End Property

    ' Replaces the Z of a point.
    Public Sub SetElevAbsolute(ByRef ChkPnt As Point3d, NewElv As Double)
        ChkPnt = New Point3d(ChkPnt.X, ChkPnt.Y, NewElv)
    End Sub

    ' Sets the Z of a point on the grade between two points (interpolated by planar distance).
    <Runtime.CompilerServices.Extension()>
    Public Sub SetElevOnGrade(ByRef ChkPnt As Point3d, Pnt1 As Point3d, Pnt2 As Point3d)
        Dim Dis1 As Double = DistanceTo(Pnt1, ChkPnt, False)
        Dim Dis2 As Double = DistanceTo(Pnt2, ChkPnt, False)
        Dim NewElv As Double
        If Dis1 + Dis2 = 0 Then
            NewElv = Pnt1.Z
        Else
            NewElv = Pnt1.Z + (Pnt2.Z - Pnt1.Z) * Dis1 / (Dis1 + Dis2)
        End If
        ChkPnt = New Point3d(ChkPnt.X, ChkPnt.Y, NewElv)
    End Sub

    ' Sorts the list in place by planar distance from a point.
    Public Sub SortByDist(PntLst As List(Of Point3d), FrmPnt As Point3d)
        PntLst.Sort(Function(Pnt1, Pnt2) DistanceTo(FrmPnt, Pnt1, False).CompareTo(DistanceTo(FrmPnt, Pnt2, False)))
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Function To2D(ChkPnt As Point3d) As Point2d
        Return New Point2d(ChkPnt.X, ChkPnt.Y)
    End Function

    ' "x,y" with the given number format and a decimal point.
    <Runtime.CompilerServices.Extension()>
    Public Function ToStringXY(ChkPnt As Point3d, NumFmt As String) As String
        Return ChkPnt.X.ToString(NumFmt, CultureInfo.InvariantCulture) & "," &
               ChkPnt.Y.ToString(NumFmt, CultureInfo.InvariantCulture)
    End Function

    ' "x,y,z" with the given number format and a decimal point.
    <Runtime.CompilerServices.Extension()>
    Public Function ToStringXYZ(ChkPnt As Point3d, NumFmt As String) As String
        Return ToStringXY(ChkPnt, NumFmt) & "," & ChkPnt.Z.ToString(NumFmt, CultureInfo.InvariantCulture)
    End Function

End Module
