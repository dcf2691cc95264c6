Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

''' <summary>Block definition helpers: append entities, empty a block, draw order, attribute tags.</summary>
Public Module SupExtBlockRec

    ''' <summary>Appends a circle.</summary>
    Public Function AddCircle(ByVal BlkRec As BlockTableRecord, ByVal CenPnt As Point3d, ByVal Radius As Double) As Circle
        Dim CirObj As New Circle(CenPnt, Vector3d.ZAxis, Radius)
        CirObj.SetDatabaseDefaults(BlkRec.Database)
        Append(BlkRec, CirObj)
        Return CirObj
    End Function

    ''' <summary>Appends a hatch bounded by the closed vertex list.</summary>
    Public Function AddHatch(ByVal BlkRec As BlockTableRecord, ByVal VrtLst As List(Of Point3d), ByVal Pattern As String,
                             ByVal Scale As Double, ByVal Angle As Double, ByVal PatDouble As Boolean,
                             Optional ByVal Associative As Boolean = False) As Hatch
        Dim HatObj As New Hatch
        HatObj.SetDatabaseDefaults(BlkRec.Database)
        Append(BlkRec, HatObj)
        FillHatch(HatObj, VrtLst, Pattern, Scale, Angle, PatDouble, Associative)
        Return HatObj
    End Function

    ''' <summary>Appends a raster image of ImgDef with its lower left at InsPnt, Width x Height.</summary>
    Public Function AddImage(ByVal BlkRec As BlockTableRecord, ByVal ImgDef As RasterImageDef, ByVal InsPnt As Point3d,
                             ByVal Width As Double, ByVal Height As Double) As RasterImage
        Dim ImgObj As New RasterImage
        ImgObj.SetDatabaseDefaults(BlkRec.Database)
        ImgObj.ImageDefId = ImgDef.ObjectId
        ImgObj.Orientation = New CoordinateSystem3d(InsPnt, New Vector3d(Width, 0, 0), New Vector3d(0, Height, 0))
        Append(BlkRec, ImgObj)
        ImgObj.AssociateRasterDef(ImgDef)
        ImgObj.ShowImage = True
        Return ImgObj
    End Function

    ''' <summary>
    ''' Inserts BlkDef into BlkRec with its attributes; values come from AttVal by tag
    ''' (case-insensitive), the others keep the definition's default text.
    ''' </summary>
    Public Function AddInsert(ByVal BlkRec As BlockTableRecord, ByVal BlkDef As BlockTableRecord, ByVal InsPnt As Point3d,
                              ByVal Scale As Double, ByVal Rotation As Double,
                              ByVal AttVal As Dictionary(Of String, String)) As BlockReference
        Dim BlkRef As New BlockReference(InsPnt, BlkDef.ObjectId)
        BlkRef.SetDatabaseDefaults(BlkRec.Database)
        BlkRef.ScaleFactors = New Scale3d(Scale, Scale, Scale)
        BlkRef.Rotation = Rotation
        SupExtDatabase.InTrn(BlkRec.Database, Sub(Trn)
            AppendIn(Trn, BlkRec, BlkRef)
            For Each EntOid As ObjectId In BlkDef
                Dim AttDef As AttributeDefinition = TryCast(Trn.GetObject(EntOid, OpenMode.ForRead), AttributeDefinition)
                If AttDef Is Nothing OrElse AttDef.Constant Then Continue For
                Dim AttRef As New AttributeReference
                AttRef.SetAttributeFromBlock(AttDef, BlkRef.BlockTransform)
                If AttVal IsNot Nothing Then
                    For Each Kvp As KeyValuePair(Of String, String) In AttVal
                        If String.Equals(Kvp.Key, AttDef.Tag, StringComparison.OrdinalIgnoreCase) Then
                            AttRef.TextString = If(Kvp.Value, "")
                            Exit For
                        End If
                    Next
                End If
                BlkRef.AttributeCollection.AppendAttribute(AttRef)
                Trn.AddNewlyCreatedDBObject(AttRef, True)
            Next
        End Sub)
        Return BlkRef
    End Function

    ''' <summary>Appends a line and returns its id.</summary>
    Public Function AddLine(ByVal BlkRec As BlockTableRecord, ByVal StrPnt As Point3d, ByVal EndPnt As Point3d) As ObjectId
        Dim LinObj As New Line(StrPnt, EndPnt)
        LinObj.SetDatabaseDefaults(BlkRec.Database)
        Return Append(BlkRec, LinObj)
    End Function

    ''' <summary>Appends a lightweight polyline through VrtLst with optional bulges.</summary>
    Public Function AddLwPolyline(ByVal BlkRec As BlockTableRecord, ByVal VrtLst As List(Of Point3d),
                                  Optional ByVal BlgLst As List(Of Double) = Nothing) As Polyline
        Dim PliObj As Polyline = MakePolyline(VrtLst, BlgLst)
        PliObj.SetDatabaseDefaults(BlkRec.Database)
        Append(BlkRec, PliObj)
        Return PliObj
    End Function

    ''' <summary>Appends an MText (Width 0 = no wrapping) and returns its id.</summary>
    Public Function AddMtext(ByVal BlkRec As BlockTableRecord, ByVal InsPnt As Point3d, ByVal Width As Double,
                             ByVal Attach As AttachmentPoint, ByVal Contents As String) As ObjectId
        Dim MtxObj As New MText
        MtxObj.SetDatabaseDefaults(BlkRec.Database)
        MtxObj.Location = InsPnt
        MtxObj.Width = Width
        MtxObj.Attachment = Attach
        MtxObj.Contents = If(Contents, "")
        Return Append(BlkRec, MtxObj)
    End Function

    ''' <summary>Appends a 2-D solid from 3 or 4 corner points (in the Solid's corner order).</summary>
    Public Function AddSolid(ByVal BlkRec As BlockTableRecord, ByVal CorLst As List(Of Point3d)) As Solid
        Dim SolObj As Solid = MakeSolid(CorLst)
        SolObj.SetDatabaseDefaults(BlkRec.Database)
        Append(BlkRec, SolObj)
        Return SolObj
    End Function

    ''' <summary>
    ''' Draws the vector strings of ExcelXmlDriver:
    ''' "PL,aci,width,T|F,x,y,..." polyline (T = closed); "SO,aci,x,y,x,y,x,y[,x,y]" solid;
    ''' "DO,aci,cx,cy,inner,outer" donut; "TL,aci,attach,height,rotation(deg),width,x,y,text" MText;
    ''' "LL,aci,x1,y1,x2,y2[,width]" line.
    ''' </summary>
    Public Sub AddStrings(ByVal BlkRec As BlockTableRecord, ByVal VecLst As List(Of String))
        For Each VecStr As String In VecLst
            If String.IsNullOrEmpty(VecStr) Then Continue For
            Dim Prt() As String = VecStr.Split(","c)
            If Prt.Length < 2 Then Continue For
            Dim Aci As Short = CShort(Num(Prt(1)))
            Dim Ent As Entity = Nothing
            Select Case Prt(0).Trim.ToUpperInvariant
                Case "PL"
                    If Prt.Length < 4 Then Continue For
                    Dim Pli As Polyline = MakePolyline(PointsFrom(Prt, 4), Nothing)
                    Pli.ConstantWidth = Num(Prt(2))
                    Pli.Closed = Prt(3).Trim.ToUpperInvariant = "T"
                    Ent = Pli
                Case "SO"
                    Dim Pts As List(Of Point3d) = PointsFrom(Prt, 2)
                    If Pts.Count < 3 Then Continue For
                    Ent = MakeSolid(Pts)
                Case "DO"
                    If Prt.Length < 6 Then Continue For
                    Dim CenPnt As New Point3d(Num(Prt(2)), Num(Prt(3)), 0)
                    Dim InrDia As Double = Num(Prt(4))
                    Dim OutDia As Double = Num(Prt(5))
                    Dim Rad As Double = (InrDia + OutDia) / 4
                    Dim Pts As New List(Of Point3d) From {New Point3d(CenPnt.X - Rad, CenPnt.Y, 0), New Point3d(CenPnt.X + Rad, CenPnt.Y, 0)}
                    Dim Pli As Polyline = MakePolyline(Pts, New List(Of Double) From {1.0, 1.0})
                    Pli.ConstantWidth = (OutDia - InrDia) / 2
                    Pli.Closed = True
                    Ent = Pli
                Case "TL"
                    If Prt.Length < 9 Then Continue For
                    Dim Mtx As New MText
                    Mtx.SetDatabaseDefaults(BlkRec.Database)
                    Mtx.Attachment = CType(CInt(Num(Prt(2))), AttachmentPoint)
                    Mtx.TextHeight = Num(Prt(3))
                    Mtx.Rotation = SupGenDouble.ToRadians(Num(Prt(4)))
                    Mtx.Width = Num(Prt(5))
                    Mtx.Location = New Point3d(Num(Prt(6)), Num(Prt(7)), 0)
                    ' The text is the rest of the string and may hold commas itself.
                    Mtx.Contents = String.Join(",", Prt, 8, Prt.Length - 8)
                    Ent = Mtx
                Case "LL"
                    If Prt.Length < 6 Then Continue For
                    Dim Pts As New List(Of Point3d) From {New Point3d(Num(Prt(2)), Num(Prt(3)), 0), New Point3d(Num(Prt(4)), Num(Prt(5)), 0)}
                    Dim Pli As Polyline = MakePolyline(Pts, Nothing)
                    If Prt.Length > 6 Then Pli.ConstantWidth = Num(Prt(6))
                    Ent = Pli
            End Select
            If Ent Is Nothing Then Continue For
            If Not TypeOf Ent Is MText Then Ent.SetDatabaseDefaults(BlkRec.Database)
            Ent.ColorIndex = Aci
            Append(BlkRec, Ent)
        Next
    End Sub

    ''' <summary>Erases every entity of the block definition.</summary>
    <Extension()>
    Public Sub EmptyContents(ByVal BlkRec As BlockTableRecord, Optional ByVal Keep As Object = Nothing)
        SupExtDatabase.InTrn(BlkRec.Database, Sub(Trn)
            Dim OidLst As New List(Of ObjectId)
            For Each EntOid As ObjectId In BlkRec
                If Not EntOid.IsErased Then OidLst.Add(EntOid)
            Next
            For Each EntOid As ObjectId In OidLst
                Dim Obj As DBObject = Trn.GetObject(EntOid, OpenMode.ForWrite)
                Obj.Erase()
            Next
        End Sub)
    End Sub

    ''' <summary>Moves entity EntOid to the bottom of the block's draw order.</summary>
    <Extension()>
    Public Sub MoveToBottom(ByVal BlkRec As BlockTableRecord, ByVal EntOid As ObjectId)
        SupExtDatabase.InTrn(BlkRec.Database, Sub(Trn)
            Dim DrwOrd As DrawOrderTable = Trn.GetObject(BlkRec.DrawOrderTableId, OpenMode.ForWrite)
            Dim OidCol As New ObjectIdCollection
            OidCol.Add(EntOid)
            DrwOrd.MoveToBottom(OidCol)
        End Sub)
    End Sub

    ''' <summary>Tags of the (non-constant) attribute definitions, in definition order.</summary>
    Public Function TagList(ByVal BlkRec As BlockTableRecord) As List(Of String)
        Dim Res As New List(Of String)
        SupExtDatabase.InTrn(BlkRec.Database, Sub(Trn)
            For Each EntOid As ObjectId In BlkRec
                Dim AttDef As AttributeDefinition = TryCast(Trn.GetObject(EntOid, OpenMode.ForRead), AttributeDefinition)
                If AttDef Is Nothing OrElse AttDef.Constant Then Continue For
                If Not Res.Contains(AttDef.Tag) Then Res.Add(AttDef.Tag)
            Next
        End Sub)
        Return Res
    End Function

    ' Sets pattern and boundary of a hatch (the hatch may or may not be in a database yet).
    Friend Sub FillHatch(ByVal HatObj As Hatch, ByVal VrtLst As List(Of Point3d), ByVal Pattern As String,
                         ByVal Scale As Double, ByVal Angle As Double, ByVal PatDouble As Boolean, ByVal Associative As Boolean)
        If String.IsNullOrEmpty(Pattern) OrElse Pattern.Trim.Length = 0 Then Pattern = "SOLID"
        HatObj.PatternScale = If(Scale > 0, Scale, 1.0)
        HatObj.PatternAngle = Angle
        HatObj.PatternDouble = PatDouble
        HatObj.SetHatchPattern(HatchPatternType.PreDefined, Pattern.Trim.ToUpperInvariant)
        HatObj.Associative = Associative
        Dim PntCol As New List(Of Point2d)
        Dim BlgCol As New List(Of Double)
        For Each VrtPnt As Point3d In VrtLst
            PntCol.Add(New Point2d(VrtPnt.X, VrtPnt.Y))
            BlgCol.Add(0.0)
        Next
        ' The loop is closed by repeating the first vertex.
        If VrtLst.Count > 0 AndAlso Not VrtLst(0).IsEqualTo(VrtLst(VrtLst.Count - 1)) Then
            PntCol.Add(New Point2d(VrtLst(0).X, VrtLst(0).Y))
            BlgCol.Add(0.0)
        End If
        HatObj.AppendLoop(HatchLoopTypes.Outermost, PntCol, BlgCol)
        If VrtLst.Count > 0 Then HatObj.Elevation = VrtLst(0).Z
        HatObj.EvaluateHatch(True)
    End Sub

    ' A lightweight polyline (not in a database) through the points, with optional bulges.
    Friend Function MakePolyline(ByVal VrtLst As List(Of Point3d), ByVal BlgLst As List(Of Double)) As Polyline
        Dim PliObj As New Polyline
        For Idx As Integer = 0 To VrtLst.Count - 1
            Dim Blg As Double = 0
            If BlgLst IsNot Nothing AndAlso Idx < BlgLst.Count Then Blg = BlgLst(Idx)
            PliObj.AddVertexAt(Idx, New Point2d(VrtLst(Idx).X, VrtLst(Idx).Y), Blg, 0, 0)
        Next
        If VrtLst.Count > 0 Then PliObj.Elevation = VrtLst(0).Z
        Return PliObj
    End Function

    ' A 2-D solid (not in a database) from 3 or 4 corners.
    Friend Function MakeSolid(ByVal CorLst As List(Of Point3d)) As Solid
        If CorLst.Count >= 4 Then Return New Solid(CorLst(0), CorLst(1), CorLst(2), CorLst(3))
        Return New Solid(CorLst(0), CorLst(1), CorLst(2), CorLst(2))
    End Function

    ' Appends Ent to BlkRec in the top transaction (or an own one) and returns its id.
    Private Function Append(ByVal BlkRec As BlockTableRecord, ByVal Ent As Entity) As ObjectId
        Return SupExtDatabase.InTrn(BlkRec.Database, Function(Trn) AppendIn(Trn, BlkRec, Ent))
    End Function

    Private Function AppendIn(ByVal Trn As Transaction, ByVal BlkRec As BlockTableRecord, ByVal Ent As Entity) As ObjectId
        If Not BlkRec.IsWriteEnabled Then BlkRec.UpgradeOpen()
        Dim Res As ObjectId = BlkRec.AppendEntity(Ent)
        Trn.AddNewlyCreatedDBObject(Ent, True)
        Return Res
    End Function

    ' Points from pairs of numbers starting at index First; empty parts are skipped.
    Private Function PointsFrom(ByVal Prt() As String, ByVal First As Integer) As List(Of Point3d)
        Dim Nums As New List(Of Double)
        For Idx As Integer = First To Prt.Length - 1
            If Prt(Idx).Trim.Length > 0 Then Nums.Add(Num(Prt(Idx)))
        Next
        Dim Res As New List(Of Point3d)
        For Idx As Integer = 0 To Nums.Count - 2 Step 2
            Res.Add(New Point3d(Nums(Idx), Nums(Idx + 1), 0))
        Next
        Return Res
    End Function

    ' Number in invariant notation (0 when unreadable).
    Private Function Num(ByVal Txt As String) As Double
        Dim Val As Double
        If Double.TryParse(Txt.Trim, NumberStyles.Float, CultureInfo.InvariantCulture, Val) Then Return Val
        Return 0
    End Function

End Module
