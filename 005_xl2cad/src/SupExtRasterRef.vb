Imports System.Runtime.CompilerServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

''' <summary>Raster image helpers.</summary>
Public Module SupExtRasterRef

    ''' <summary>Corner points of the image: lower left, lower right, upper right, upper left.</summary>
    <Extension()>
    Public Function Corners(ByVal ImgObj As RasterImage) As List(Of Point3d)
        Dim Ori As CoordinateSystem3d = ImgObj.Orientation
        Return New List(Of Point3d) From {Ori.Origin, Ori.Origin + Ori.Xaxis, Ori.Origin + Ori.Xaxis + Ori.Yaxis, Ori.Origin + Ori.Yaxis}
    End Function

End Module
