Imports Teigha.Geometry
Imports Teigha.DatabaseServices

' Helpers for Extents3d boxes (plus the centre of a screen rectangle).
Public Module SupExtExtents3d

    ' Centre of the box.
    <Runtime.CompilerServices.Extension()>
    Public Function Center(ChkExt As Extents3d) As Point3d
        Return New Point3d((ChkExt.MinPoint.X + ChkExt.MaxPoint.X) / 2.0,
                           (ChkExt.MinPoint.Y + ChkExt.MaxPoint.Y) / 2.0,
                           (ChkExt.MinPoint.Z + ChkExt.MaxPoint.Z) / 2.0)
    End Function

    ' Centre of a screen rectangle (kept here so an unqualified Center call has one home).
    Public Function Center(ChkRec As System.Drawing.Rectangle) As System.Drawing.Point
        Return New System.Drawing.Point(ChkRec.Left + ChkRec.Width \ 2, ChkRec.Top + ChkRec.Height \ 2)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Height(ChkExt As Extents3d) As Double
        Return ChkExt.MaxPoint.Y - ChkExt.MinPoint.Y
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Width(ChkExt As Extents3d) As Double
        Return ChkExt.MaxPoint.X - ChkExt.MinPoint.X
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function LowerLeft(ChkExt As Extents3d) As Point3d
        Return New Point3d(ChkExt.MinPoint.X, ChkExt.MinPoint.Y, ChkExt.MinPoint.Z)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function LowerRight(ChkExt As Extents3d) As Point3d
        Return New Point3d(ChkExt.MaxPoint.X, ChkExt.MinPoint.Y, ChkExt.MinPoint.Z)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function UpperLeft(ChkExt As Extents3d) As Point3d
        Return New Point3d(ChkExt.MinPoint.X, ChkExt.MaxPoint.Y, ChkExt.MinPoint.Z)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function UpperRight(ChkExt As Extents3d) As Point3d
        Return New Point3d(ChkExt.MaxPoint.X, ChkExt.MaxPoint.Y, ChkExt.MinPoint.Z)
    End Function

    ' The four corners in Solid order: lower left, lower right, upper left, upper right.
    <Runtime.CompilerServices.Extension()>
    Public Function Points3D(ChkExt As Extents3d) As List(Of Point3d)
        Return New List(Of Point3d) From {LowerLeft(ChkExt), LowerRight(ChkExt),
                                          UpperLeft(ChkExt), UpperRight(ChkExt)}
    End Function

End Module
