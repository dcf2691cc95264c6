Imports Teigha.Geometry

' One line or arc piece of a polyline chain: start and end point and the bulge (0 = straight).
Public Class Segment

    Public ReadOnly Property BegPnt As Point3d
    Public ReadOnly Property EndPnt As Point3d
    Public ReadOnly Property BulFac As Double

    Public Sub New(BegPnt As Point3d, EndPnt As Point3d, BulFac As Double)
        Me.BegPnt = BegPnt
        Me.EndPnt = EndPnt
        Me.BulFac = BulFac
    End Sub

    ' The same piece run the other way: ends swapped, bulge negated.
    Public ReadOnly Property Reversed As Segment
        Get
            Return New Segment(EndPnt, BegPnt, -BulFac)
        End Get
    End Property

End Class
