Imports System.Runtime.CompilerServices
Imports Teigha.DatabaseServices

''' <summary>Arc helpers.</summary>
Public Module SupExtArc

    ''' <summary>
    ''' Polyline bulge of the arc from its start to its end point: tan(angle / 4), negative when
    ''' the arc runs clockwise seen from above (normal pointing down).
    ''' </summary>
    <Extension()>
    Public Function Bulge(ByVal ArcObj As Arc) As Double
        Dim Ang As Double = ArcObj.EndAngle - ArcObj.StartAngle
        If Ang < 0 Then Ang += 2 * Math.PI
        Dim Res As Double = Math.Tan(Ang / 4)
        If ArcObj.Normal.Z < 0 Then Res = -Res
        Return Res
    End Function

End Module
