Imports System.Runtime.CompilerServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

''' <summary>2-D solid helpers: read and write the four corners.</summary>
Public Module SupExtSolid2d

    ''' <summary>The four corner points of the solid (index 0 to 3).</summary>
    <Extension()>
    Public Function GetCorners(ByVal SolObj As Solid) As List(Of Point3d)
        Dim Res As New List(Of Point3d)
        For Idx As Short = 0 To 3
            Res.Add(SolObj.GetPointAt(Idx))
        Next
        Return Res
    End Function

    ''' <summary>Writes up to four corner points back to the solid.</summary>
    <Extension()>
    Public Sub SetCorners(ByVal SolObj As Solid, ByVal PntLst As List(Of Point3d))
        If Not SolObj.IsWriteEnabled Then SolObj.UpgradeOpen()
        For Idx As Short = 0 To CShort(Math.Min(4, PntLst.Count) - 1)
            SolObj.SetPointAt(Idx, PntLst(Idx))
        Next
    End Sub

End Module
