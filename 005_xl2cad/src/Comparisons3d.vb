' Keeps a list of 3D points that is sorted and de-duplicated only when needed. Add, AddList and
' the list constructor just append and set _DatMod. Points, Extents and IndexOf call Audit first
' whenever _DatMod is set. Audit sorts with SupExtPoint3d.Point3dByXY and keeps one point from
' each run that SupExtPoint3d.CompareTo reports as equal. IndexOf then binary-searches with
' Compare3dByXY, which orders by X and then Y and ignores Z, so it relies on the Audit order
' agreeing with that comparer.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

''' <summary>
''' Points can be added in any order and with repeats. The list is sorted and de-duplicated only
''' when Points, Extents or IndexOf is next used after a change.
''' </summary>
Public Class SortedPointList
	Implements System.IDisposable

#Region "Internal"

	'*****************************************************************************
	Public Sub Add(AddPnt As Point3d)
		_DatLst.Add(AddPnt)
		_DatMod = True
	End Sub

	'*****************************************************************************
	Public Sub AddList(AddLst As List(Of Point3d))
		_DatLst.AddRange(AddLst.ToArray)
		_DatMod = True
	End Sub

	'*****************************************************************************
	Public Sub Audit()
		' Because the list is sorted first, equal points sit next to each other. Each point is
		' therefore compared only with the last one kept, and LasPnt starts at
		' SupExtPoint3d.PointMinimum.
		Dim ThiPnt, LasPnt As Point3d
		Dim SrtLst As List(Of Point3d)

		_DatLst.Sort(AddressOf SupExtPoint3d.Point3dByXY)
		SrtLst = New List(Of Point3d)
		LasPnt = SupExtPoint3d.PointMinimum
		For Each ThiPnt In _DatLst
			If SupExtPoint3d.CompareTo(ThiPnt, LasPnt) <> 0 Then
				SrtLst.Add(ThiPnt)
				LasPnt = ThiPnt
			End If
		Next
		' The kept points are copied back into the same list object, so a list handed out earlier
		' by Points sees the new contents.
		_DatLst.Clear()
		_DatLst.AddRange(SrtLst)
		SrtLst.Clear()
		_DatMod = False
	End Sub

#End Region

#Region "Properties"

	'*****************************************************************************
	Public ReadOnly Property Extents As Extents3d
		Get
			If _DatMod Then
				Audit()
			End If
			Return SupExtPoint3d.Extents(_DatLst)
		End Get
	End Property

	'*****************************************************************************
	Public Function IndexOf(FndPnt As Point3d) As Integer
		Dim CmpObj As New Compare3dByXY()

		' Pending additions are sorted in first, as for Points and Extents. A negative result
		' means the point was not found.
		If _DatMod Then
			Audit()
		End If
		Return _DatLst.BinarySearch(FndPnt, CmpObj)
	End Function

	'*****************************************************************************
	Public Sub New()
		_DatLst = New List(Of Point3d)
	End Sub

	'*****************************************************************************
	Public Sub New(PntLst As List(Of Point3d))
		_DatLst = New List(Of Point3d)
		_DatLst.AddRange(PntLst.ToArray)
		_DatMod = True
	End Sub

	'*****************************************************************************
	Public ReadOnly Property Points As List(Of Point3d)
		Get
			If _DatMod Then
				Audit()
			End If
			' The internal list itself is returned. Edits made through it do not set _DatMod, so
			' they are not sorted in until a later Add or AddList.
			Return _DatLst
		End Get
	End Property

#End Region

#Region "IDisposable Support"

	'*****************************************************************************
	Protected Overridable Overloads Sub Dispose(Disposing As Boolean)
		' After Dispose the list field is Nothing, so any further Add or property use throws.
		If Not _Disposed Then
			If Disposing Then
				_DatLst.Clear()
				_DatLst = Nothing
			End If
		End If
		_Disposed = True
	End Sub

	'*****************************************************************************
	Public Overloads Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region

#Region "Dependencies"

	Private _DatLst As List(Of Point3d) = New List(Of Point3d)
	Private _DatMod As Boolean = False
	Private _Disposed As Boolean = False

#End Region

End Class

'*****************************************************************************
Public Class Compare3dByXY
	Implements IComparer(Of Point3d)

	'*****************************************************************************
	Public Function Compare(PntOne As Point3d,
							PntTwo As Point3d) As Integer Implements IComparer(Of Point3d).Compare

		' Coordinates are compared exactly with Equals, with no tolerance, and Z is never read.
		' (1,5,0) against (1,7,9) gives -1 on Y, (2,0,0) against (1,9,0) gives 1 on X, and (1,1,0)
		' against (1,1,5) gives 0.
		If PntOne.X.Equals(PntTwo.X) Then
			If PntOne.Y.Equals(PntTwo.Y) Then Return 0
		End If
		If PntOne.X.Equals(PntTwo.X) AndAlso PntOne.Y < PntTwo.Y _
			Then Return -1
		If PntOne.X < PntTwo.X Then Return -1
		Return 1
	End Function

End Class
