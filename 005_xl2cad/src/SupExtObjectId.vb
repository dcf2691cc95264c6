' Converts ObjectIds to and from handle strings, numeric text, arrays, lists and collections, and
' reads or writes the defining points of many drawing entity types. GetPoints and SetPoints form a
' pair keyed on the same class names. GetPoints returns points in a fixed per-type order, and
' SetPoints reads the list back by index in that same order, so a caller can edit the points in
' between. ToPolyline chains loose Line and Arc entities end to end into one lightweight Polyline.
' Handle lookups go through either the active document's database or SupExtDatabase.ActDbs,
' depending on the function.
Imports System.Globalization
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TGA = Teigha.Colors
Imports BRX = Bricscad
Imports BGA = Bricscad.Colors

Public Module SupExtObjectId

#Region " Constants "

    ''' <summary>
    ''' Plain value pair of two ObjectIds; both fields hold the default (null) ObjectId until
    ''' assigned.
    ''' </summary>
    Public Structure ObjectIdPair
        Dim Item1 As ObjectId
        Dim Item2 As ObjectId
    End Structure

#End Region

    Public Function AsString(ByVal PrcOid As ObjectId) As String
        ' ObjectId.ToString wraps the numeric id in parentheses; stripping both leaves bare
        ' digits, which ToInteger and ObjHnd2ID convert to numbers.
        Return PrcOid.ToString().Replace("(", "").Replace(")", "")
    End Function

    Public Function ObjHnd2Dec(ByVal HndStr As String) As Long
        ' Parses hex handle text, so "7F51" gives 32593. The parse goes through Integer, so text
        ' above 7FFFFFFF throws OverflowException even though the result is Long.
        Return Integer.Parse(HndStr, NumberStyles.HexNumber)
    End Function

    '32593 => 7F51
    Public Function ObjHnd2Str(ByVal HndDec As Long) As String
        ' Upper-case hex with no prefix or padding; for values in Integer range this is the
        ' inverse of ObjHnd2Dec.
        Return HndDec.ToString("X")
    End Function

    Public Function HandleString(ByVal PrcOid As ObjectId) As String
        ' Same upper-case hex format as ObjHnd2Str, so the result can go back through ObjHnd2Dec
        ' or the string branch of ObjMix2Oid.
        Return CType(PrcOid.Handle.Value, Long).ToString("X")
    End Function

    Public Function ToArray(ByVal PrcOid As ObjectId) As ObjectId()
        ' Single-element array; the ToCollection and ToList overloads below build their results
        ' from the same one-slot array.
        Dim idArr(0) As ObjectId
        idArr(0) = PrcOid
        Return idArr
    End Function

    Public Function ToCollection(ByVal PrcOid As ObjectId) As ObjectIdCollection
        Dim idArr(0) As ObjectId
        idArr(0) = PrcOid
        Dim objIdCol As New ObjectIdCollection(idArr)
        Return objIdCol
    End Function

    Public Function ToList(ByVal PrcOid As ObjectId) As List(Of ObjectId)
        Dim idArr(0) As ObjectId
        idArr(0) = PrcOid
        Dim idLst As New List(Of ObjectId)(idArr)
        Return idLst
    End Function

    Public Function ToInteger(ByVal PrcOid As ObjectId) As Integer
        ' CInt on the bare digits from AsString throws OverflowException when the id number
        ' exceeds Integer range; ObjHnd2ID uses CLng instead.
        Return CInt(AsString(PrcOid))
    End Function

    '7R6("233EA5") => Object ID
    Public Function ObjHnd2ID(ByVal HndVal As Long) As Long
        ' Resolves the handle in the MDI active document's database, not in SupExtDatabase.ActDbs
        ' as ObjMix2Oid does, then returns the numeric id text as a Long.
        Dim actDoc As Bricscad.ApplicationServices.Document = _
            Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim actDb As Database = actDoc.Database
        ' createIfNotFound is False, so no placeholder id is created for a handle missing from the
        ' database.
        Dim PrcOid As ObjectId = actDb.GetObjectId(False, New Handle(HndVal), 0)
        Dim pntLbl As String = PrcOid.ToString().Replace("(", "").Replace(")", "")
        Return CLng(pntLbl)
    End Function

    Public Function ObjMix2Oid(ByVal ChkObj As Object) As ObjectId
        Dim PrcHnd As Handle, PrcStr As String
        Dim PrcDec As Long
        Dim PrcPtr As System.IntPtr
        Dim PrcOid As ObjectId, PrcDef As ObjectId
        ' Dispatches on runtime type. Handle is looked up directly. Integer is used as the id's
        ' raw pointer value. String is read as hex handle text. Any other type, including Long and
        ' Nothing, returns the default ObjectId.
        If TypeOf ChkObj Is Handle Then
            PrcHnd = CType(ChkObj, Handle)
            Return SupExtDatabase.ActDbs.GetObjectId(False, PrcHnd, 0)
        ElseIf TypeOf ChkObj Is Integer Then
            ' The Integer is taken as the ObjectId's internal pointer value (such as ToInteger's
            ' result), not as a handle number.
            PrcPtr = New System.IntPtr(CType(ChkObj, Integer))
            PrcOid = New ObjectId(PrcPtr)
            Return PrcOid
        ElseIf TypeOf ChkObj Is String Then
            ' Single quotes are stripped first, so "'7F51'" becomes 7F51 = 32593 and resolves as
            ' that handle; hex above 7FFFFFFF overflows the Integer parse.
            PrcStr = ChkObj.ToString().Replace("'", "")
            PrcDec = Integer.Parse(PrcStr, NumberStyles.HexNumber)
            Return SupExtDatabase.ActDbs.GetObjectId(False, New Handle(PrcDec), 0)
        Else
            ' PrcDef is never assigned, so this is the default ObjectId.
            Return PrcDef
        End If
    End Function


    'Get Profile Points for Supported Objects
    Public Function GetPoints(ByVal ChkOid As ObjectId) As List(Of Point3d)
        ' Matches the exact runtime class name, so only the listed classes yield points. The order
        ' in which each case adds points is the index layout that SetPoints expects.
        Dim SymNam As String = ChkOid.ObjectClass.Name
        Dim PntLst As New List(Of Point3d)
        Select Case SymNam
            ' Centre, start, end: SetPoints rebuilds the angles and radius from exactly these
            ' three.
            Case "AcDbArc"
                Using ArcObj As Arc = ChkOid.GetObject(OpenMode.ForRead)
                    PntLst.Add(ArcObj.Center)
                    PntLst.Add(ArcObj.StartPoint)
                    PntLst.Add(ArcObj.EndPoint)
                End Using
            Case "AcDbBlockReference"
                Using BlrObj As BlockReference = ChkOid.GetObject(OpenMode.ForRead)
                    ' Only the insertion point is returned; scale travels separately as SetPoints'
                    ' AvgScl argument.
                    PntLst.Add(BlrObj.Position)
                End Using
            Case "AcDbCircle"
                Using CirObj As Circle = ChkOid.GetObject(OpenMode.ForRead)
                    PntLst.Add(CirObj.Center)
                    ' Second point lies one Radius from the centre in direction 45.0 as
                    ' SupGenMath.PntPolar interprets it; SetPoints recovers the radius as the
                    ' distance between the two points.
                    PntLst.Add(SupGenMath.PntPolar(CirObj.Center, 45.0, CirObj.Radius))
                End Using
            ' Visual Basic Select Case does not fall through, so ellipses match this empty case
            ' and get an empty list rather than reaching the Face case.
            Case "AcDbEllipse"
            Case "AcDbFace"
                Using FacObj As Face = ChkOid.GetObject(OpenMode.ForRead)
                    ' A Face has a fixed four vertices, indices 0 to 3, mirrored by SetPoints.
                    For VtxIdx = 0 To 3
                        PntLst.Add(FacObj.GetVertexAt(VtxIdx))
                    Next
                End Using
            Case "AcDbMLeader"
                Using MldObj As MLeader = ChkOid.GetObject(OpenMode.ForRead)
                    If MldObj.GetLeaderIndexes()(0) > 0 Then
                        PntLst.Add(MldObj.GetVertex(0, 0))
                    End If
                End Using
            Case "AcDbMline"
                Using MlnObj As Mline = ChkOid.GetObject(OpenMode.ForRead)
                    ' Every vertex is returned in index order, and SetPoints moves the same number
                    ' of vertices.
                    For VtxIdx = 0 To MlnObj.NumberOfVertices - 1
                        PntLst.Add(MlnObj.VertexAt(VtxIdx))
                    Next
                End Using
            Case "AcDbMText"
                Using MtxObj As MText = ChkOid.GetObject(OpenMode.ForRead)
                    ' Only the location point is returned; SetPoints resizes the text separately
                    ' by AvgScl.
                    PntLst.Add(MtxObj.Location)
                End Using
            Case "AcDbLine"
                Using LinObj As Line = ChkOid.GetObject(OpenMode.ForRead)
                    PntLst.Add(LinObj.StartPoint)
                    PntLst.Add(LinObj.EndPoint)
                End Using
            Case "AcDbPdfReference"
                Using PdfObj As PdfReference = ChkOid.GetObject(OpenMode.ForRead)
                    PntLst.Add(PdfObj.Position)
                End Using
            Case "AcDbPoint"
                Using PntObj As DBPoint = ChkOid.GetObject(OpenMode.ForRead)
                    PntLst.Add(PntObj.Position)
                End Using
            Case "AcDbPolyFaceMesh"
                Using MshObj As PolyFaceMesh = ChkOid.GetObject(OpenMode.ForRead)
                    Dim VtxObj As DBObject
                    Dim VtxOid As ObjectId
                    ' Enumerating a PolyFaceMesh yields face records as well as vertices; only
                    ' PolyFaceMeshVertex positions are kept, in enumeration order, which SetPoints
                    ' repeats.
                    For Each VtxOid In MshObj
                        VtxObj = VtxOid.GetObject(OpenMode.ForRead)
                        If TypeOf VtxObj Is PolyFaceMeshVertex Then
                            Using VtxProt As PolyFaceMeshVertex = VtxObj
                                PntLst.Add(VtxProt.Position)
                            End Using
                        End If
                    Next
                End Using
                'DWG Object: PolylineVertex3d
            Case "AcDbPolygonMesh"
                ' Polygon meshes are opened but add no points, so the list stays empty, and
                ' SetPoints has no case for this class.
                Using MshObj As PolygonMesh = ChkOid.GetObject(OpenMode.ForRead)
                    Dim bNop As Integer = 0
                End Using
            Case "AcDbPolyline"
                Using PlyObj As Polyline = CType(ChkOid.GetObject(OpenMode.ForRead), Polyline)
                    For VtxIdx = 0 To PlyObj.NumberOfVertices - 1
                        ' GetPoint3dAt includes the elevation as Z; SetPoints writes back only X
                        ' and Y per vertex and takes the elevation from the first point.
                        PntLst.Add(PlyObj.GetPoint3dAt(VtxIdx))
                    Next
                End Using
            Case "AcDb2dPolyline"
                Using PlyObj As Polyline2d = ChkOid.GetObject(OpenMode.ForRead)
                    For Each VtxOid As ObjectId In PlyObj
                        ' Erased vertices are skipped, so list indices count only live vertices,
                        ' the same way SetPoints advances its index.
                        If VtxOid.IsErased = False Then
                            Using VtxObj As Vertex2d = CType(VtxOid.GetObject(OpenMode.ForRead), Vertex2d)
                                PntLst.Add(VtxObj.Position)
                            End Using
                        End If
                    Next
                End Using
            Case "AcDb3dPolyline"
                Using PlyObj As Polyline3d = ChkOid.GetObject(OpenMode.ForRead)
                    For Each VtxOid As ObjectId In PlyObj
                        If VtxOid.IsErased = False Then
                            Using VtxObj As PolylineVertex3d = CType(VtxOid.GetObject(OpenMode.ForRead), PolylineVertex3d)
                                PntLst.Add(VtxObj.Position)
                            End Using
                        End If
                    Next
                End Using
            Case "AcDbRasterImage"
                Using RimObj As RasterImage = ChkOid.GetObject(OpenMode.ForRead)
                    ' The whole list is replaced by the corner list. SetPoints reads index 0 as
                    ' the origin, index 1 as the end of the height edge and index 3 as the end of
                    ' the width edge.
                    PntLst = SupExtRasterRef.Corners(RimObj)
                End Using
            Case "AcDbSolid"
                Using SldObj As Solid = ChkOid.GetObject(OpenMode.ForRead)
                    ' A Solid has four corner points, indices 0 to 3.
                    For VtxIdx = 0 To 3
                        PntLst.Add(SldObj.GetPointAt(VtxIdx))
                    Next
                End Using
            Case "AcDbSpline"
                Using SplObj As Spline = ChkOid.GetObject(OpenMode.ForRead)
                    ' Only fit points are read, so a spline with no fit points yields an empty
                    ' list.
                    For VtxIdx = 0 To SplObj.NumFitPoints - 1
                        PntLst.Add(SplObj.GetFitPointAt(VtxIdx))
                    Next
                End Using
            Case "AcDbText"
                Using TxtObj As DBText = ChkOid.GetObject(OpenMode.ForRead)
                    PntLst.Add(TxtObj.Position) 'Text Base Point, Horizontal Middle
                    PntLst.Add(TxtObj.AlignmentPoint) 'Text Insertion Point
                    ' This point lies exactly Height away from Position, so SetPoints recovers the
                    ' height as the distance from point 0 to point 2.
                    PntLst.Add(SupGenMath.PntPolar(PntLst(0), 0.0, TxtObj.Height)) 'Text Height Point
                End Using
            Case Else
                ' Any other class falls here and the list is returned empty.
                Dim bNop As Integer = 0
        End Select
        Return PntLst
    End Function


    'Insert Profile Points for Supported Objects
    Public Function SetPoints(ByVal ChkOid As ObjectId, ByVal PntLst As List(Of Point3d), _
                              Optional ByVal AvgScl As Double = 1.0) As Boolean
        ' Stays False for class names with no writing case, including AcDbEllipse and
        ' AcDbPolygonMesh. PntLst must be at least as long as the GetPoints layout for the type,
        ' or the List indexer throws ArgumentOutOfRangeException.
        SetPoints = False
        Dim SymNam As String = ChkOid.ObjectClass.Name
        Select Case SymNam
            Case "AcDbArc"
                Using ArcObj As Arc = ChkOid.GetObject(OpenMode.ForWrite)
                    ArcObj.Center = PntLst(0)
                    ' Angles run from the centre to each end point, and the radius is the mean of
                    ' the two distances. For example, distances 4 and 6 give radius 5, and both
                    ' ends land on that circle along their own angles.
                    ArcObj.StartAngle = SupGenMath.AngleMath(PntLst(0), PntLst(1))
                    ArcObj.EndAngle = SupGenMath.AngleMath(PntLst(0), PntLst(2))
                    ArcObj.Radius = (SupGenMath.Distance(PntLst(0), PntLst(1), False) + _
                        SupGenMath.Distance(PntLst(0), PntLst(2), False)) / 2.0
                End Using
                SetPoints = True
            Case "AcDbBlockReference"
                Using BlrObj As BlockReference = ChkOid.GetObject(OpenMode.ForWrite)
                    Dim OrgPnt As Point3d = PntLst(0)
                    ' Only the X and Y offset is applied, so the insertion Z is kept; insertion
                    ' (1,1) moved to (4,5) gives offset (3,4,0). Scaling then happens about the
                    ' new point, multiplying every scale factor by AvgScl.
                    Dim MtcOfs As New Vector3d(OrgPnt.X - BlrObj.Position.X, PntLst(0).Y - BlrObj.Position.Y, 0.0)
                    BlrObj.TransformBy(Matrix3d.Displacement(MtcOfs))
                    BlrObj.TransformBy(Matrix3d.Scaling(AvgScl, PntLst(0)))
                    '^ ScaleFactors.X converted to Average for Default Text Height Fit
                End Using
                SetPoints = True
            Case "AcDbCircle"
                Using CirObj As Circle = ChkOid.GetObject(OpenMode.ForWrite)
                    CirObj.Center = PntLst(0)
                    ' The radius is measured from the new centre to the 45-degree rim point that
                    ' GetPoints produced.
                    CirObj.Radius = SupGenMath.Distance(CirObj.Center, PntLst(1), False)
                End Using
                SetPoints = True
            Case "AcDbEllipse"
            Case "AcDbFace"
                Using FacObj As Face = ChkOid.GetObject(OpenMode.ForWrite)
                    For VtxIdx = 0 To 3
                        ' Needs four points; index 3 must exist even for a three-sided face.
                        FacObj.SetVertexAt(VtxIdx, PntLst(VtxIdx))
                    Next
                End Using
                SetPoints = True
            Case "AcDbLine"
                Using LinObj As Line = ChkOid.GetObject(OpenMode.ForWrite)
                    LinObj.StartPoint = PntLst(0)
                    LinObj.EndPoint = PntLst(1)
                End Using
                SetPoints = True
            Case "AcDbMLeader"
                Using MldObj As MLeader = ChkOid.GetObject(OpenMode.ForWrite)
                    ' Moves the same vertex that GetPoints read with GetVertex(0, 0).
                    MldObj.SetFirstVertex(0, PntLst(0))
                End Using
                SetPoints = True
            Case "AcDbMline"
                Using MlnObj As Mline = ChkOid.GetObject(OpenMode.ForWrite)
                    ' The loop is bounded by the entity's vertex count, so PntLst needs at least
                    ' that many points, and any extra points are ignored.
                    For VtxIdx = 0 To MlnObj.NumberOfVertices - 1
                        MlnObj.MoveVertexAt(VtxIdx, PntLst(VtxIdx))
                    Next
                    SupExtEntity.Update(MlnObj) 'Force MLine Update for Display Refresh without CloseAndSave
                End Using
                SetPoints = True
            Case "AcDbMText"
                Using MtxObj As MText = ChkOid.GetObject(OpenMode.ForWrite)
                    ' Scaling about the current location leaves that point fixed, so the
                    ' assignment that follows only translates. With the default AvgScl of 1.0 the
                    ' size is unchanged.
                    MtxObj.TransformBy(Matrix3d.Scaling(AvgScl, MtxObj.Location))
                    MtxObj.Location = PntLst(0)
                End Using
                SetPoints = True
            Case "AcDbPdfReference"
                Using PdfObj As PdfReference = ChkOid.GetObject(OpenMode.ForWrite)
                    ' Same scale-then-move order as MText, using the position as the fixed point.
                    PdfObj.TransformBy(Matrix3d.Scaling(AvgScl, PdfObj.Position))
                    PdfObj.Position = PntLst(0)
                End Using
                SetPoints = True
            Case "AcDbPoint"
                Using PntObj As DBPoint = ChkOid.GetObject(OpenMode.ForWrite)
                    PntObj.Position = PntLst(0)
                End Using
                SetPoints = True
            Case "AcDbPolyFaceMesh"
                Using MshObj As PolyFaceMesh = ChkOid.GetObject(OpenMode.ForWrite)
                    Dim VtxOid As ObjectId
                    ' The index advances only on vertex records, matching GetPoints' order. Face
                    ' records are also opened for write but left untouched.
                    Dim VtxIdx As Integer = 0
                    For Each VtxOid In MshObj
                        Using VtxObj As DBObject = VtxOid.GetObject(OpenMode.ForWrite)
                            If TypeOf VtxObj Is PolyFaceMeshVertex Then
                                Dim VtxProt As PolyFaceMeshVertex = VtxObj
                                VtxProt.Position = PntLst(VtxIdx)
                                VtxIdx += 1
                            End If
                        End Using
                    Next
                End Using
                SetPoints = True
                'DWG Object: PolylineVertex3d
            Case "AcDbPolyline"
                Using PlyObj As Polyline = CType(ChkOid.GetObject(OpenMode.ForWrite), Polyline)
                    ' Bounded by PntLst.Count, not by the vertex count. A shorter list leaves
                    ' trailing vertices where they were, so the list must not hold more points
                    ' than the polyline has vertices.
                    For VtxIdx = 0 To PntLst.Count - 1
                        PlyObj.SetPointAt(VtxIdx, New Point2d(PntLst(VtxIdx).X, PntLst(VtxIdx).Y))
                    Next
                    ' Per-point Z is dropped; the whole polyline takes the first point's Z as its
                    ' elevation.
                    PlyObj.Elevation = PntLst(0).Z
                    ' Only a positive constant width is scaled; for example, 0.5 with AvgScl 2.0
                    ' becomes 1.0. A zero width is left alone.
                    If PlyObj.ConstantWidth > 0 Then
                        PlyObj.ConstantWidth = PlyObj.ConstantWidth * AvgScl 'ScaleFactors.X
                    End If
                End Using
                SetPoints = True
            Case "AcDb2dPolyline"
                Using PlyObj As Polyline2d = ChkOid.GetObject(OpenMode.ForWrite)
                    Dim VtxIdx As Integer = 0
                    For Each VtxOid As ObjectId In PlyObj
                        If VtxOid.IsErased = False Then
                            Using VtxObj As Vertex2d = CType(VtxOid.GetObject(OpenMode.ForWrite), Vertex2d)
                                VtxObj.Position = PntLst(VtxIdx)
                            End Using
                            VtxIdx += 1
                        End If
                    Next
                    ' Scaled without a check; a width of 0 stays 0 anyway.
                    PlyObj.ConstantWidth = PlyObj.ConstantWidth * AvgScl 'ScaleFactors.X
                End Using
                SetPoints = True
            Case "AcDb3dPolyline"
                Using PlyObj As Polyline3d = ChkOid.GetObject(OpenMode.ForWrite)
                    Dim VtxIdx As Integer = 0
                    For Each VtxOid As ObjectId In PlyObj
                        If VtxOid.IsErased = False Then
                            Using VtxObj As PolylineVertex3d = CType(VtxOid.GetObject(OpenMode.ForWrite), PolylineVertex3d)
                                VtxObj.Position = PntLst(VtxIdx)
                            End Using
                            VtxIdx += 1
                        End If
                    Next
                End Using
                SetPoints = True
            Case "AcDbRasterImage"
                Using RimObj As RasterImage = ChkOid.GetObject(OpenMode.ForWrite)
                    ' Rotation is the angle from the origin to the width-edge end. Width and
                    ' height come from the corner distances and are then rotated into axis vectors
                    ' whose lengths set the image size.
                    RimObj.Rotation = SupGenMath.AngleMath(PntLst(0), PntLst(3))
                    Dim VbrWid As Double = SupGenMath.Distance(PntLst(0), PntLst(3), False)
                    Dim VbrHgt As Double = SupGenMath.Distance(PntLst(0), PntLst(1), False)
                    Dim RimOrg As Point3d = PntLst(0)
                    Dim VecWid As Vector3d, VecHgt As Vector3d
                    Dim RotX As Double, RotY As Double
                    ' At rotation 0 the unrotated vectors are used directly. Otherwise cosine and
                    ' sine treat Rotation as radians: at pi/2 with width 4 and height 2, VecWid is
                    ' (0,4,0) and VecHgt is (-2,0,0).
                    If RimObj.Rotation = 0.0 Then
                        VecWid = New Vector3d(VbrWid, 0.0, 0.0)
                        VecHgt = New Vector3d(0.0, VbrHgt, 0.0)
                    Else
                        RotX = (Math.Cos(RimObj.Rotation) * VbrWid) - (Math.Sin(RimObj.Rotation) * 0.0)
                        RotY = (Math.Sin(RimObj.Rotation) * VbrWid) + (Math.Cos(RimObj.Rotation) * 0.0)
                        VecWid = New Vector3d(RotX, RotY, 0.0)
                        RotX = (Math.Cos(RimObj.Rotation) * 0.0) - (Math.Sin(RimObj.Rotation) * VbrHgt)
                        RotY = (Math.Sin(RimObj.Rotation) * 0.0) + (Math.Cos(RimObj.Rotation) * VbrHgt)
                        VecHgt = New Vector3d(RotX, RotY, 0.0)
                    End If
                    RimObj.Orientation = New CoordinateSystem3d(RimOrg, VecWid, VecHgt)
                End Using
                SetPoints = True
            Case "AcDbSolid"
                Using SldObj As Solid = ChkOid.GetObject(OpenMode.ForWrite)
                    For VtxIdx = 0 To 3
                        ' Four corner points, indices 0 to 3, in the same order GetPoints read
                        ' them.
                        SldObj.SetPointAt(VtxIdx, PntLst(VtxIdx))
                    Next
                End Using
                SetPoints = True
            Case "AcDbSpline"
                Using SplObj As Spline = ChkOid.GetObject(OpenMode.ForWrite)
                    ' Only existing fit points are moved; a spline with none is unchanged, yet the
                    ' function still returns True.
                    For VtxIdx = 0 To SplObj.NumFitPoints - 1
                        SplObj.SetFitPointAt(VtxIdx, PntLst(VtxIdx))
                    Next
                End Using
                SetPoints = True
            Case "AcDbText"
                Using TxtObj As DBText = ChkOid.GetObject(OpenMode.ForWrite)
                    TxtObj.Position = PntLst(0)
                    TxtObj.AlignmentPoint = PntLst(1)
                    ' The height is the distance from point 0 to point 2, the inverse of the
                    ' height point built in GetPoints.
                    TxtObj.Height = SupGenMath.Distance(PntLst(0), PntLst(2), False)
                End Using
                SetPoints = True
        End Select
    End Function


    Public Sub CheckAdd(ByVal ChkLst As List(Of ObjectId), ByVal AddOid As ObjectId)
        ' Contains is a linear scan, so each call costs O(n) but keeps the list free of
        ' duplicates.
        If ChkLst.Contains(AddOid) = False Then ChkLst.Add(AddOid)
    End Sub

    'Process a Polyline Vertex List from Line and Arc Entity Segments
    Public Function ToPolyline(ByVal ChkLst As List(Of ObjectId)) As Polyline
        ' Only Arc and Line ids become segments and all others are skipped. At least one must be
        ' present, or SegLst(0) below throws.
        Dim SegLst As New List(Of Segment)
        Dim PrcCrv As Entity, PrcOid As ObjectId
        Dim PrcArc As Arc, ArcBlg As Double
        Dim PrcLin As Line
        For Each PrcOid In ChkLst
            PrcCrv = PrcOid.GetObject(OpenMode.ForRead)
            If TypeOf PrcCrv Is Arc Then
                PrcArc = CType(PrcCrv, Arc)
                ' An arc segment keeps the arc's start-to-end direction together with the bulge
                ' computed by SupExtArc.Bulge.
                ArcBlg = SupExtArc.Bulge(PrcArc)
                SegLst.Add(New Segment(PrcArc.StartPoint, PrcArc.EndPoint, ArcBlg))
            ElseIf TypeOf PrcCrv Is Line Then
                PrcLin = CType(PrcCrv, Line)
                SegLst.Add(New Segment(PrcLin.StartPoint, PrcLin.EndPoint, 0.0))
            End If
        Next
        Dim SgmLst As New List(Of Segment)
        ' The chain is seeded with the first segment; each pass of the loop below grows it at
        ' either end by one remaining segment.
        SgmLst.Add(SegLst(0))
        SegLst.RemoveAt(0)
        Dim LstEnd As Boolean = False
        Dim PlySgm As Segment, LstSgm As Segment, MtcIdx As Integer
        Dim FrsSgm As Segment, FrsPnt As Point3d, LstPnt As Point3d
        Dim NxtIdx As Integer, NxtPnt As Point3d
        While LstEnd = False
            MtcIdx = -1
            FrsSgm = SgmLst(0) 'First Segment
            LstSgm = SgmLst(SgmLst.Count - 1) 'Last Segment
            FrsPnt = FrsSgm.BegPnt 'First Point
            LstPnt = LstSgm.EndPnt 'Last Point
            For NxtIdx = 0 To SegLst.Count - 1
                PlySgm = SegLst(NxtIdx) 'Polyline Segment Check
                NxtPnt = PlySgm.EndPnt
                ' Each pass rescans from index 0 and takes the first of four matches. Case 1: the
                ' segment ends at the chain start, so it is prepended. Case 2: it begins at the
                ' chain end, so it is appended. Cases 3 and 4 do the same with the segment
                ' reversed. For example, chain (0,0)-(1,0) plus segment (0,1)-(1,1) takes case 4
                ' after (1,0)-(1,1) was appended.
                If SupExtPoint3d.FuzzEquals(NxtPnt, FrsPnt, True) Then '1
                    SgmLst.Insert(0, PlySgm) : MtcIdx = NxtIdx : Exit For
                End If
                NxtPnt = PlySgm.BegPnt
                If SupExtPoint3d.FuzzEquals(NxtPnt, LstPnt, True) Then '2
                    SgmLst.Add(PlySgm) : MtcIdx = NxtIdx : Exit For
                End If
                NxtPnt = PlySgm.BegPnt
                If SupExtPoint3d.FuzzEquals(NxtPnt, FrsPnt, True) Then '3
                    SgmLst.Insert(0, PlySgm.Reversed) : MtcIdx = NxtIdx : Exit For
                End If
                NxtPnt = PlySgm.EndPnt
                If SupExtPoint3d.FuzzEquals(NxtPnt, LstPnt, True) Then '4
                    SgmLst.Add(PlySgm.Reversed) : MtcIdx = NxtIdx : Exit For
                End If
            Next
            ' A pass with no match ends the loop, so segments that never touch the chain are
            ' silently left out of the result.
            If MtcIdx > -1 Then 'Match Found
                SegLst.RemoveAt(MtcIdx)
                If SegLst.Count = 0 Then LstEnd = True
            Else 'No Match Found
                LstEnd = True
            End If
        End While
        ' A chain of a single segment returns Nothing instead of a polyline.
        If SgmLst.Count > 1 Then
            Dim PrcPly As New Polyline(SgmLst.Count)
            PrcPly.SetDatabaseDefaults()
            For SgmIdx = 0 To SgmLst.Count - 1
                PlySgm = SgmLst(SgmIdx)
                ' Each segment adds its start vertex with its own bulge and zero widths, and the
                ' last one also adds its end vertex, so 3 segments give 4 vertices.
                PrcPly.AddVertexAt(SgmIdx, SupExtPoint3d.To2D(PlySgm.BegPnt), PlySgm.BulFac, 0.0, 0.0)
                If SgmIdx = SgmLst.Count - 1 Then
                    PrcPly.AddVertexAt(SgmIdx + 1, SupExtPoint3d.To2D(PlySgm.EndPnt), 0.0, 0.0, 0.0)
                End If
            Next
            ' Closure uses Equals rather than FuzzEquals. When the chain returns to its start, the
            ' duplicate last vertex is removed and Closed is set, so a 4-sided loop ends with 4
            ' vertices.
            If SgmLst(SgmLst.Count - 1).EndPnt.Equals(SgmLst(0).BegPnt) Then
                PrcPly.RemoveVertexAt(PrcPly.NumberOfVertices - 1)
                PrcPly.Closed = True
            End If
            ' The new polyline is returned without being added to any database.
            Return PrcPly
        Else
            Return Nothing
        End If
    End Function

    Public Function ToCollection(ByVal ChkLst As List(Of ObjectId)) As ObjectIdCollection
        If ChkLst.Count > 0 Then
            ' An empty list gives an empty collection through the parameterless constructor.
            Return New ObjectIdCollection(ChkLst.ToArray)
        Else
            Return New ObjectIdCollection
        End If
    End Function

    Public Function ToArray(ByVal ChkCol As ObjectIdCollection) As ObjectId()
        ' Built by way of ToList, so the array keeps the collection's order.
        Return SupExtObjectId.ToList(ChkCol).ToArray
    End Function

    Public Function ToList(ByVal ChkCol As ObjectIdCollection) As List(Of ObjectId)
        Dim OidLst As New List(Of ObjectId)
        Dim PrcOid As ObjectId
        ' Copies in enumeration order; the result is a separate list, so changing it leaves the
        ' collection as it was.
        For Each PrcOid In ChkCol
            OidLst.Add(PrcOid)
        Next
        Return OidLst
    End Function

End Module
