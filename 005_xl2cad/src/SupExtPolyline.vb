' Reads, cleans up and builds Teigha Polyline entities. Some helpers only copy vertex data into
' lists. Others edit vertices in place, and where several vertices go they are removed from the
' highest index down so that the lower indices stay valid. Reverse works on a clone and goes
' through SetOrigin, which uses IndexOf, to put the old start point back at vertex 0. The
' remaining functions convert a Polyline3d, find a closing point for an open outline, and build
' wide-band outlines from four corner points.
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Module SupExtPolyline

#Region "Internal"

	'*****************************************************************************
	Public Sub Audit(ByRef PlnObj As Polyline)
		' An open polyline whose last vertex lies within 0.05 of its first, after
		' SupGenDouble.RoundTo(..., 2) is applied to the distance, loses that last vertex and is
		' marked Closed, so the closing segment replaces the near-duplicate point. A gap of 0.01
		' closes it and a gap of 0.2 does not. Closed polylines are left alone, and the entity is
		' upgraded to write only when a change is made.
		Dim SrtPnt, EndPnt As Point3d
		Dim PlnObD As Double

		If PlnObj.Closed Then Exit Sub
		SrtPnt = PlnObj.GetPoint3dAt(0)
		EndPnt = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 1)
		PlnObD = SupGenDouble.RoundTo(
				SupExtPoint3d.DistanceTo(SrtPnt, EndPnt, False), 2)
		If PlnObD < 0.05 Then
			If Not PlnObj.IsWriteEnabled Then PlnObj.UpgradeOpen()
			PlnObj.RemoveVertexAt(PlnObj.NumberOfVertices - 1)
			PlnObj.Closed = True
		End If
	End Sub

	'*****************************************************************************
	Public Function Clockwise(PlnObj As Polyline) As Boolean
		Dim PntLst As List(Of Point3d)

		' Only vertex positions are passed on, so arc bulges play no part in the result of
		' SupExtPoint3d.Clockwise.
		PntLst = New List(Of Point3d)
		For VerIdx As Integer = 0 To PlnObj.NumberOfVertices - 1
			PntLst.Add(PlnObj.GetPoint3dAt(VerIdx))
		Next
		Return SupExtPoint3d.Clockwise(PntLst)
	End Function

	'*****************************************************************************
	Public Function EndPoints(PlnObj As Polyline) As List(Of Point3d)
		Dim PntLst As List(Of Point3d)

		' Returns every vertex position in order, not just the first and last, with bulges
		' dropped.
		PntLst = New List(Of Point3d)
		For VerIdx As Integer = 0 To PlnObj.NumberOfVertices - 1
			PntLst.Add(PlnObj.GetPoint3dAt(VerIdx))
		Next
		Return PntLst
	End Function

	'*****************************************************************************
	Public Sub GetData(PlnObj As Polyline,
						 ByRef PntLst As List(Of Point3d),
						 ByRef BulLst As List(Of Double))

		' Both ByRef lists are replaced by new lists, so lists the caller passed in are left
		' untouched. Entry i of BulLst is the bulge of the segment that starts at vertex i.
		PntLst = New List(Of Point3d)
		BulLst = New List(Of Double)
		For VerIdx As Integer = 0 To PlnObj.NumberOfVertices - 1
			PntLst.Add(PlnObj.GetPoint3dAt(VerIdx))
			BulLst.Add(PlnObj.GetBulgeAt(VerIdx))
		Next
	End Sub

	'*****************************************************************************
	Public Function IndexOf(PlnObj As Polyline,
							ChkPnt As Point3d,
							Optional TolVal As Double = Double.MaxValue) As Integer
		Dim OKu, VerIdx As Integer
		Dim VerPnt, ChkPnD As Point2d
		Dim VerPnD, ThiDis As Double

		' Returns the index of the vertex nearest ChkPnt in 2D, or -1 when no vertex is within
		' TolVal or there are no vertices. The strict less-than keeps the lowest index on a tie.
		' For vertices (0,0), (10,0), (10,10) and ChkPnt (9,1) the distances are about 9.06, 1.41
		' and 9.06, so the result is 1 with TolVal 2 and -1 with TolVal 1.
		OKu = -1
		ChkPnD = SupExtPoint3d.To2D(ChkPnt)
		VerPnD = Double.MaxValue
		For VerIdx = 0 To PlnObj.NumberOfVertices - 1
			VerPnt = PlnObj.GetPoint2dAt(VerIdx)
			ThiDis = ChkPnD.GetDistanceTo(VerPnt)
			If ThiDis <= TolVal AndAlso ThiDis < VerPnD Then
				OKu = VerIdx
				VerPnD = ThiDis
			End If
		Next

		Return OKu
	End Function

	'*****************************************************************************
	Public Sub RemoveInline(PlnObj As Polyline)
		Dim InlLst As List(Of Integer)

		' Any bulge stops the whole method, because the straight-line angle test does not describe
		' arc segments. The polyline is not upgraded here, so the caller must pass it already open
		' for write.
		If PlnObj.HasBulges() Then Exit Sub

		'In-line at start.
		InlLst = New List(Of Integer)
		' Vertex 0 and the last vertex are tested only on a closed polyline, using the wrap-around
		' neighbour, so on an open one the two ends are kept. A vertex counts as in-line when
		' SupGenMath.Angle3P at it is within 0.01 of 180.
		If PlnObj.Closed Then
			Dim Nxt, Loc, Prv As Point3d
			Dim LocAng As Double

			Prv = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 1)
			Loc = PlnObj.GetPoint3dAt(0)
			Nxt = PlnObj.GetPoint3dAt(1)
			LocAng = SupGenMath.Angle3P(Loc, Prv, Nxt, True)
			If SupGenDouble.FuzzEqual(LocAng, 180, 0.01) Then InlLst.Add(0)
		End If

		'In-line for rest.
		For VerIdx As Integer = 1 To PlnObj.NumberOfVertices - 2
			Dim Nxt, Loc, Prv As Point3d
			Dim LocAng As Double

			Prv = PlnObj.GetPoint3dAt(VerIdx - 1)
			Loc = PlnObj.GetPoint3dAt(VerIdx - 0)
			Nxt = PlnObj.GetPoint3dAt(VerIdx + 1)
			LocAng = SupGenMath.Angle3P(Loc, Prv, Nxt, True)
			If SupGenDouble.FuzzEqual(LocAng, 180, 0.01) Then InlLst.Add(VerIdx)
		Next

		'In-line at end.
		If PlnObj.Closed Then
			Dim Nxt, Loc, Prv As Point3d
			Dim LocAng As Double

			Prv = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 2)
			Loc = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 1)
			Nxt = PlnObj.GetPoint3dAt(0)
			LocAng = SupGenMath.Angle3P(Loc, Prv, Nxt, True)
			If SupGenDouble.FuzzEqual(LocAng, 180, 0.01) Then InlLst.Add(PlnObj.NumberOfVertices - 1)
		End If

		'Remove the in-line vertices.
		InlLst.Reverse()
		' InlLst was built in ascending order (0 first, the last index last). Reversing it removes
		' from the end first, so the indices still waiting stay valid: {0, 3, 5} removes 5, then
		' 3, then 0.
		For Each InlIdx As Integer In InlLst
			PlnObj.RemoveVertexAt(InlIdx)
		Next
	End Sub

	'*****************************************************************************
	Public Sub Reverse(ByRef PlnObj As Polyline)
		Dim OrgPnt As Point3d

		OrgPnt = PlnObj.StartPoint
		' The work is done on a clone, and ByRef hands the clone back to the caller, so the
		' original entity is not changed. On a closed polyline, after ReverseCurve the old
		' start point is the last vertex, and SetOrigin makes it vertex 0 again.
		PlnObj = PlnObj.Clone
		PlnObj.ReverseCurve()
		If PlnObj.Closed Then SetOrigin(PlnObj, OrgPnt)
	End Sub

	'*****************************************************************************
	Public Sub SetOrigin(ByRef PlnObj As Polyline,
						 NewOrg As Point3d)
		Dim OrgIdx As Integer
		Dim VerBul As List(Of Double)

		' With Double.MaxValue as the tolerance, IndexOf returns the nearest vertex whenever the
		' polyline has any, so NewOrg does not have to match a vertex exactly.
		OrgIdx = IndexOf(PlnObj, NewOrg, Double.MaxValue)

		Dim PltPnt As List(Of Point2d)
		' The point, bulge and both widths of every vertex are read into lists before any write,
		' because writing vertex i in place would overwrite data still to be read. The bulge and
		' widths travel with their vertex, so each segment keeps its arc and taper. With 4
		' vertices and OrgIdx 2 the new order is 2, 3, 0, 1.
		PltPnt = New List(Of Point2d)(PlnObj.NumberOfVertices)
		VerBul = New List(Of Double)(PlnObj.NumberOfVertices)
		Dim SrtWid As New List(Of Double)(PlnObj.NumberOfVertices)
		Dim EndWid As New List(Of Double)(PlnObj.NumberOfVertices)

		'Push to new list in correct order.
		For VerIdx As Integer = OrgIdx To PlnObj.NumberOfVertices - 1
			PltPnt.Add(PlnObj.GetPoint2dAt(VerIdx))
			VerBul.Add(PlnObj.GetBulgeAt(VerIdx))
			SrtWid.Add(PlnObj.GetStartWidthAt(VerIdx))
			EndWid.Add(PlnObj.GetEndWidthAt(VerIdx))
		Next
		For VerIdx As Integer = 0 To OrgIdx - 1
			PltPnt.Add(PlnObj.GetPoint2dAt(VerIdx))
			VerBul.Add(PlnObj.GetBulgeAt(VerIdx))
			SrtWid.Add(PlnObj.GetStartWidthAt(VerIdx))
			EndWid.Add(PlnObj.GetEndWidthAt(VerIdx))
		Next

		'Update polygon.
		If Not PlnObj.IsWriteEnabled Then PlnObj.UpgradeOpen()
		' The vertex count is unchanged, so the rotated data is written back over the same
		' indices. On a closed polyline the outline stays the same and only the start vertex
		' moves.
		For VerIdx As Integer = 0 To PlnObj.NumberOfVertices - 1
			PlnObj.SetPointAt(VerIdx, PltPnt.Item(VerIdx))
			PlnObj.SetBulgeAt(VerIdx, VerBul.Item(VerIdx))
			PlnObj.SetStartWidthAt(VerIdx, SrtWid.Item(VerIdx))
			PlnObj.SetEndWidthAt(VerIdx, EndWid.Item(VerIdx))
		Next
	End Sub

	'*****************************************************************************
	Public Sub Weed(ByRef PlnObj As Polyline,
					DefAng As Double,
					MinDis As Double,
					MaxDis As Double)
		Dim VerLst, RemLst As List(Of Integer)
		Dim PrvAzi, NxtDis, NxtAzi As Double
		Dim VerBeg, VerNxt, VerIdx As Integer
		Dim Prv, Nxt As Point3d

		'Find existing vertices.
		VerLst = New List(Of Integer)
		' PrvAzi starts at 0, so the first segment's turn is measured from azimuth 0 rather than
		' from a previous segment.
		PrvAzi = 0
		' A closed polyline also tests its closing segment, with VerNxt wrapping from the last
		' vertex to 0. An open one stops at the start vertex of its last segment.
		For VerBeg = 0 To PlnObj.NumberOfVertices - If(PlnObj.Closed, 1, 2)
			VerNxt = IIf(VerBeg < PlnObj.NumberOfVertices - 1, VerBeg + 1, 0)
			Prv = PlnObj.GetPoint3dAt(VerBeg)
			Nxt = PlnObj.GetPoint3dAt(VerNxt)
			' The turn is taken the shorter way round the circle. From 350 to 10 the raw
			' difference of 340 gives min(340, 20) = 20.
			NxtAzi = SupGenMath.Azimuth(Prv, Nxt)
			NxtDis = SupGenMath.Distance(Prv, Nxt, False)
			' A segment's start vertex is kept if the turn from the last kept direction is at
			' least DefAng and the segment is at least MinDis long. On a smaller turn it is
			' kept only if the segment is at least MaxDis long. Every other vertex, except the
			' end vertex of an open polyline, is removed.
			If Math.Min(Math.Abs(NxtAzi - PrvAzi) Mod 360, 360 - Math.Abs(NxtAzi - PrvAzi) Mod 360) >= DefAng Then
				If NxtDis >= MinDis Then
					VerLst.Add(VerBeg)
					PrvAzi = NxtAzi
				End If
			Else
				If NxtDis >= MaxDis Then
					VerLst.Add(VerBeg)
					PrvAzi = NxtAzi
				End If
			End If
		Next
		' The end vertex of an open polyline is kept whatever its segments are, since the loop
		' never visits it as a segment start.
		If Not PlnObj.Closed Then VerLst.Add(PlnObj.NumberOfVertices - 1)

		'Find vertices for removal.
		RemLst = New List(Of Integer)
		' Unkept indices are collected in ascending order and then removed highest first, so
		' earlier indices stay valid during removal. No UpgradeOpen is made here, so the polyline
		' must already be writable.
		For VerIdx = 0 To PlnObj.NumberOfVertices - 1
			If VerLst.Contains(VerIdx) Then Continue For
			RemLst.Add(VerIdx)
		Next

		'Remove selected vertices.
		RemLst.Reverse()
		For Each RemIdx As Integer In RemLst
			PlnObj.RemoveVertexAt(RemIdx)
		Next
	End Sub

	'*****************************************************************************
	Public Function NumberOfVertices(PlnObj As Polyline3d) As Integer
		Dim CntVal As Integer
		Dim VerObj As PolylineVertex3d
		Dim VerID As ObjectId

		' Counts by walking the vertex ObjectIds of the 3D polyline and opening each for read, so
		' a transaction must be active and the polyline must be in a database.
		CntVal = 0
		For Each VerID In PlnObj
			VerObj = VerID.GetObject(OpenMode.ForRead)
			CntVal += 1
		Next

		Return CntVal
	End Function

	'*****************************************************************************
	Public Function ToPolyline(PlnObj As Polyline3d) As Polyline
		Dim PlnOut As Polyline
		Dim VerObj As PolylineVertex3d
		Dim VerID As ObjectId
		Dim VerCol As List(Of Point3d)
		Dim VerIdx As Integer

		' Builds a new Polyline that takes common entity properties from the source through
		' SetPropertiesFrom. Every vertex gets zero bulge and width, 3D positions are reduced to
		' 2D, and Elevation is left at its default.
		PlnOut = New Polyline
		PlnOut.SetPropertiesFrom(PlnObj)
		If PlnObj.Database IsNot Nothing Then
			' A database-resident polyline is read through its vertex ObjectIds, which needs an
			' active transaction.
			VerIdx = 0
			For Each VerID In PlnObj
				VerObj = VerID.GetObject(OpenMode.ForRead)
				PlnOut.AddVertexAt(VerIdx,
								   SupExtPoint3d.To2D(VerObj.Position),
								   0, 0, 0)
				VerIdx += 1
			Next
			PlnOut.Closed = PlnObj.Closed
		Else
			' Without a database the vertex objects cannot be opened, so points are sampled at
			' each whole parameter from 0 to EndParam. The list then goes through
			' SupExtPoint3d.Closed with a 1e-8 tolerance before the vertices are added.
			VerCol = New List(Of Point3d)
			For VerPrm As Double = 0 To PlnObj.EndParam
				VerCol.Add(PlnObj.GetPointAtParameter(VerPrm))
			Next
			VerCol = SupExtPoint3d.Closed(VerCol, False, 0.00000001)
			For VerIdx = 0 To VerCol.Count - 1
				PlnOut.AddVertexAt(VerIdx,
								   SupExtPoint3d.To2D(VerCol(VerIdx)),
								   0, 0, 0)
			Next
			PlnOut.Closed = PlnObj.Closed
		End If

		Return PlnOut
	End Function

	'*****************************************************************************
	Public Function PolyBldgClose(ByRef PrcDat As List(Of Point3d)) As Point3d
		Dim IntPnt As Point3d

		' With two or fewer points the result is a new Point3d at the origin.
		IntPnt = New Point3d
		If PrcDat.Count > 2 Then
			Dim OrgPnt As Point3d = PrcDat(0)
			Dim OrgNxt As Point3d = PrcDat(1)
			Dim EndPnt As Point3d = PrcDat(PrcDat.Count - 1)
			Dim EndPrv As Point3d = PrcDat(PrcDat.Count - 2)
			Dim OrgLft, OrgRgt, EndLft, EndRgt As Point3d
			Dim OrgAzi, EndAzi, ClsAzi, ClsDis, IntAzi, IntDis As Double

			' At the first point a line is built perpendicular to the first segment, and at the
			' last point one perpendicular to the last segment, each in both directions (azimuth +
			' 90 and + 270). Each line reaches 100 times the gap between the two ends so that they
			' can meet. The four left/right pairings are tried in turn until
			' SupGenMath.PntIntDirDir returns 1.
			OrgAzi = SupGenMath.Azimuth(OrgPnt, OrgNxt)
			EndAzi = SupGenMath.Azimuth(EndPnt, EndPrv)
			Dim ExtDis As Double = SupGenMath.Distance(OrgPnt, EndPnt, False) * 100
			OrgLft = SupGenMath.PntPolar(OrgPnt, OrgAzi + 90, ExtDis, Double.MinValue)
			OrgRgt = SupGenMath.PntPolar(OrgPnt, OrgAzi + 270, ExtDis, Double.MinValue)
			EndLft = SupGenMath.PntPolar(EndPnt, EndAzi + 90, ExtDis, Double.MinValue)
			EndRgt = SupGenMath.PntPolar(EndPnt, EndAzi + 270, ExtDis, Double.MinValue)

			'No intersection found.
			If SupGenMath.PntIntDirDir(OrgPnt, OrgLft, EndPnt, EndLft, IntPnt) <> 1 AndAlso
			   SupGenMath.PntIntDirDir(OrgPnt, OrgRgt, EndPnt, EndLft, IntPnt) <> 1 AndAlso
			   SupGenMath.PntIntDirDir(OrgPnt, OrgLft, EndPnt, EndRgt, IntPnt) <> 1 AndAlso
			   SupGenMath.PntIntDirDir(OrgPnt, OrgRgt, EndPnt, EndRgt, IntPnt) <> 1 Then
				' Exit Function returns the function's own unassigned result, the default Point3d
				' at the origin, and not whatever IntPnt holds.
				Exit Function
			End If

			ClsAzi = SupGenMath.Azimuth(EndPnt, OrgPnt)
			ClsDis = SupGenMath.Distance(EndPnt, OrgPnt, False)
			IntAzi = SupGenMath.Azimuth(EndPnt, IntPnt)
			IntDis = SupGenMath.Distance(EndPnt, IntPnt, False)
			' CInt rounds the azimuth difference, so a difference of 1.4 gives 1 and fails the
			' test, while 1.6 gives 2 and passes. Only then is SupExtPoint3d.IsFlat consulted, and
			' if it also passes, IntPnt is handed to SetElevAbsolute with the Z of the first
			' point.
			If CInt(Math.Abs(ClsAzi - IntAzi)) > 1 AndAlso SupExtPoint3d.IsFlat(PrcDat, -1) Then
				SupExtPoint3d.SetElevAbsolute(IntPnt, PrcDat(0).Z)
			End If
		End If

		Return IntPnt
	End Function

	'*****************************************************************************
	Public Function PolyShadowRnd(PntLst As List(Of Point3d),
								  PlnWid As Double,
								  FilRad As Double) As Polyline
		Dim BulVal As Double
		Dim Pnt01, Pnt03, Pnt32, Pnt30, CnrThr, Pnt10, Pnt12, Pnt21, Pnt23 As Point3d
		Dim PlnOut As New Polyline(8)

		' PntLst must hold at least four points, used in order as corners 0 to 3 of a
		' quadrilateral. Each corner gets two points FilRad along its two edges, so FilRad should
		' stay below half the shortest edge or those points cross.
		Pnt01 = SupGenMath.PntPolar(PntLst(0), SupGenMath.Azimuth(PntLst(0), PntLst(1)), FilRad, Double.MinValue)
		Pnt03 = SupGenMath.PntPolar(PntLst(0), SupGenMath.Azimuth(PntLst(0), PntLst(3)), FilRad, Double.MinValue)
		Pnt10 = SupGenMath.PntPolar(PntLst(1), SupGenMath.Azimuth(PntLst(1), PntLst(0)), FilRad, Double.MinValue)
		Pnt12 = SupGenMath.PntPolar(PntLst(1), SupGenMath.Azimuth(PntLst(1), PntLst(2)), FilRad, Double.MinValue)
		Pnt21 = SupGenMath.PntPolar(PntLst(2), SupGenMath.Azimuth(PntLst(2), PntLst(1)), FilRad, Double.MinValue)
		Pnt23 = SupGenMath.PntPolar(PntLst(2), SupGenMath.Azimuth(PntLst(2), PntLst(3)), FilRad, Double.MinValue)
		Pnt32 = SupGenMath.PntPolar(PntLst(3), SupGenMath.Azimuth(PntLst(3), PntLst(2)), FilRad, Double.MinValue)
		Pnt30 = SupGenMath.PntPolar(PntLst(3), SupGenMath.Azimuth(PntLst(3), PntLst(0)), FilRad, Double.MinValue)
		CnrThr = PntLst(3)
		BulVal = -0.41421356

		' Vertices alternate between a straight edge segment and a corner arc, and all four arcs
		' share BulVal. Width is zero from corner 0 through corner 1 to corner 2, tapers from 0 to
		' PlnWid on the arc at corner 2, stays PlnWid along edge 2-3, around corner 3 and along
		' edge 3-0, and tapers back to 0 on the arc at corner 0.
		PlnOut.AddVertexAt(0, SupExtPoint3d.To2D(Pnt01), 0, 0, 0)
		PlnOut.AddVertexAt(1, SupExtPoint3d.To2D(Pnt10), BulVal, 0, 0)
		PlnOut.AddVertexAt(2, SupExtPoint3d.To2D(Pnt12), 0, 0, 0)
		PlnOut.AddVertexAt(3, SupExtPoint3d.To2D(Pnt21), BulVal, 0, PlnWid)
		PlnOut.AddVertexAt(4, SupExtPoint3d.To2D(Pnt23), 0, PlnWid, PlnWid)
		PlnOut.AddVertexAt(5, SupExtPoint3d.To2D(Pnt32), BulVal, PlnWid, PlnWid)
		PlnOut.AddVertexAt(6, SupExtPoint3d.To2D(Pnt30), 0, PlnWid, PlnWid)
		PlnOut.AddVertexAt(7, SupExtPoint3d.To2D(Pnt03), BulVal, PlnWid, 0)
		PlnOut.Closed = True

		Return PlnOut
	End Function

	'*****************************************************************************
	Public Function PolyShadowSqr(PntLst As List(Of Point3d),
								  PlnWid As Double) As Polyline
		Dim Pnt01, Pnt03, CnrThr, CnrOne, Pnt21, Pnt23 As Point3d
		Dim PlnOut As New Polyline(6)

		' Needs four corner points as PolyShadowRnd does, but cuts corners 0 and 2 straight across
		' instead of rounding them. Each cut runs from half PlnWid along the edge toward corner 1
		' to PlnWid along the edge toward corner 3.
		Pnt01 = SupGenMath.PntPolar(PntLst(0), SupGenMath.Azimuth(PntLst(0), PntLst(1)), PlnWid * 0.5, Double.MinValue)
		Pnt03 = SupGenMath.PntPolar(PntLst(0), SupGenMath.Azimuth(PntLst(0), PntLst(3)), PlnWid, Double.MinValue)
		CnrOne = PntLst(1)
		Pnt21 = SupGenMath.PntPolar(PntLst(2), SupGenMath.Azimuth(PntLst(2), PntLst(1)), PlnWid * 0.5, Double.MinValue)
		Pnt23 = SupGenMath.PntPolar(PntLst(2), SupGenMath.Azimuth(PntLst(2), PntLst(3)), PlnWid, Double.MinValue)
		CnrThr = PntLst(3)

		' Corners 1 and 3 stay sharp. Width is zero on edges 0-1 and 1-2, tapers from 0 to PlnWid
		' across the cut at corner 2, stays PlnWid along edges 2-3 and 3-0, and tapers back to 0
		' across the cut at corner 0.
		PlnOut.AddVertexAt(0, SupExtPoint3d.To2D(Pnt01), 0, 0, 0)
		PlnOut.AddVertexAt(1, SupExtPoint3d.To2D(CnrOne), 0, 0, 0)
		PlnOut.AddVertexAt(2, SupExtPoint3d.To2D(Pnt21), 0, 0, PlnWid)
		PlnOut.AddVertexAt(3, SupExtPoint3d.To2D(Pnt23), 0, PlnWid, PlnWid)
		PlnOut.AddVertexAt(4, SupExtPoint3d.To2D(CnrThr), 0, PlnWid, PlnWid)
		PlnOut.AddVertexAt(5, SupExtPoint3d.To2D(Pnt03), 0, PlnWid, 0)
		PlnOut.Closed = True

		Return PlnOut
	End Function

#End Region

End Module
