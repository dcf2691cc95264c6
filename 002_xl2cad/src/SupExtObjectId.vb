' Extension methods for AutoCAD ObjectIds, handles and id lists, in three groups: conversions
' between an ObjectId, its handle as hex text or a number, and the numeric text of the id itself;
' a paired GetPoints and SetPoints that read an entity's defining points into a list and write an
' edited list back; and list helpers that dedupe ids, convert between lists, arrays and
' ObjectIdCollection, and chain Line and Arc entities into one Polyline. GetPoints and SetPoints
' share one index layout per entity class, so a list read by the first, transformed point by
' point, and handed to the second puts each point back in the same role. ObjHnd2ID looks handles
' up in the active document's database, so it needs an open drawing.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Module SupExtObjectId

    <System.Runtime.CompilerServices.Extension()> _
    Public Function AsString(ByVal PrcOid As ObjectId) As String
        ' ObjectId.ToString wraps the id's number in parentheses, so stripping both leaves bare
        ' digits, which ToInteger converts to a number.
        Return PrcOid.ToString().Replace("(", "").Replace(")", "")
    End Function
    ''' <summary>
    ''' convert an object 'handle' string to a decimal value
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ObjHnd2Dec(ByVal HndStr As String) As Long
        ' The hex text is parsed as an Integer and then widened to Long, so a handle string beyond
        ' the 32-bit range throws an OverflowException instead of filling the Long; for example
        ' "FF" gives 255 and "1A3" gives 419.
        Return Integer.Parse(HndStr, Globalization.NumberStyles.HexNumber)
    End Function
    ''' <summary>
    ''' convert an object 'handleDecimal' to a string
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ObjHnd2Str(ByVal HndDec As Long) As String
        ' Format "X" writes uppercase hex with no prefix or padding, the inverse of ObjHnd2Dec, so
        ' 255 gives "FF".
        Return HndDec.ToString("X")
    End Function
    ''' <summary>
    ''' convert an ObjId to an object 'handleString'
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function HandleString(ByVal PrcOid As ObjectId) As String
        ' Uses the same uppercase hex format as ObjHnd2Str, so the text can be fed back through
        ' ObjHnd2Dec.
        Return PrcOid.Handle.Value.ToString("X")

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToArray(ByVal PrcOid As ObjectId) As ObjectId()
        ' Wraps a single id so it can be passed to APIs that take an array.
        Return New ObjectId() {PrcOid}
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToCollection(ByVal PrcOid As ObjectId) As ObjectIdCollection
        ' Builds the collection from a one-element array, giving a collection holding just this
        ' id.
        Return New ObjectIdCollection(New ObjectId() {PrcOid})
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToList(ByVal PrcOid As ObjectId) As List(Of ObjectId)
        ' Gives a one-element List that callers can extend with CheckAdd or turn into a Polyline
        ' with ToPolyline.
        Return New List(Of ObjectId)(New ObjectId() {PrcOid})
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToInteger(ByVal PrcOid As ObjectId) As Integer
        ' Relies on AsString yielding bare digits; CInt then throws if the number does not fit in
        ' an Integer.
        Return CInt(AsString(PrcOid))
    End Function

    ''' <summary>
    ''' convert a handle value to the integer value of its objId
    ''' </summary>
    ''' <param name="HndVal"></param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ObjHnd2ID(ByVal HndVal As Long) As Long

        ' Needs an active document; the handle is resolved only against that drawing's database.
        Dim MyDbs As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim Hnd As New Handle(HndVal)
        ' The False argument asks for lookup only, with no new id created for a handle that is not
        ' found.
        Dim MyOid As ObjectId = MyDbs.GetObjectId(False, Hnd, 0)

        ' Same parenthesis stripping as AsString, but converted to Long so values past the Integer
        ' range still fit.
        Return CLng(MyOid.ToString().Replace("(", "").Replace(")", ""))
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ObjMix2Oid(ByVal ChkObj As Object) As ObjectId
        ' Never assigned, so any input that matches none of the branches returns the default, null
        ' ObjectId.
        Dim rtnOid As ObjectId
        If TypeOf ChkObj Is Handle Then

            ' A Handle is resolved to an id through the database returned by ActDbs.
            Return ActDbs().GetObjectId(False, CType(ChkObj, Handle), 0)
        ElseIf TypeOf ChkObj Is Integer Then
            ' An Integer is taken as the id's raw number and wrapped in an IntPtr, so it is
            ' meaningful only while that id exists in this session.
            Return New ObjectId(New IntPtr(CInt(ChkObj)))
        ElseIf TypeOf ChkObj Is String Then
            ' Text is read as a hex handle after removing apostrophes, so "'1A3" and "1A3" both
            ' resolve to handle 419; the parse goes through Integer, so handles past the 32-bit
            ' range throw.
            Dim HndDec As Long = Integer.Parse(ChkObj.ToString().Replace("'", ""), Globalization.NumberStyles.HexNumber)

            Return ActDbs().GetObjectId(False, New Handle(HndDec), 0)
        End If
        Return rtnOid
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetPoints(ByVal ChkOid As ObjectId) As List(Of Point3d)

        ' Stays empty for any class without a branch and for the classes whose branch adds
        ' nothing, so callers must handle a zero-length result.
        Dim rtnLst As New List(Of Point3d)

        ' The switch is on the runtime class name, not the .NET type, so each branch opens the id
        ' for read and casts it to the matching wrapper; the order points are added in is the
        ' layout SetPoints expects.
        Select Case ChkOid.ObjectClass.Name
            Case "AcDbArc"
                Using objArc As Arc = ChkOid.GetObject(OpenMode.ForRead)
                    ' Index 0 is the centre and indexes 1 and 2 the ends, from which SetPoints
                    ' rebuilds both angles and the radius.
                    rtnLst.Add(objArc.Center)
                    rtnLst.Add(objArc.StartPoint)
                    rtnLst.Add(objArc.EndPoint)
                End Using
            Case "AcDbBlockReference"
                Using objBlkRef As BlockReference = ChkOid.GetObject(OpenMode.ForRead)
                    rtnLst.Add(objBlkRef.Position)
                End Using
            Case "AcDbCircle"
                Using objCir As Circle = ChkOid.GetObject(OpenMode.ForRead)
                    rtnLst.Add(objCir.Center)
                    ' The second point is derived from the centre and radius by
                    ' SupGenMath.PntPolar; SetPoints reads the radius back as its distance from
                    ' the centre, so scaling the list scales the circle.
                    rtnLst.Add(SupGenMath.PntPolar(objCir.Center, 45, objCir.Radius, Double.MinValue))
                End Using
            ' No points are collected for ellipses, and SetPoints also leaves them alone.
            Case "AcDbEllipse"
            Case "AcDbFace"
                Using objFace As Face = ChkOid.GetObject(OpenMode.ForRead)
                    For i As Integer = 0 To 3
                        rtnLst.Add(objFace.GetVertexAt(i))
                    Next
                End Using
            Case "AcDbMLeader"
                Using objMLead As MLeader = ChkOid.GetObject(OpenMode.ForRead)
                    If objMLead.LeaderLineCount > 0 Then
                        ' Only the first vertex of leader 0 is taken, and only when a leader line
                        ' exists; SetPoints writes it back with SetFirstVertex.
                        rtnLst.Add(objMLead.GetVertex(0, 0))
                    End If
                End Using
            Case "AcDbMline"
                Using objMline As Mline = ChkOid.GetObject(OpenMode.ForRead)
                    For i As Integer = 0 To objMline.NumberOfVertices - 1
                        rtnLst.Add(objMline.VertexAt(i))
                    Next
                End Using
            Case "AcDbMText"
                Using objText As MText = ChkOid.GetObject(OpenMode.ForRead)
                    rtnLst.Add(objText.Location)
                End Using
            Case "AcDbLine"
                Using objLine As Line = ChkOid.GetObject(OpenMode.ForRead)
                    rtnLst.Add(objLine.StartPoint)
                    rtnLst.Add(objLine.EndPoint)
                End Using
            Case "AcDbPdfReference"
                Using objPdf As PdfReference = ChkOid.GetObject(OpenMode.ForRead)
                    rtnLst.Add(objPdf.Position)
                End Using
            Case "AcDbPoint"
                Using objPnt As DBPoint = ChkOid.GetObject(OpenMode.ForRead)
                    rtnLst.Add(objPnt.Position)
                End Using
            Case "AcDbPolyFaceMesh"
                Using PFMesh As PolyFaceMesh = ChkOid.GetObject(OpenMode.ForRead)
                    ' Iterating the mesh yields both vertex and face records; only
                    ' PolyFaceMeshVertex entries add a point, and SetPoints filters the same way
                    ' so the indexes match.
                    For Each vId As ObjectId In PFMesh
                        Dim ent As DBObject = vId.GetObject(OpenMode.ForRead)
                        If TypeOf ent Is PolyFaceMeshVertex Then

                            Using v As PolyFaceMeshVertex = ent
                                rtnLst.Add(v.Position)
                            End Using
                        End If
                    Next
                End Using
            Case "AcDbPolygonMesh"
                Using PMesh As PolygonMesh = ChkOid.GetObject(OpenMode.ForRead)
                    ' Opens the mesh but adds no points, so polygon meshes return an empty list.
                    Dim sz As Integer = 0
                End Using
            Case "AcDbPolyline"
                Using objPoly As Polyline = ChkOid.GetObject(OpenMode.ForRead)
                    For i As Integer = 0 To objPoly.NumberOfVertices - 1
                        ' GetPoint3dAt gives each vertex in 3D, with Z taken from the polyline's
                        ' elevation.
                        rtnLst.Add(objPoly.GetPoint3dAt(i))
                    Next
                End Using
            Case "AcDb2dPolyline"
                Using objPoly As Polyline2d = ChkOid.GetObject(OpenMode.ForRead)
                    For Each vId As ObjectId In objPoly
                        ' Erased vertices are skipped here and in SetPoints, so the list index
                        ' counts only live vertices.
                        If Not vId.IsErased Then
                            Using v2d As Vertex2d = vId.GetObject(OpenMode.ForRead)
                                rtnLst.Add(v2d.Position)
                            End Using
                        End If
                    Next
                End Using
            Case "AcDb3dPolyline"
                Using objPoly As Polyline3d = ChkOid.GetObject(OpenMode.ForRead)
                    For Each vId As ObjectId In objPoly
                        If Not vId.IsErased Then
                            Using v3d As PolylineVertex3d = vId.GetObject(OpenMode.ForRead)
                                rtnLst.Add(v3d.Position)
                            End Using
                        End If
                    Next
                End Using
            Case "AcDbRasterImage"
                Using objRimg As RasterImage = ChkOid.GetObject(OpenMode.ForRead)
                    ' Replaces the list with the image's corners; SetPoints measures width from
                    ' corner 0 to corner 3 and height from corner 0 to corner 1.
                    rtnLst = objRimg.Corners
                End Using
            Case "AcDbSolid"
                Using objSolid As Solid = ChkOid.GetObject(OpenMode.ForRead)
                    For i As Integer = 0 To 3
                        rtnLst.Add(objSolid.GetPointAt(i))
                    Next
                End Using

            Case "AcDbSpline"
                Using objSpline As Spline = ChkOid.GetObject(OpenMode.ForRead)
                    ' Only fit points are read, so a spline defined purely by control points
                    ' returns no points.
                    For i As Integer = 0 To objSpline.NumFitPoints - 1
                        rtnLst.Add(objSpline.GetFitPointAt(i))
                    Next
                End Using

            Case "AcDbText"
                Using objText As DBText = ChkOid.GetObject(OpenMode.ForRead)
                    rtnLst.Add(objText.Position)
                    rtnLst.Add(objText.AlignmentPoint)
                    ' The third point is derived from the position and text height by
                    ' SupGenMath.PntPolar; SetPoints takes the new height as the distance from
                    ' index 0 to index 2, so scaling the list scales the text.
                    rtnLst.Add(SupGenMath.PntPolar(rtnLst(0), 0, objText.Height, Double.MinValue))
                End Using
            Case Else
                ' Unlisted classes fall through here and return the empty list.
                Dim tmp As Integer = 0
        End Select
        Return rtnLst
    End Function
    ''' <summary>
    ''' apply points in list to the specified objid
    ''' </summary>
    ''' <remarks>
    ''' I think insert scale defaults to 1 instead of AvgScale for blocks
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function SetPoints(ByVal ChkOid As ObjectId, _
        ByVal PntLst As List(Of Point3d), Optional ByVal AvgScl As Double = 1) As Boolean

        ' Stays False for classes with no writing branch, including ellipses, polygon meshes and
        ' any class not listed.
        Dim bRtn As Boolean = False
        Select Case ChkOid.ObjectClass.Name
            Case "AcDbArc"
                Using objArc As Arc = ChkOid.GetObject(OpenMode.ForWrite)
                    objArc.Center = PntLst(0)
                    ' Angles come from the centre to each end point and the radius is the mean of
                    ' both distances; with centre (0,0), start (10,0) and end (0,12) the radius
                    ' becomes 11.
                    objArc.StartAngle = SupGenMath.AngleMath(PntLst(0), PntLst(1))
                    objArc.EndAngle = SupGenMath.AngleMath(PntLst(0), PntLst(2))
                    objArc.Radius = (SupGenMath.Distance(PntLst(0), PntLst(1), False) + _
                        SupGenMath.Distance(PntLst(0), PntLst(2), False)) / 2
                End Using
                bRtn = True
            Case "AcDbBlockReference"
                Using objBlkRef As BlockReference = ChkOid.GetObject(OpenMode.ForWrite)
                    ' The Z part of the move is zero, so the block keeps its elevation; from
                    ' (5,5,2) to a target of (8,9,7) the move is (3,4,0).
                    Dim vRef As Vector3d = New Vector3d(PntLst(0).X - objBlkRef.Position.X, _
                                                          PntLst(0).Y - objBlkRef.Position.Y, _
                                                          0)
                    objBlkRef.TransformBy(Matrix3d.Displacement(vRef))
                    ' Scaling runs after the move and about the new insertion point, multiplying
                    ' the current scale by AvgScl; the default of 1 leaves the scale as it was.
                    objBlkRef.TransformBy(Matrix3d.Scaling(AvgScl, PntLst(0)))
                End Using
                bRtn = True
            Case "AcDbCircle"
                Using objCir As Circle = ChkOid.GetObject(OpenMode.ForWrite)
                    objCir.Center = PntLst(0)
                    ' The radius is the distance from the new centre to the second point, matching
                    ' how GetPoints builds that point.
                    objCir.Radius = SupGenMath.Distance(objCir.Center, PntLst(1), False)
                End Using
                bRtn = True
            Case "AcDbEllipse"
            Case "AcDbFace"
                Using objFace As Face = ChkOid.GetObject(OpenMode.ForWrite)
                    For i As Integer = 0 To 3
                        objFace.SetVertexAt(i, PntLst(i))
                    Next
                End Using
                bRtn = True
            Case "AcDbLine"
                Using objLine As Line = ChkOid.GetObject(OpenMode.ForWrite)
                    objLine.StartPoint = PntLst(0)
                    objLine.EndPoint = PntLst(1)
                End Using
                bRtn = True
            Case "AcDbMLeader"
                Using objMLead As MLeader = ChkOid.GetObject(OpenMode.ForWrite)
                    ' Only the first vertex of leader 0 is moved, the single point GetPoints
                    ' returns for a multileader.
                    objMLead.SetFirstVertex(0, PntLst(0))
                End Using
                bRtn = True
            Case "AcDbMline"
                Using objMline As Mline = ChkOid.GetObject(OpenMode.ForWrite)
                    For i As Integer = 0 To objMline.NumberOfVertices - 1
                        ' The count comes from the mline, so the list needs at least that many
                        ' points; Update is then run on the mline after the moves.
                        objMline.MoveVertexAt(i, PntLst(i))
                    Next
                    SupExtEntity.Update(objMline)
                End Using
                bRtn = True
            Case "AcDbMText"
                Using objText As MText = ChkOid.GetObject(OpenMode.ForWrite)
                    ' Scaling about the current location leaves that location fixed, so the move
                    ' to the new point can follow without one step undoing the other.
                    objText.TransformBy(Matrix3d.Scaling(AvgScl, objText.Location))
                    objText.Location = PntLst(0)
                End Using
                bRtn = True
            Case "AcDbPdfReference"
                Using objPdf As PdfReference = ChkOid.GetObject(OpenMode.ForWrite)
                    ' Same order as MText: scale about the old position, then move.
                    objPdf.TransformBy(Matrix3d.Scaling(AvgScl, objPdf.Position))
                    objPdf.Position = PntLst(0)
                End Using
                bRtn = True
            Case "AcDbPoint"
                Using objPnt As DBPoint = ChkOid.GetObject(OpenMode.ForWrite)
                    objPnt.Position = PntLst(0)
                End Using
                bRtn = True
            Case "AcDbPolyFaceMesh"
                Using PFMesh As PolyFaceMesh = ChkOid.GetObject(OpenMode.ForWrite)
                    ' Counts only vertex records, so face records in the mesh do not use up points
                    ' from the list.
                    Dim idx As Integer = 0
                    For Each vId As ObjectId In PFMesh
                        Using ent As DBObject = vId.GetObject(OpenMode.ForWrite)
                            If TypeOf ent Is PolyFaceMeshVertex Then

                                Dim v As PolyFaceMeshVertex = ent
                                v.Position = PntLst(idx)
                                idx += 1
                            End If
                        End Using
                    Next
                End Using
                bRtn = True
            Case "AcDbPolyline"
                Using objPoly As Polyline = ChkOid.GetObject(OpenMode.ForWrite)
                    ' This loop runs over the list, not the polyline, so the list must not hold
                    ' more points than the polyline has vertices; only X and Y are written.
                    For i As Integer = 0 To PntLst.Count - 1
                        objPoly.SetPointAt(i, New Point2d(PntLst(i).X, PntLst(i).Y))
                    Next
                    ' A lightweight polyline has one elevation, taken from the first point's Z.
                    objPoly.Elevation = PntLst(0).Z
                    ' Width is scaled only when a constant width is set, so zero-width polylines
                    ' stay at zero.
                    If objPoly.ConstantWidth > 0 Then
                        objPoly.ConstantWidth = objPoly.ConstantWidth * AvgScl
                    End If
                End Using

                bRtn = True
            Case "AcDb2dPolyline"
                Using objPoly As Polyline2d = ChkOid.GetObject(OpenMode.ForWrite)

                    ' Advances only for live vertices, the same count GetPoints used when it
                    ' skipped erased ones.
                    Dim pIdx As Integer = 0
                    For Each vId As ObjectId In objPoly
                        If Not vId.IsErased Then
                            Using v2d As Vertex2d = vId.GetObject(OpenMode.ForWrite)
                                v2d.Position = PntLst(pIdx)
                            End Using
                            pIdx += 1
                        End If
                    Next
                    ' Scaled with no check, which leaves a zero width unchanged.
                    objPoly.ConstantWidth = objPoly.ConstantWidth * AvgScl
                End Using
                bRtn = True
            Case "AcDb3dPolyline"
                Using objPoly As Polyline3d = ChkOid.GetObject(OpenMode.ForWrite)
                    Dim pIdx As Integer = 0
                    For Each vId As ObjectId In objPoly
                        If Not vId.IsErased Then
                            Using v3d As PolylineVertex3d = vId.GetObject(OpenMode.ForWrite)
                                v3d.Position = PntLst(pIdx)
                            End Using
                            pIdx += 1
                        End If
                    Next
                End Using
                bRtn = True
            Case "AcDbRasterImage"
                Using objRimg As RasterImage = ChkOid.GetObject(OpenMode.ForWrite)
                    ' Rotation is the angle from corner 0 to corner 3, the image's bottom edge in
                    ' the GetPoints layout.
                    objRimg.Rotation = SupGenMath.AngleMath(PntLst(0), PntLst(3))
                    Dim dblWid As Double = SupGenMath.Distance(PntLst(0), PntLst(3), False)
                    Dim dblHgt As Double = SupGenMath.Distance(PntLst(0), PntLst(1), False)
                    Dim ptOrg As Point3d = PntLst(0)
                    Dim xVec As Vector3d
                    Dim yVec As Vector3d
                    ' With no rotation the axis vectors are just the width along X and the height
                    ' along Y.
                    If objRimg.Rotation = 0 Then
                        xVec = New Vector3d(dblWid, 0, 0)
                        yVec = New Vector3d(0, dblHgt, 0)

                    Else
                        Dim tmpX As Double
                        Dim tmpY As Double
                        ' The (width,0) and (0,height) vectors are rotated by the angle; for a
                        ' quarter turn with width 4 and height 2, xVec becomes (0,4,0) and yVec
                        ' (-2,0,0).
                        tmpX = System.Math.Cos(objRimg.Rotation) * dblWid - System.Math.Sin(objRimg.Rotation) * 0
                        tmpY = System.Math.Sin(objRimg.Rotation) * dblWid + System.Math.Cos(objRimg.Rotation) * 0
                        xVec = New Vector3d(tmpX, tmpY, 0)
                        '
                        tmpX = System.Math.Cos(objRimg.Rotation) * 0 - System.Math.Sin(objRimg.Rotation) * dblHgt
                        tmpY = System.Math.Sin(objRimg.Rotation) * 0 + System.Math.Cos(objRimg.Rotation) * dblHgt
                        yVec = New Vector3d(tmpX, tmpY, 0)
                    End If
                    ' The origin and the two sized axes set position, size and rotation in one
                    ' step.
                    objRimg.Orientation = New CoordinateSystem3d(ptOrg, xVec, yVec)
                End Using
                bRtn = True
            Case "AcDbSolid"
                Using objSolid As Solid = ChkOid.GetObject(OpenMode.ForWrite)
                    For i As Integer = 0 To 3
                        objSolid.SetPointAt(i, PntLst(i))
                    Next
                End Using
                bRtn = True
            Case "AcDbSpline"
                Using objSpline As Spline = ChkOid.GetObject(OpenMode.ForWrite)
                    For i As Integer = 0 To objSpline.NumFitPoints - 1
                        ' Writes as many fit points as the spline already has, the same count
                        ' GetPoints returned.
                        objSpline.SetFitPointAt(i, PntLst(i))
                    Next
                End Using
                bRtn = True
            Case "AcDbText"
                Using objText As DBText = ChkOid.GetObject(OpenMode.ForWrite)
                    objText.Position = PntLst(0)
                    objText.AlignmentPoint = PntLst(1)
                    ' Height is the distance from the position to the third point that GetPoints
                    ' derived from the old height.
                    objText.Height = SupGenMath.Distance(PntLst(0), PntLst(2), False)
                End Using
                bRtn = True
        End Select
        Return bRtn

    End Function

#Region "oidLst"

    <System.Runtime.CompilerServices.Extension()> _
    Public Sub CheckAdd(ByVal ChkLst As List(Of ObjectId), ByVal AddOid As ObjectId)
        ' A linear Contains keeps the list free of duplicates, so adding an id that is already
        ' present does nothing.
        If Not ChkLst.Contains(AddOid) Then
            ChkLst.Add(AddOid)
        End If
    End Sub
    ''' <summary>
    ''' convert an Arc/Line list to a Polyline
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToPolyline(ByVal ChkLst As List(Of ObjectId)) As Polyline
        '
        Dim segLst As New List(Of Segment)
        '

        For Each iId As ObjectId In ChkLst
            ' Opened for read only to take end points and bulge; entities other than Arc or Line
            ' add no segment.
            Dim ent As Entity = iId.GetObject(OpenMode.ForRead)


            If TypeOf ent Is Arc Then
                Dim iArc As Arc = ent
                ' Bulge is passed to the Segment, so the arc's curvature carries over to the
                ' polyline vertex.
                Dim iSeg As New Segment(iArc.StartPoint, iArc.EndPoint, iArc.Bulge)
                segLst.Add(iSeg)
            ElseIf TypeOf ent Is Line Then
                Dim iLine As Line = ent
                Dim iSeg As New Segment(iLine.StartPoint, iLine.EndPoint, 0)
                segLst.Add(iSeg)
            End If
        Next
        '
        Dim reorderLst As New List(Of Segment)
        ' The first collected segment seeds the chain; if the list held no arcs or lines, segLst
        ' is empty and this index throws.
        reorderLst.Add(segLst(0))
        segLst.RemoveAt(0)
        Dim doneFlag As Boolean = False
        ' Each pass attaches one remaining segment to either end of the chain, reversing it when
        ' its direction is opposite, for example A (0,0)-(1,0), B (1,1)-(1,0) and C (0,0)-(0,1)
        ' chain as (0,1), (0,0), (1,0), (1,1).
        While Not doneFlag
            '
            Dim idx As Integer = -1
            '
            Dim firstSeg As Segment = reorderLst(0)
            Dim lastSeg As Segment = reorderLst(reorderLst.Count - 1)
            For i As Integer = 0 To segLst.Count - 1
                Dim chkSeg As Segment = segLst(i)
                ' Ends are matched with FuzzEquals, so points that are close enough still join
                ' even if they are not exactly equal.
                If chkSeg.EndPnt.FuzzEquals(firstSeg.BegPnt, True) Then
                    reorderLst.Insert(0, chkSeg)
                    idx = i
                    Exit For
                ElseIf chkSeg.BegPnt.FuzzEquals(lastSeg.EndPnt, True) Then
                    reorderLst.Add(chkSeg)
                    idx = i
                    Exit For
                ElseIf chkSeg.BegPnt.FuzzEquals(firstSeg.BegPnt, True) Then
                    ' A segment whose start meets the chain's start is reversed before going in
                    ' front, so every segment in the chain keeps running in the same direction.
                    reorderLst.Insert(0, chkSeg.Reversed)
                    idx = i
                    Exit For
                ElseIf chkSeg.EndPnt.FuzzEquals(lastSeg.EndPnt, True) Then
                    reorderLst.Add(chkSeg.Reversed)
                    idx = i
                    Exit For
                End If
            Next
            '
            If idx > -1 Then
                segLst.RemoveAt(idx)
                If segLst.Count = 0 Then
                    doneFlag = True
                End If
            Else
                ' The loop also stops when no remaining segment touches either end, so segments
                ' that do not connect are left out of the result.
                doneFlag = True
            End If
        End While
        '
        If reorderLst.Count > 1 Then
            ' The constructor argument only sizes the vertex store; one vertex is added per
            ' segment start plus one for the final end.
            Dim rtnPl As New Polyline(reorderLst.Count)
            rtnPl.SetDatabaseDefaults()
            For i As Integer = 0 To reorderLst.Count - 1
                Dim iSeg As Segment = reorderLst(i)
                ' The bulge goes on each segment's start vertex, where a polyline keeps the
                ' curvature of the segment that follows.
                rtnPl.AddVertexAt(i, iSeg.BegPnt.To2D, iSeg.BulFac, 0, 0)
                If i = reorderLst.Count - 1 Then
                    'add the end point of the last segment as the final vertex
                    rtnPl.AddVertexAt(i + 1, iSeg.EndPnt.To2D, 0, 0, 0)
                End If
            Next
            'a closed chain drops the duplicate last vertex and closes the polyline
            If reorderLst(reorderLst.Count - 1).EndPnt.Equals(reorderLst(0).BegPnt) Then
                ' The closing test uses exact Equals, a stricter check than the fuzzy matching
                ' used to join segments.
                rtnPl.RemoveVertexAt(rtnPl.NumberOfVertices - 1)
                rtnPl.Closed = True
            End If
            ' The new polyline is not added to any database, so the caller must add it to a block
            ' table record to keep it.
            Return rtnPl

        End If
        ' Nothing is returned when the chain holds one segment, a single arc or line, as no
        ' polyline is built from it.
        Return Nothing
    End Function
    ''' <summary>
    ''' the normal utility
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToCollection(ByVal ChkLst As List(Of ObjectId)) As ObjectIdCollection
        '
        If ChkLst.Count > 0 Then
            ' Copies through an array so the collection holds the list's ids in order.
            Return New ObjectIdCollection(ChkLst.ToArray)
        End If
        'return blank collection
        Return New ObjectIdCollection()
    End Function

#End Region

#Region "ObjIdCol"
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToArray(ByVal ChkCol As ObjectIdCollection) As ObjectId()
        ' Goes through ToList, since ObjectIdCollection is walked item by item.
        Return ToList(ChkCol).ToArray
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToList(ByVal ChkCol As ObjectIdCollection) As List(Of ObjectId)
        Dim rtnLst As New List(Of ObjectId)

        ' Copies in enumeration order, so the list matches the collection's order.
        For Each dbId As ObjectId In ChkCol
            rtnLst.Add(dbId)
        Next
        Return rtnLst
    End Function
    'pair holding class
    Public Structure ObjectIdPair
        Dim Item1 As ObjectId
        Dim Item2 As ObjectId
    End Structure
#End Region


End Module
