Imports AcDb = Autodesk.AutoCad.DatabaseServices
Imports AcGe = Autodesk.AutoCad.Geometry

Public Class SortedPointList 
    Implements IDisposable
    
    Private _DatLst As New List(Of AcGe.Point3d) 'Contains the SortedPoints
    Private _DatMod As Boolean = False' Modified state
    Private _Disposed As Boolean = False
    
    ''' <summary>
    ''' Add points to a list then Audit the list to empty
    ''' </summary>
    ''' <param name="AddPnt">A Point3d to add to the list</param>
    Public Sub Add(ByVal AddPnt As AcGe.Point3d)
        _DatLst.Add(AddPnt)
        _DatMod = True
    End Sub
    ''' <summary>
    ''' Add points to a list then Audit the list to empty
    ''' </summary>
    ''' <param name="AddLst">A list of Point3d to add to the list</param>
    Public Sub AddList(ByVal AddLst As List(Of AcGe.Point3d))
        _DatLst.AddRange(AddLst.ToArray)
        _DatMod = True
    End Sub
    ''' <summary>
    ''' Remove duplicates from the list of Point3d
    ''' </summary>
    Public Sub Audit()
        _DatLst.Sort(AddressOf SupExtPoint3d.Point3dByXY)
        Dim Ptmp As New List(Of AcGe.Point3d)
        ' The first sorted point is dropped only if it compares equal to
        ' SupExtPoint3d.PointMinimum.
        Dim Pcur As AcGe.Point3d = SupExtPoint3d.PointMinimum
        For Each pnt As AcGe.Point3d In _DatLst
            ' Sorting first puts equal points next to each other, so each point only needs
            ' checking against the last one kept.
            If SupExtPoint3d.CompareTo(pnt, Pcur) <> 0 Then
                Ptmp.Add(pnt)
                Pcur = pnt
            End If
        Next
        _DatLst.Clear()
        _DatLst.AddRange(Ptmp)
        Ptmp.Clear()
        _DatMod = False
    End Sub
    ''' <summary>
    ''' Return the extents of the point list
    ''' </summary>
    ''' <value>The extents 3d of the list</value>
    ''' <returns>The Extents 3d of the list</returns>
    Public ReadOnly Property Extents() As AcDb.Extents3d
        Get
            ' Reading the property audits only when something was added since the last audit.
            If _DatMod Then
                Audit()
            End If
            Return SupExtPoint3d.Extents(_DatLst)
        End Get
    End Property
    ''' <summary>
    ''' Get the index of the point 
    ''' </summary>
    ''' <param name="FndPnt">The point to find</param>
    ''' <returns>The index in the list, -1 if not found</returns>
    Public Function IndexOf(ByVal FndPnt As AcGe.Point3d) As Integer
        ' BinarySearch only works if the list is sorted by this same XY order, which Audit does.
        ' Any negative result means not found.
        If _DatMod Then
            Audit()
        End If
        Return _DatLst.BinarySearch(FndPnt, New Compare3dByXY())
    End Function

    Public Sub New()
        _DatLst = New List(Of AcGe.Point3d)
    End Sub
    ''' <summary>
    ''' Initialize an instance of this class to unsorted azzsigned to values
    ''' </summary>
    ''' <param name="PntLst">List to initialize with</param>
    Public Sub New(ByVal PntLst As List(Of AcGe.Point3d))
        _DatLst = New List(Of AcGe.Point3d)
        _DatLst.AddRange(PntLst.ToArray)
        _DatMod = True
    End Sub
    ''' <summary>
    ''' Get the list of Point3d values
    ''' </summary>
    Public ReadOnly Property Points() As List(Of AcGe.Point3d)
        Get
            If _DatMod Then
                Audit()
            End If
            ' This is the live internal list, so changes made through it do not set _DatMod and
            ' are not audited.
            Return _DatLst
        End Get


    End Property

    Protected Overridable Overloads Sub Dispose(ByVal Disposing As Boolean)
        If _Disposed Then
            Return
        End If
        If Disposing Then
            _DatLst.Clear()
            _DatLst = Nothing
        End If
        _Disposed = True
    End Sub
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
''' <summary>
''' Compare classes for Pnt3d in XY by the IComparer interface.
''' </summary>
Public Class Compare3dByXY
    Implements IComparer(Of AcGe.Point3d)

    Public Function Compare(ByVal PntOne As AcGe.Point3d, ByVal PntTwo As AcGe.Point3d) As Integer Implements System.Collections.Generic.IComparer(Of AcGe.Point3d).Compare
        ' Z is ignored. Points with equal X and Y compare equal whatever their Z. The order is by
        ' X, then Y: (1,5) comes before (2,0), and (1,2) before (1,3).
        If PntOne.X.Equals(PntTwo.X) AndAlso PntOne.Y.Equals(PntTwo.Y) Then
            Return 0
        End If
        If PntOne.X.Equals(PntTwo.X) AndAlso PntOne.Y < PntTwo.Y Then
            Return -1
        End If
        If PntOne.X < PntTwo.X Then
            Return -1
        End If
        Return 1
    End Function
End Class
