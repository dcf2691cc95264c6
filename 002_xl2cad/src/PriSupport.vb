' Rebuilds the contents of block definitions from linked spreadsheet ranges and refreshes those
' links on demand. UpdateDrawing picks block references that carry DSTP_XL2CAD extended data, puts
' those whose link option and workbook timestamp call for an update into the shared AppPrcLst, and
' then calls UpdateCollection. UpdateCollection loads each link's style file into the module-wide
' StySet and redraws the referenced block definition in one of two ways. In ActiveX mode, Excel
' writes a binary record file that the first DrawToBlock decodes into entities; in Direct mode, an
' .xlsx range is read into TableData, which the second DrawToBlock lays out as a grid of fills,
' borders and text. Both drawing paths turn stored color integers into AutoCAD colors through
' Value2Color, and because StySet persists between calls, a link whose style file is missing is
' drawn with whatever settings were loaded last.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports xl2cad.AppSupport
Imports xl2cad.ExcelXmlDriver

Module PriSupport

#Region "Declarations"

    Public AppOidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Style settings as name/value strings, replaced by UpdateCollection from a style file before
    ''' each link is drawn and read throughout the table overload of DrawToBlock. Most keys are
    ''' checked with HasValidKey first. PolyThinFac, PolyMedFac, PolyThickFac and FntPadPt are read
    ''' directly with Item, so Dictionary throws KeyNotFoundException when a drawn border weight or
    ''' any cell text needs a key the loaded style lacks.
    ''' </summary>
    Public StySet As Dictionary(Of String, String)
    Const DemMin As Integer = 2
    Const DemMax As Integer = 9

#End Region

#Region "Routines - Draw"

#Region "Routines - Draw - Metafile"
    ''' <summary>
    ''' Decodes a binary record file into entities inside the block definition BlkOid and returns
    ''' True once the end record is reached. Each record starts with an Int16 type code, followed by
    ''' that type's fields in a fixed order. Strings are stored as an Int16 character count followed
    ''' by that many characters. Every field of a record must be read, in order, or the next type
    ''' code is taken from the middle of data. Any read or drawing error is thrown out of the method
    ''' rather than returned as False.
    ''' </summary>
    Public Function DrawToBlock(FilNam As String, BlkOid As ObjectId) As Boolean

        Dim TmpFil As String
        Dim TrmFil As String
        Dim TmpBlk As BlockTableRecord
        Dim OutExt As Extents3d
        Dim Status As Boolean
        Dim EofStr As String
        Dim FilSiz As Long
        Dim RecTyp As Integer
        Dim Dtbse As Database
        Dim StyDic As Dictionary(Of String, ObjectId)
        '
        Dim LinNod As Line
        Dim LinBgn As Point3d
        Dim LinEnd As Point3d
        Dim ObjCol As Color
        Dim LinLyr As String
        Dim LinTyp As String
        Dim LinWgt As LineWeight
        Dim LinNam As String
        Dim LinX1 As Double
        Dim LinY1 As Double
        Dim LinX2 As Double
        Dim LinY2 As Double
        '
        Dim PolNod As Polyline
        Dim PolCnt As Integer
        Dim PolVrc As List(Of Point3d)
        Dim PolLpp As Polyline
        Dim PolWid As Double
        Dim PolCls As Integer
        Dim PolStr As Integer
        Dim PolLyr As String
        Dim PolTyp As String
        '
        Dim MtxLoc As Point3d
        Dim MtxWrp As Double
        Dim MtxHgt As Double
        Dim MtxAtc As Integer
        Dim MtxRot As Double
        Dim MtxDRC As Integer
        Dim MtxStp As Integer
        Dim MtxFnt As String
        Dim MtxFrm As String
        Dim MtxStr As String
        Dim FilStr As String
        Dim StyStr As String
        Dim MtxNod As MText
        Dim MtxClr As Color
        Dim MtxLyr As String
        '
        Dim SndLay As Boolean
        Dim SndLyr As String
        '
        Dim SldCRs As List(Of Point3d)
        Dim VrcLst As List(Of Point3d)
        Dim SldCrn As Point3d
        Dim SolNod As Solid
        Dim HchNod As Hatch
        Dim HchName As String
        Dim HchAngl As Double
        Dim HchDblh As Integer
        Dim LopCrn As Integer
        Dim RegObj As DBObject
        '
        Dim HchScal As Double
        '
        Dim ClsPnt As Point3d
        Dim ClsRds As Double
        Dim ClsNod As Circle
        Dim ClsColr As Color
        Dim ClsLayr As String
        Dim ClsTypn As String
        Dim ClsLwgt As LineWeight
        '
        Dim ImgNod As RasterImage
        Dim ImgDef As RasterImageDef
        Dim ImgNam As String
        Dim ImgScl As Double
        Dim ImgLay As String
        Dim ImgCol As Color
        Dim ImgPos As Point3d
        Dim ImgWid As Double
        Dim ImgHgt As Double
        Dim ImgRes As Integer
        '
        Dim WmfNam As String
        Dim WmfPos As Point3d
        Dim WmfAng As Double
        Dim WmfWid As Double
        Dim WmfHgt As Double
        Dim WmfLst As List(Of Entity)
        '
        Dim LopMul As Double
        Dim LopMv1 As Double
        Dim LopMv2 As Double
        Dim LopExt As Extents3d
        Dim LopObj As Entity
        Dim LopSrc As Entity
        Dim LopVex As Vector3d
        Dim DelNam As String
        '
        Status = False
        RecTyp = 0
        Dim FilLst As New List(Of String)
        '
        Dtbse = ActDbs()
        ' Maps text style names to their ids in the active database, so type 3 records can name a
        ' style by its name.
        StyDic = StyleDictionary(Dtbse)
        OutExt = New Extents3d
        '
        TmpBlk = BlkOid.GetObject(OpenMode.ForWrite)
        EmptyContents(TmpBlk)
        '
        TmpFil = FilNam
        '
        Using RecFil As BinaryReader = _
                       New BinaryReader(File.Open(TmpFil, FileMode.Open))
            '
            Do While (RecTyp <> 999)
                ' Type codes 1 to 8 each read a payload; 999 ends the loop and reads nothing more.
                ' Any other code reads no payload, so the following bytes are taken as the next
                ' type code. A file that ends before a 999 record makes ReadInt16 throw
                ' EndOfStreamException.
                RecTyp = RecFil.ReadInt16
                Select Case RecTyp
                    ' Line record: x1, y1, x2, y2 as Doubles, an Int32 color, a layer name string,
                    ' a linetype name string and a Single lineweight. Z is always 0, so every
                    ' entity from this file lies in the XY plane.
                    Case 1
                        LinX1 = RecFil.ReadDouble
                        LinY1 = RecFil.ReadDouble
                        LinX2 = RecFil.ReadDouble
                        LinY2 = RecFil.ReadDouble
                        LinBgn = New Point3d(LinX1, LinY1, 0)
                        LinEnd = New Point3d(LinX2, LinY2, 0)
                        ' AddLine hands back an ObjectId, hence GetObject for write; AddLwPolyline
                        ' and the other helpers below hand back the entity itself.
                        LinNod = SupExtBlockRec.AddLine(TmpBlk, LinBgn, LinEnd).GetObject(OpenMode.ForWrite)
                        LinNod.Color = Value2Color(RecFil.ReadInt32)
                        ' The inner ReadInt16 is evaluated before ReadChars as its argument, which
                        ' is what makes the length-prefixed string format work. For example, a
                        ' count of 5 is followed by five characters of layer name. The resulting
                        ' layer id comes from LayerAdd.
                        LinNod.LayerId = LayerAdd(ActDbs, New String(RecFil.ReadChars(RecFil.ReadInt16)), -1)
                        LinNod.LinetypeId = LtypeAdd(ActDbs, New String(RecFil.ReadChars(RecFil.ReadInt16)))
                        ' The lineweight arrives as a Single and goes through CInt into the
                        ' LineWeight enum, whose values are hundredths of a millimetre. For
                        ' example, 25.0 becomes 25, that is, 0.25 mm.
                        LinNod.LineWeight = CInt(RecFil.ReadSingle)
                        OutExt.AddExtents(LinNod.GeometricExtents)
                        PolStr = 0

                    ' Polyline record: an Int16 vertex count, then that many X/Y Double pairs,
                    ' then a Single constant width, an Int16 closed flag, an Int32 color, a layer
                    ' string and a linetype string. A count of 0 gives an empty vertex list,
                    ' because the For loop runs from 0 to -1.
                    Case 2
                        PolVrc = New List(Of Point3d)
                        PolCnt = RecFil.ReadInt16
                        For LopCrn = 0 To PolCnt - 1
                            LinX1 = RecFil.ReadDouble
                            LinY1 = RecFil.ReadDouble
                            PolVrc.Add(New Point3d(LinX1, LinY1, 0))
                        Next
                        PolNod = SupExtBlockRec.AddLwPolyline(TmpBlk, PolVrc, Nothing)
                        PolNod.ConstantWidth = RecFil.ReadSingle
                        ' Only a flag value of exactly 1 closes the polyline; 0 or any other value
                        ' leaves it open.
                        PolCls = RecFil.ReadInt16
                        PolNod.Closed = IIf(PolCls = 1, True, False)
                        PolNod.Color = Value2Color(RecFil.ReadInt32)
                        PolNod.LayerId = LayerAdd(ActDbs, New String(RecFil.ReadChars(RecFil.ReadInt16)), -1)
                        PolNod.LinetypeId = LtypeAdd(ActDbs, New String(RecFil.ReadChars(RecFil.ReadInt16)))
                        OutExt.AddExtents(PolNod.GeometricExtents)
                        PolStr = 0

                    ' MText record: location X/Y, then width, height, Int16 attachment, rotation,
                    ' a first text string, an Int16 byte count to skip, a second text string, a
                    ' style name, an Int32 color, a layer string, an Int16 flag and one more
                    ' string.
                    Case 3
                        MtxLoc = New Point3d _
                                    _
                                      (RecFil.ReadDouble, _
                                       RecFil.ReadDouble, _
                                       0)
                        ' Created with width 0, TopLeft attachment and empty contents. These are
                        ' placeholders that the record's own width, height, attachment, rotation
                        ' and contents overwrite immediately below.
                        MtxNod = SupExtBlockRec.AddMText _
                                                   (TmpBlk, _
                                                    MtxLoc, _
                                                    0, _
                                                    AttachmentPoint.TopLeft, _
                                                    "").GetObject _
                                                                         (OpenMode.ForWrite)
                        MtxNod.Width = RecFil.ReadDouble
                        MtxNod.TextHeight = RecFil.ReadDouble
                        ' The Int16 is assigned straight to the AttachmentPoint enum, so 1 means
                        ' TopLeft through 9 for BottomRight.
                        MtxNod.Attachment = RecFil.ReadInt16
                        MtxNod.Rotation = RecFil.ReadDouble
                        MtxStr = New String(RecFil.ReadChars(RecFil.ReadInt16))
                        ' The skip count is read before Seek runs, so the offset is counted from
                        ' just after the count field. For example, a count of 12 jumps over 12
                        ' bytes that are never interpreted.
                        RecFil.BaseStream.Seek _
                               (RecFil.ReadInt16, _
                                SeekOrigin.Current)
                        ' A trailing MText paragraph break code is removed from the second part.
                        ' For example, "Total\P" becomes "Total", so the contents do not end with
                        ' an empty paragraph.
                        FilStr = New String(RecFil.ReadChars(RecFil.ReadInt16))
                        If FilStr.EndsWith("\P") Then FilStr = _
                                      FilStr.Substring _
                                                       (0, _
                                                        FilStr.Length - 2)
                        StyStr = New String(RecFil.ReadChars(RecFil.ReadInt16))
                        ' The final contents are the first string directly followed by the trimmed
                        ' second string, with no separator added between them.
                        MtxNod.Contents = MtxStr + FilStr
                        ' The style is applied only when the name passes IsValid and exists in the
                        ' drawing; otherwise the style AddMText gave the text stays. The VB And
                        ' evaluates both operands.
                        If IsValid(StyStr) And StyDic.ContainsKey(StyStr) Then _
                              MtxNod.TextStyleId = StyDic.Item(StyStr)
                        MtxNod.Color = Value2Color(RecFil.ReadInt32)
                        MtxNod.LayerId = LayerAdd(ActDbs, New String(RecFil.ReadChars(RecFil.ReadInt16)), -1)
                        ' This flag and the string after it are part of the record layout and must
                        ' be consumed, so the next type code is read at the right position.
                        SndLay = RecFil.ReadInt16 <> 0
                        SndLyr = New String(RecFil.ReadChars(RecFil.ReadInt16))
                        OutExt.AddExtents(MtxNod.GeometricExtents)
                        PolStr = 0

                    ' Solid record: four corner X/Y pairs, an Int32 color and a layer string. It
                    ' has no linetype or lineweight fields, unlike lines and circles. The corners
                    ' reach AddSolid in file order.
                    Case 4
                        SldCRs = New List(Of Point3d)
                        For LopCrn = 0 To 3
                            SldCrn = New Point3d _
                                           (RecFil.ReadDouble, _
                                            RecFil.ReadDouble, _
                                            0)
                            SldCRs.Add(SldCrn)
                        Next
                        SolNod = SupExtBlockRec.AddSolid _
                                                   (TmpBlk, _
                                                    SldCRs)
                        SolNod.Color = Value2Color(RecFil.ReadInt32)
                        SolNod.LayerId = LayerAdd(ActDbs, New String(RecFil.ReadChars(RecFil.ReadInt16)), -1)
                        OutExt.AddExtents(SolNod.GeometricExtents)
                        PolStr = 0

                    ' Hatch record: an Int16 vertex count and that many X/Y pairs for the
                    ' boundary, then the pattern name, a Single scale, a Double angle in degrees,
                    ' an Int16 double flag, an Int32 color and a layer string.
                    Case 5
                        VrcLst = New List(Of Point3d)
                        PolCnt = RecFil.ReadInt16
                        For LopCrn = 0 To PolCnt - 1
                            LinX1 = RecFil.ReadDouble
                            LinY1 = RecFil.ReadDouble
                            VrcLst.Add(New Point3d(LinX1, LinY1, 0))
                        Next
                        HchName = New String(RecFil.ReadChars(RecFil.ReadInt16))
                        HchScal = RecFil.ReadSingle
                        ' The file stores degrees; Deg2Rad converts them for the hatch API. For
                        ' example, 45 becomes about 0.7854 radians.
                        HchAngl = SupGenMath.Deg2Rad(RecFil.ReadDouble)
                        HchDblh = RecFil.ReadInt16
                        HchNod = SupExtBlockRec.AddHatch _
                                                   (TmpBlk, _
                                                    VrcLst, _
                                                    HchName, _
                                                    HchScal, _
                                                    HchAngl, _
                                                    HchDblh, _
                                                    False)
                        ' PatternDouble and PatternAngle are set again on the returned hatch from
                        ' the same record values. A flag of 1 means double hatching; every other
                        ' value means single.
                        HchNod.PatternDouble = _
                                      IIf(HchDblh = 1, _
                                          True, _
                                          False)
                        HchNod.PatternAngle = HchAngl
                        HchNod.Color = Value2Color(RecFil.ReadInt32)
                        HchNod.LayerId = LayerAdd(ActDbs, New String(RecFil.ReadChars(RecFil.ReadInt16)), -1)
                        OutExt.AddExtents _
                                          (HchNod.GeometricExtents)
                        PolStr = 0

                    ' Circle record: center X/Y as Doubles, a Single radius, an Int32 color, a
                    ' layer string, a linetype string and a Single lineweight.
                    Case 6
                        ClsPnt = New Point3d _
                                       _
                                         (RecFil.ReadDouble, _
                                          RecFil.ReadDouble, _
                                          0)
                        ClsRds = RecFil.ReadSingle
                        ClsNod = SupExtBlockRec.AddCircle(TmpBlk, ClsPnt, ClsRds)
                        ClsNod.Color = Value2Color(RecFil.ReadInt32)
                        ClsNod.LayerId = LayerAdd(ActDbs, New String(RecFil.ReadChars(RecFil.ReadInt16)), -1)
                        ClsNod.LinetypeId = LtypeAdd(ActDbs, New String(RecFil.ReadChars(RecFil.ReadInt16)))
                        ClsNod.LineWeight = CInt(RecFil.ReadSingle)
                        OutExt.AddExtents _
                                          (ClsNod.GeometricExtents)
                        PolStr = 0

                    ' Image record: a file name string, the insertion X/Y, then width and height.
                    ' It has no color or layer fields.
                    Case 7
                        ImgNam = New String(RecFil.ReadChars(RecFil.ReadInt16))
                        ImgPos = New Point3d _
                                           _
                                             (RecFil.ReadDouble, _
                                              RecFil.ReadDouble, _
                                              0)
                        ImgWid = RecFil.ReadDouble
                        ImgHgt = RecFil.ReadDouble
                        ImgDef = SupExtDatabase.ImageLoad(SupExtDatabase.ActDbs(), ImgNam)
                        ImgNod = SupExtBlockRec.AddImage(TmpBlk, ImgDef, ImgPos, ImgWid, ImgHgt)
                        ImgNod.SetDatabaseDefaults()
                        ' SetDatabaseDefaults runs first because it resets the entity's
                        ' properties. Setting layer 0 after it keeps that reset from overwriting
                        ' the layer.
                        ImgNod.LayerId = SupExtDatabase.ActDbs.LayerZero
                        OutExt.AddExtents _
                                          (ImgNod.GeometricExtents)
                        PolStr = 0

                    ' Metafile record: a file name string, the insertion X/Y, then the target
                    ' width and height for the imported geometry.
                    Case 8
                        WmfNam = New String(RecFil.ReadChars(RecFil.ReadInt16))
                        WmfPos = New Point3d _
                                           (RecFil.ReadDouble, _
                                            RecFil.ReadDouble, _
                                            0)
                        WmfWid = RecFil.ReadDouble
                        WmfHgt = RecFil.ReadDouble
                        ' When the named file is missing, nothing is drawn, but the name is still
                        ' added to FilLst further down.
                        If File.Exists(WmfNam) Then
                            WmfLst = GenMetafile.ImportWMF(WmfNam, 1)
                            If WmfLst.Count > 0 Then
                                LopExt = New Extents3d
                                For Each LopObj In WmfLst
                                    LopExt.AddExtents(LopObj.GeometricExtents)
                                Next
                                ' The scale is the mean of the height and width ratios, so the
                                ' aspect of the metafile is kept. For example, a 4 by 3 target
                                ' over imported extents 8 wide and 4 high gives 3/4 = 0.75 and 4/8
                                ' = 0.5, so the scale is 0.625.
                                LopMv1 = WmfHgt / SupExtExtents3d.Height(LopExt)
                                LopMv2 = WmfWid / SupExtExtents3d.Width(LopExt)
                                LopMul = SupGenDouble.Add(LopMv1, LopMv2)
                                LopMul = SupGenDouble.MultiplyBy(LopMul, 0.5)
                                For Each LopSrc In WmfLst
                                    LopVex = New Vector3d _
                                                   (WmfPos.X, _
                                                    WmfPos.Y, _
                                                    0)
                                    ' Scaling about the origin comes before the move, so the
                                    ' insertion offset itself is not scaled. For example, a point
                                    ' (2,1) at scale 0.5 becomes (1,0.5), and a move by (10,20)
                                    ' then gives (11,20.5).
                                    LopSrc.TransformBy(Matrix3d.Scaling(LopMul, New Point3d))
                                    LopSrc.TransformBy(Matrix3d.Displacement(LopVex))
                                    ' Each imported entity is appended to the block definition and
                                    ' registered with the current transaction in ActTrn, so it is
                                    ' committed with the rest.
                                    TmpBlk.AppendEntity(LopSrc)
                                    ActTrn.AddNewlyCreatedDBObject _
                                                                   (LopSrc, True)
                                    OutExt.AddExtents(LopSrc.GeometricExtents)
                                Next
                            End If
                        End If
                        ' Every metafile name seen is queued for deletion, whether or not it was
                        ' imported.
                        FilLst.Add(WmfNam)
                End Select
            Loop
            RecFil.Close()
            '
        End Using
        ' Status only becomes True after the loop has reached the 999 record, so the method either
        ' returns True or throws.
        Status = True
        '
        If FilLst.Count > 0 Then
            For Each DelNam In FilLst
                File.Delete(DelNam)
            Next
        End If
        '
        Return Status

    End Function
#End Region

#Region "Routines - Draw - Driver"
    ''' <summary>
    ''' Lays out TableData as a grid whose top-left corner is at the origin, with columns growing to
    ''' the right and rows growing downward, and returns True. It has no declared type, so the
    ''' result is an Object. Fills become solids or hatches, borders become polylines, and cell text
    ''' becomes MText. Solids, border polylines and text are collected first, same-colored solids
    ''' and matching border edges are merged, and only then are they appended; hatches are appended
    ''' at once. Images, free text, vector strings and an optional background follow, all driven by
    ''' StySet.
    ''' </summary>
    Public Function DrawToBlock _
                        (ByVal TblDat As TableData, _
                         ByVal BlkOid As ObjectId)

        Dim BlkTbl As BlockTableRecord
        Dim FntWgt As Double
        Dim DatAlg As Single
        Dim VerAlg As Single
        Dim MgnHor As Double
        Dim MgnVer As Double
        Dim WmfScl As Double
        Dim SldLst As List(Of Solid)
        Dim PolLst As List(Of Polyline)
        Dim MtxLst As List(Of MText)
        Dim HchAng As Double
        Dim HchSty As String
        Dim HchFac As Single
        Dim OutExt As New Extents3d
        Dim PolWid As Integer
        Dim PolCrn As Integer
        Dim PadTxt As Double
        Dim StyDem As Integer
        Dim StyDic As Dictionary(Of String, ObjectId)
        Dim CelWth As Double
        Dim CelHgt As Double
        Dim PolVrc As List(Of Point3d)
        Dim SldNod As Solid
        Dim HchDblh As Boolean
        Dim HchNod As Hatch
        Dim PolNod As Polyline
        Dim PolLpp As Polyline
        Dim FntPad As Double
        Dim FntStr As String
        Dim MtxNod As MText
        Dim ImgDef As RasterImageDef
        Dim ImgPos As Point3d
        '
        BlkTbl = BlkOid.GetObject(OpenMode.ForWrite)
        ' Like the record-file overload, the block definition is passed to EmptyContents before
        ' anything is added.
        EmptyContents(BlkTbl)
        '
        WmfScl = 0.65
        If HasValidKey(StySet, "FntScale") Then WmfScl = SupExtStrings.ToDouble(StySet.Item("FntScale"))
        '
        PolWid = 0
        PolCrn = 0
        ' Fixed inset of cell text from the cell edges, in drawing units, used by every alignment
        ' case below.
        PadTxt = 0.035
        SldLst = New List(Of Solid)
        PolLst = New List(Of Polyline)
        MtxLst = New List(Of MText)
        '
        Dim InsHor As Double = 0.0#
        Dim InsVer As Double = 0.0#
        Dim MovHor As Double
        ' MovVer is the top edge of the current row. It has no initializer, so as a local Double
        ' it starts at 0.0: the first row's top lies at y = 0 and every later row lies below it.
        Dim MovVer As Double
        '
        SupExtEditor.ProgressInit _
                                  (SupExtEditor.ActEdt, _
                                   "Generating:", _
                                   TblDat.RowHgt.Count)
        '
        For RowCrn As Integer = _
                                 1 _
      To TblDat.RowHgt.Count
            ' InsHor is the left edge of the current column and goes back to 0 at the start of
            ' every row. Rows and columns are walked 1-based, and the progress meter is bumped
            ' once per row.
            InsHor = 0
            '
            StyDem = 0
            ' StyDem counts how many of the four font override keys are present, from 0 to 4. Zero
            ' means the FontProp setting decides the font code, and anything higher means the
            ' override styles do.
            If HasValidKey(StySet, "FntOvrNormal") Then StyDem += 1
            If HasValidKey(StySet, "FntOvrItalic") Then StyDem += 1
            If HasValidKey(StySet, "FntOvrBold") Then StyDem += 1
            If HasValidKey(StySet, "FntOvrBoldItalic") Then StyDem += 1
            ' The text style dictionary is rebuilt for each row and used for the font overrides
            ' below.
            StyDic = SupExtDatabase.StyleDictionary(SupExtDatabase.ActDbs)
            '
            For ColCrn As Integer = _
                                     1 _
                  To TblDat.ColWid.Count
                ' Every cell in CelLst is tested at every grid position, so the work grows with
                ' rows times columns times cells. All cells sharing one position are drawn. A cell
                ' whose RowPos or ColPos lies outside the grid is never reached.
                For Each TblCel As CellData In TblDat.CelLst
                    If TblCel.RowPos = RowCrn _
                  And TblCel.ColPos = ColCrn Then
                        CelWth = 0
                        For ColCrz As Integer = _
                                                 1 _
                              To TblCel.ColSpn
                            ' Rows and columns are 1-based, but ColWid and RowHgt are 0-based.
                            ' Example: a cell in column 2 spanning 3 adds ColWid(1), ColWid(2) and
                            ' ColWid(3). Column spans are clipped at the last column, like row
                            ' spans.
                            If ColCrn + ColCrz - 2 < TblDat.ColWid.Count Then CelWth += _
                                   TblDat.ColWid _
                                                  (ColCrn + ColCrz - 2)
                        Next
                        '
                        CelHgt = 0
                        ' The row span is clipped like the column span. For example, in a 3-row
                        ' table a cell in row 3 with RowSpn 2 adds only RowHgt(2).
                        For RowCrz As Integer = _
                                                 1 _
                              To TblCel.RowSpn
                            If RowCrn + RowCrz - 2 < TblDat.RowHgt.Count Then CelHgt += _
                                   TblDat.RowHgt _
                                                 (RowCrn + RowCrz - 2)
                        Next
                        '
                        If HasValidKey(StySet, "FillData") Then If StySet.Item("FillData") = False Then TblCel.FilPat = "NONE"
                        '
                        If TblCel.FilPat.ToUpper <> "NONE" Then
                            ' The fill rectangle is bottom-left, top-left, top-right,
                            ' bottom-right. For example, InsHor 2, MovVer -1, CelWth 3 and CelHgt
                            ' 0.5 give (2,-1.5), (2,-1), (5,-1) and (5,-1.5). The same list serves
                            ' the solid and the hatch boundary.
                            PolVrc = New List(Of Point3d)
                            PolVrc.Add(New Point3d(InsHor, MovVer - CelHgt, 0))
                            PolVrc.Add _
                                    (New Point3d(InsHor, _
                                                 MovVer, _
                                                 0))
                            PolVrc.Add _
                                    (New Point3d _
                                                 (InsHor + CelWth, _
                                                  MovVer, _
                                                  0))
                            PolVrc.Add(New Point3d( _
                                            InsHor + CelWth, _
                                           MovVer - CelHgt, _
                                           0))
                            If TblCel.FilPat.ToUpper = "SOLID" Then
                                ' 16777215 decodes in Value2Color to RGB 255,255,255, so white
                                ' solid fills are not drawn.
                                If TblCel.FilCol <> 16777215 Then
                                    ' The corners are passed as 0, 1, 3, 2 because an AutoCAD
                                    ' Solid takes its third and fourth points in zigzag order.
                                    ' Passing them in perimeter order would draw a bow tie.
                                    SldNod = New Solid _
                                                   _
                                                     (PolVrc(0), _
                                                      PolVrc(1), _
                                                      PolVrc(3), _
                                                      PolVrc(2))
                                    ' SetDatabaseDefaults comes before the layer and color so it
                                    ' does not overwrite them. The solid is only kept in SldLst
                                    ' here, so it can be merged with neighbours before being
                                    ' appended.
                                    SldNod.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                                    SldNod.LayerId = SupExtDatabase.ActDbs.LayerZero
                                    SldNod.Color = Value2Color(TblCel.FilCol)
                                    OutExt.AddExtents _
                                                      (SldNod.GeometricExtents)
                                    Call SldLst.Add _
                                                    (SldNod)
                                End If
                            ElseIf TblCel.FilPat.ToUpper <> "NONE" Then
                                ' These are reset for each cell because the Select below does not
                                ' set every field in every case. A pattern name not listed leaves
                                ' HchSty empty.
                                HchSty = ""
                                HchAng = 0
                                HchDblh = False
                                HchFac = 0
                                ' The gray fills map to DOTS with a larger pattern scale for
                                ' lighter shades, from 15 for DARKGRAY to 50 for GRAY0625. Line
                                ' fills use ANSI31 and grid fills use ANSI37. DARK variants are
                                ' double hatched, LIGHT variants single. Angles are in degrees and
                                ' converted at the AddHatch call.
                                Select Case TblCel.FilPat.ToUpper
                                    Case "DARKGRAY"
                                        HchSty = "DOTS"
                                        HchFac = 15
                                    Case "MEDIUMGRAY"
                                        HchSty = "DOTS"
                                        HchFac = 20
                                    Case "LIGHTGRAY"
                                        HchSty = "DOTS"
                                        HchFac = 30
                                    Case "GRAY125"
                                        HchSty = "DOTS"
                                        HchFac = 40
                                    Case "GRAY0625"
                                        HchSty = "DOTS"
                                        HchFac = 50
                                    Case "DARKHORIZONTAL"
                                        HchSty = "ANSI31"
                                        HchFac = 20
                                        HchAng = 135
                                        HchDblh = True
                                    Case "DARKVERTICAL"
                                        HchSty = "ANSI31"
                                        HchFac = 20
                                        HchAng = 45
                                        HchDblh = True
                                    Case "DARKDOWN"
                                        HchSty = "ANSI31"
                                        HchFac = 20
                                        HchAng = 90
                                        HchDblh = True
                                    Case "DARKUP"
                                        HchSty = "ANSI31"
                                        HchFac = 20
                                        HchDblh = True
                                    Case "DARKGRID"
                                        HchSty = "ANSI37"
                                        HchFac = 20
                                        HchAng = 90
                                        HchDblh = True
                                    Case "DARKTRELLIS"
                                        HchSty = "ANSI37"
                                        HchFac = 20
                                        HchAng = 0
                                        HchDblh = True
                                    Case "LIGHTHORIZONTAL"
                                        HchSty = "ANSI31"
                                        HchFac = 20
                                        HchAng = 135
                                    Case "LIGHTVERTICAL"
                                        HchSty = "ANSI31"
                                        HchFac = 20
                                        HchAng = 45
                                    Case "LIGHTDOWN"
                                        HchSty = "ANSI31"
                                        HchFac = 20
                                        HchAng = 90
                                    Case "LIGHTUP"
                                        HchSty = "ANSI31"
                                        HchFac = 20
                                    Case "LIGHTGRID"
                                        HchSty = "ANSI37"
                                        HchFac = 20
                                        HchAng = 45
                                    Case "LIGHTTRELLIS"
                                        HchSty = "ANSI37"
                                        HchFac = 20
                                        HchAng = 0
                                End Select
                                ' A hatch is drawn only when IsValid accepts HchSty. It is
                                ' appended at once through AddHatch and not merged. Its extents
                                ' count toward OutExt, and EvaluateHatch recomputes it after
                                ' PatternDouble is applied.
                                If IsValid(HchSty) Then
                                    HchNod = SupExtBlockRec.AddHatch _
                                                       (BlkTbl, _
                                                        PolVrc, _
                                                        HchSty, _
                                                        HchFac, _
                                                        SupGenMath.Deg2Rad(HchAng), _
                                                        HchDblh, _
                                                        False)
                                    OutExt.AddExtents(HchNod.GeometricExtents)
                                    HchNod.PatternDouble = HchDblh
                                    HchNod.EvaluateHatch(False)
                                End If
                            End If
                        End If
                        '
                        If HasValidKey(StySet, "CellBord") Then If StySet.Item("CellBord") = False Then TblCel.BrdCol = Nothing
                        ' Each border becomes its own polyline. Type A is a closed 4-vertex
                        ' rectangle in the fill's corner order; T, B, L and R are single 2-vertex
                        ' edges. The vertex capacity is chosen with IIf.
                        If TblCel.BrdCol IsNot Nothing Then
                            For Each CelBrd As Border In TblCel.BrdCol
                                PolNod = _
                                    New Polyline(IIf(CelBrd.BrdTyp = "A", _
                                                     4, _
                                                     2))
                                ' SetDatabaseDefaults runs before the vertices, width, layer and
                                ' color are set, so none of those are reset afterwards.
                                PolNod.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                                Select Case CelBrd.BrdTyp
                                    Case "A"
                                        PolNod.AddVertexAt(0, _
                                                           New _
                                                                           Point2d _
                                                                           (InsHor, _
                                                                            MovVer - CelHgt), _
                                                           0, _
                                                           0, _
                                                           0)
                                        PolNod.AddVertexAt(1, _
                                                           New _
                                                                           Point2d _
                                                                           (InsHor, _
                                                                            MovVer), _
                                                           0, _
                                                           0, _
                                                           0)
                                        PolNod.AddVertexAt(2, _
                                                           New _
                                                                           Point2d _
                                                                           (InsHor + CelWth, _
                                                                            MovVer), _
                                                           0, _
                                                           0, _
                                                           0)
                                        PolNod.AddVertexAt(3, _
                                                           New _
                                                                           Point2d _
                                                                           (InsHor + CelWth, _
                                                                            MovVer - CelHgt), _
                                                           0, _
                                                           0, _
                                                           0)
                                        PolNod.Closed = True
                                    ' Edges run in a fixed direction: top and bottom from left to
                                    ' right, left and right from bottom to top. That gives
                                    ' touching edges of neighbouring cells the same vector angle,
                                    ' which the edge merge further down needs.
                                    Case "T"
                                        PolNod.AddVertexAt(0, _
                                                           New _
                                                                           Point2d _
                                                                           (InsHor, _
                                                                            MovVer), _
                                                           0, _
                                                           0, _
                                                           0)
                                        PolNod.AddVertexAt(1, _
                                                           New _
                                                                           Point2d _
                                                                           (InsHor + CelWth, _
                                                                            MovVer), _
                                                           0, _
                                                           0, _
                                                           0)
                                    Case "B"
                                        PolNod.AddVertexAt(0, _
                                                           New _
                                                                           Point2d _
                                                                           (InsHor, _
                                                                            MovVer - CelHgt), _
                                                           0, _
                                                           0, _
                                                           0)
                                        PolNod.AddVertexAt(1, _
                                                           New _
                                                                           Point2d _
                                                                           (InsHor + CelWth, _
                                                                            MovVer - CelHgt), _
                                                           0, _
                                                           0, _
                                                           0)
                                    Case "L"
                                        PolNod.AddVertexAt(0, _
                                                           New _
                                                                           Point2d _
                                                                           (InsHor, _
                                                                            MovVer - CelHgt), _
                                                           0, _
                                                           0, _
                                                           0)
                                        PolNod.AddVertexAt(1, _
                                                           New _
                                                                           Point2d _
                                                                           (InsHor, _
                                                                            MovVer), _
                                                           0, _
                                                           0, _
                                                           0)
                                    Case "R"
                                        PolNod.AddVertexAt(0, _
                                                           New _
                                                                           Point2d _
                                                                           (InsHor + CelWth, _
                                                                            MovVer - CelHgt), _
                                                           0, _
                                                           0, _
                                                           0)
                                        PolNod.AddVertexAt(1, _
                                                           New _
                                                                           Point2d _
                                                                           (InsHor + CelWth, _
                                                                            MovVer), _
                                                           0, _
                                                           0, _
                                                           0)
                                End Select
                                Select Case CelBrd.BrdWgt
                                    Case 1
                                        PolNod.ConstantWidth = _
                                                SupExtStrings.ToDouble(StySet.Item("PolyThinFac"))
                                    Case 2
                                        PolNod.ConstantWidth = _
                                                SupExtStrings.ToDouble(StySet.Item("PolyMedFac"))
                                    Case 3
                                        PolNod.ConstantWidth = _
                                                SupExtStrings.ToDouble(StySet.Item("PolyThickFac"))
                                End Select
                                ' The LineLayer setting moves borders onto that layer. Without it,
                                ' the layer from SetDatabaseDefaults stays.
                                If HasValidKey(StySet, "LineLayer") Then PolNod.LayerId = _
                                                    LayerAdd _
                                                             (SupExtDatabase.ActDbs, StySet.Item("LineLayer"), -1)
                                ' The polyline is only kept in PolLst here; it is appended after
                                ' the edge merge.
                                PolNod.Color = Value2Color(CelBrd.BrdCol)
                                OutExt.AddExtents(PolNod.GeometricExtents)
                                PolLst.Add(PolNod)
                            Next
                        End If
                        If IsValid(TblCel.TxtStr) Then
                            ' TxtAli 1 to 9 follows the AttachmentPoint numbering, TopLeft through
                            ' BottomRight. The margins are measured from the cell's top-left
                            ' corner. Across, they are PadTxt, half the width, or the width less
                            ' PadTxt; down, they are PadTxt, half the height, or the height less
                            ' PadTxt. For example, TxtAli 9 in a 2 by 0.5 cell gives 1.965 and
                            ' 0.465. Values outside 1 to 9 keep the previous cell's margins.
                            Select Case TblCel.TxtAli
                                Case 1
                                    MgnHor = PadTxt
                                    MgnVer = PadTxt
                                Case 2 : MgnHor = (CelWth * 0.5#)
                                    MgnVer = PadTxt
                                Case 3
                                    MgnHor = CelWth - PadTxt
                                    MgnVer = PadTxt
                                Case 4
                                    MgnHor = PadTxt
                                    MgnVer = CelHgt * 0.5#
                                Case 5
                                    MgnHor = CelWth * 0.5#
                                    MgnVer = CelHgt * 0.5#
                                Case 6
                                    MgnHor = CelWth - PadTxt
                                    MgnVer = CelHgt * 0.5#
                                Case 7
                                    MgnHor = PadTxt
                                    MgnVer = CelHgt - PadTxt
                                Case 8
                                    MgnHor = CelWth * 0.5#
                                    MgnVer = CelHgt - PadTxt
                                Case 9
                                    MgnHor = CelWth - PadTxt
                                    MgnVer = CelHgt - PadTxt
                            End Select
                            '
                            FntPad = SupExtStrings.ToDouble(StySet.Item("FntPadPt"))
                            ' For example, TxtAli 3 in a cell 2 wide with FntPad 0.1 moves the
                            ' anchor to MgnHor 1.965 - 0.1 = 1.865 and MgnVer 0.035 + 0.1 = 0.135.
                            If FntPad > 0 Then
                                Select Case TblCel.TxtAli
                                    Case 1
                                        MgnVer += FntPad
                                        MgnHor += FntPad
                                    Case 2
                                        MgnVer += FntPad
                                    Case 3
                                        MgnVer += FntPad
                                        MgnHor -= FntPad
                                    Case 4
                                        MgnHor += FntPad
                                    Case 5
                                    Case 6
                                        MgnHor -= FntPad
                                    Case 7
                                        MgnVer -= FntPad
                                        MgnHor += FntPad
                                    Case 8
                                        MgnVer -= FntPad
                                    Case 9
                                        MgnVer -= FntPad
                                        MgnHor -= FntPad
                                End Select
                            End If
                            MtxNod = New MText
                            MtxNod.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                            ' The vertical margin is subtracted because rows grow downward from
                            ' MovVer.
                            MtxNod.Location = New Point3d _
                                                         _
                                                           (InsHor + _
                                                            MgnHor, _
                                                            MovVer - _
                                                            MgnVer, _
                                                            0)
                            ' Using TxtAli as the attachment makes the anchored point of the text
                            ' sit on the computed margin point. For example, with 5 the text's
                            ' middle center lands on the cell's center.
                            MtxNod.Attachment = TblCel.TxtAli
                            MtxNod.TextHeight = TblCel.FntSiz * _
                                                WmfScl
                            ' The width is set only for wrapped cells; otherwise it stays at its
                            ' default and the text is not confined to the cell.
                            If TblCel.TxtWrp Then MtxNod.Width = CelWth
                            FntStr = ""
                            ' Builds an inline MText font code placed before the text. For
                            ' example, bold Arial gives "\fArial|b1|i0;" and plain Arial gives
                            ' "\fArial|b0|i0;".
                            FntStr = FntStr + "\f" + TblCel.FntNam + "|b"
                            FntStr = FntStr & _
                                     (IIf(TblCel.FntBld, 1, 0) & _
                                     "|i")
                            FntStr = FntStr & _
                                     (IIf(TblCel.FntIta, 1, 0) & _
                                     ";")
                            ' With no override keys, a FontProp of "False" drops the inline code
                            ' so the text style's font is used. With any override key present,
                            ' FontProp is not consulted. Each bold/italic combination then looks
                            ' for its own key, and the inline code stays when that key is missing
                            ' or its style is not in the drawing.
                            If StyDem = 0 Then
                                If HasValidKey(StySet, "FontProp") Then If StySet.Item("FontProp") = "False" Then FntStr = ""
                            Else
                                ' Precedence: neither bold nor italic uses FntOvrNormal, both use
                                ' FntOvrBoldItalic, bold alone uses FntOvrBold and italic alone
                                ' uses FntOvrItalic.
                                If Not TblCel.FntBld And Not TblCel.FntIta Then
                                    If HasValidKey(StySet, "FntOvrNormal") Then
                                        If StyDic.ContainsKey(StySet.Item _
                                                               ("FntOvrNormal")) Then
                                            MtxNod.TextStyleId = _
                                                   StyDic.Item(StySet.Item _
                                                                          ("FntOvrNormal"))
                                            FntStr = ""
                                        End If
                                    End If
                                ElseIf TblCel.FntBld And TblCel.FntIta Then
                                    If HasValidKey(StySet, "FntOvrBoldItalic") Then
                                        If StyDic.ContainsKey(StySet.Item _
                                                               ("FntOvrBoldItalic")) Then
                                            MtxNod.TextStyleId = _
                                                   StyDic.Item(StySet.Item _
                                                                          ("FntOvrBoldItalic"))
                                            FntStr = ""
                                        End If
                                    End If
                                ElseIf TblCel.FntBld Then
                                    If HasValidKey(StySet, "FntOvrBold") Then
                                        If StyDic.ContainsKey(StySet.Item _
                                                               ("FntOvrBold")) Then
                                            MtxNod.TextStyleId = _
                                                   StyDic.Item(StySet.Item _
                                                                          ("FntOvrBold"))
                                            FntStr = ""
                                        End If
                                    End If
                                ElseIf TblCel.FntIta Then
                                    If HasValidKey(StySet, "FntOvrItalic") Then
                                        If StyDic.ContainsKey(StySet.Item _
                                                               ("FntOvrItalic")) Then
                                            MtxNod.TextStyleId = _
                                                   StyDic.Item(StySet.Item _
                                                                          ("FntOvrItalic"))
                                            FntStr = ""
                                        End If
                                    End If
                                End If
                            End If
                            MtxNod.Contents = FntStr + TblCel.TxtStr
                            ' The TextLayer setting puts cell text on that layer; otherwise it
                            ' goes explicitly to layer 0.
                            If HasValidKey(StySet, "TextLayer") Then
                                MtxNod.LayerId = _
                                                    LayerAdd _
                                                             (SupExtDatabase.ActDbs, StySet.Item("TextLayer"), -1)
                            Else
                                MtxNod.LayerId = SupExtDatabase.ActDbs.LayerZero
                            End If
                            MtxNod.Color = _
                                     Value2Color(TblCel.FntCol)
                            OutExt.AddExtents _
                                              (MtxNod.GeometricExtents)
                            ' Cell text is kept in MtxLst and appended after the solids and
                            ' borders.
                            MtxLst.Add(MtxNod)
                        End If
                    End If
                Next
                ' The column advance uses only this column's width, even for spanning cells,
                ' because spanned columns are visited as well. For example, widths 2 and 3 put
                ' column 2 at x = 2 and column 3 at x = 5.
                InsHor += TblDat.ColWid _
                                       (ColCrn - 1)
            Next
            ' The row advance moves down by this row's height. For example, heights 0.5 and 0.75
            ' put row 2's top at -0.5 and row 3's top at -1.25.
            MovVer -= TblDat.RowHgt _
                                    (RowCrn - 1)
            '
            Call SupExtEditor.ProgressBump _
                                           (SupExtEditor.ActEdt)
        Next
        Call SupExtEditor.ProgressStop _
                                       (SupExtEditor.ActEdt)
        '
        If SldLst.Count > 0 Then
            Dim SldFnd As Boolean
            ' Indices of solids absorbed into another solid. They are skipped as both targets and
            ' sources in every later comparison and are never appended.
            Dim SldIdx As List(Of Integer)
            SldIdx = New List(Of Integer)
            If SldLst.Count > 1 Then
                ' The first pass compares every ordered pair of distinct, unabsorbed, same-colored
                ' solids by their GetCorners lists. When corners 2 and 3 of the first equal
                ' corners 1 and 0 of the second, the first takes the second's corners 2 and 3 and
                ' the second is absorbed. Because the first is changed in place, it can go on
                ' absorbing later entries in the same sweep.
                For SldCrnA As Integer = _
                        0 To (SldLst.Count - 1)
                    If Not SldIdx.Contains(SldCrnA) Then
                        For SldCrnB As Integer = _
                              0 To (SldLst.Count - 1)
                            If Not SldIdx.Contains(SldCrnB) Then
                                If Not SldCrnA.Equals(SldCrnB) Then
                                    Dim Sld1, Sld2 As Solid
                                    Sld1 = SldLst.Item(SldCrnA)
                                    Sld2 = SldLst.Item(SldCrnB)
                                    If Sld1.Color.Equals _
                                          (Sld2.Color) Then
                                        Dim CrnPts1 As List(Of Point3d)
                                        Dim CrnPts2 As List(Of Point3d)
                                        CrnPts1 = SupExtSolid2d.GetCorners(Sld1)
                                        CrnPts2 = SupExtSolid2d.GetCorners(Sld2)
                                        ' For example, first corners 2 and 3 at (2,0) and (2,-1),
                                        ' with second corners 0 to 3 at (2,-1), (2,0), (4,0) and
                                        ' (4,-1), make the first's corners 2 and 3 become (4,0)
                                        ' and (4,-1).
                                        If CrnPts1(2).Equals( _
                                               CrnPts2(1)) Then
                                            If CrnPts1(3).Equals( _
                                                  CrnPts2(0)) Then
                                                CrnPts1(2) = CrnPts2(2)
                                                CrnPts1(3) = CrnPts2(3)
                                                SupExtSolid2d.SetCorners(Sld1, CrnPts1)
                                                Call SldIdx.Add(SldCrnB)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
                ' The second pass joins the other way. When corners 0 and 3 of the first equal
                ' corners 1 and 2 of the second, the first takes the second's corners 0 and 3. For
                ' example, (0,-1) and (2,-1) matching the second's corners 1 and 2 pull the
                ' first's corners 0 and 3 down to the second's corners 0 and 3. Absorbed indices
                ' from the first pass stay excluded.
                For SldCrnA As Integer = 0 To (SldLst.Count - 1)
                    If Not SldIdx.Contains(SldCrnA) Then
                        For SldCrnB As Integer = _
                              0 To (SldLst.Count - 1)
                            If Not SldIdx.Contains(SldCrnB) Then
                                If Not SldCrnA.Equals(SldCrnB) Then
                                    Dim Sld1, Sld2 As Solid
                                    Dim SldPt1, SldPt2 As Point3d
                                    Sld1 = SldLst.Item(SldCrnA)
                                    Sld2 = SldLst.Item(SldCrnB)
                                    If Sld1.Color.Equals _
                                          (Sld2.Color) Then
                                        Dim CrnPts1 As List(Of Point3d)
                                        Dim CrnPts2 As List(Of Point3d)
                                        CrnPts1 = SupExtSolid2d.GetCorners(Sld1)
                                        CrnPts2 = SupExtSolid2d.GetCorners(Sld2)
                                        SldPt1 = CrnPts1(0)
                                        If SldPt1.Equals(CrnPts2(1)) Then
                                            SldPt1 = CrnPts1(3)
                                            If SldPt1.Equals(CrnPts2(2)) Then
                                                CrnPts1(0) = CrnPts2(0)
                                                CrnPts1(3) = CrnPts2(3)
                                                SupExtSolid2d.SetCorners(Sld1, CrnPts1)
                                                Call SldIdx.Add(SldCrnB)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            '
            For SldCrnA As Integer = 0 To (SldLst.Count - 1)
                ' Surviving solids go onto FillLayer when it is set, and otherwise stay on layer
                ' 0. Absorbed solids are disposed without ever entering the database.
                SldNod = SldLst.Item(SldCrnA)
                If Not SldIdx.Contains(SldCrnA) Then
                    If HasValidKey(StySet, "FillLayer") Then SldNod.LayerId = _
                                            LayerAdd _
                                                     (SupExtDatabase.ActDbs, StySet.Item("FillLayer"), -1)
                    BlkTbl.AppendEntity(SldNod)
                    ActTrn.AddNewlyCreatedDBObject(SldNod, True)
                End If
                SldNod.Dispose()
            Next
        End If
        '
        If PolLst.Count > 0 Then
            Dim PolSel As Boolean
            ' Indices of border edges dropped as duplicates or absorbed into another edge; they
            ' are never appended.
            Dim PolIdx As List(Of Integer)
            PolIdx = New List(Of Integer)
            If PolLst.Count > 1 Then
                For PolCrnA As Integer = 0 To (PolLst.Count - 1)
                    If Not PolIdx.Contains(PolCrnA) Then
                        For PolCrnB As Integer = 0 To (PolLst.Count - 1)
                            If Not PolIdx.Contains(PolCrnB) Then
                                If Not PolCrnA.Equals(PolCrnB) Then
                                    Dim PolObj1, PolObj2 As Polyline
                                    Dim PolPt11, PolPt12 As Point2d
                                    Dim PolPt21, PolPt22 As Point2d
                                    PolObj1 = PolLst.Item(PolCrnA)
                                    PolObj2 = PolLst.Item(PolCrnB)
                                    ' Only single-edge borders are compared, so type A rectangles
                                    ' are never merged. Both edges must have the same constant
                                    ' width and color. Layers are not compared.
                                    If PolObj1.NumberOfVertices _
                                       = _
                                       2 _
                                   And PolObj2.NumberOfVertices _
                                       = _
                                       2 Then
                                        If PolObj1.ConstantWidth _
                                           = _
                                           PolObj2.ConstantWidth _
                                       AndAlso PolObj1.Color.Equals _
                                          (PolObj2.Color) Then
                                            PolPt11 = PolObj1.GetPoint2dAt _
                                                           (0)
                                            PolPt12 = PolObj1.GetPoint2dAt _
                                                           (1)
                                            PolPt21 = PolObj2.GetPoint2dAt _
                                                           (0)
                                            PolPt22 = PolObj2.GetPoint2dAt _
                                                           (1)
                                            ' An exact duplicate drops the second edge. This
                                            ' happens where one cell's right border and the next
                                            ' cell's left border both run bottom to top along the
                                            ' same line, for example from (2,-1) to (2,0).
                                            If PolPt11.Equals(PolPt21) And _
                                                                       PolPt12.Equals(PolPt22) Then
                                                Call _
                                                                       PolIdx.Add _
                                                                                  (PolCrnB)
                                            ElseIf PolPt11.GetVectorTo _
                                                          (PolPt12).Angle _
                                                   = _
                                                   PolPt21.GetVectorTo _
                                                          (PolPt22).Angle _
                                                   Then
                                                ' The second edge continues the first: A from (0,0)
                                                ' to (2,0) and B from (2,0) to (4,0) leave A running
                                                ' from (0,0) to (4,0). Edges in opposite directions
                                                ' differ in Angle and are not merged.
                                                If PolPt12.Equals(PolPt21) Then
                                                    PolObj1.SetPointAt _
                                                            _
                                                              (1, _
                                                               PolPt22)
                                                    Call _
                                                                       PolIdx.Add _
                                                                                  (PolCrnB)
                                                ElseIf PolPt11.Equals(PolPt22) Then
                                                    ' The second edge leads into the first: B from
                                                    ' (-2,0) to (0,0) moves A's start to (-2,0). A chain
                                                    ' still closes across the outer loop: for A
                                                    ' (0,0)-(2,0), B1 (4,0)-(6,0) and B2 (2,0)-(4,0), A
                                                    ' grows to (4,0), and later B1 as the outer edge
                                                    ' takes A's start and gives (0,0)-(6,0).
                                                    PolObj1.SetPointAt _
                                                            _
                                                              (0, _
                                                               PolPt21)
                                                    Call _
                                                                       PolIdx.Add _
                                                                                  (PolCrnB)
                                                ElseIf PolPt11.Equals(PolPt21) Then
                                                    ' Same direction from the same start point drops the
                                                    ' second edge, and the first takes the second's end
                                                    ' point when that is farther.
                                                    If PolPt11.GetDistanceTo(PolPt22) > _
                                                       PolPt11.GetDistanceTo(PolPt12) Then _
                                                        PolObj1.SetPointAt(1, PolPt22)
                                                    Call _
                                                                       PolIdx.Add _
                                                                                  (PolCrnB)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            ' Every edge is disposed after the loop, whether it was appended or dropped.
            For PolCrnA As Integer = 0 To (PolLst.Count - 1)
                PolLpp = PolLst.Item(PolCrnA)
                If Not PolIdx.Contains(PolCrnA) Then
                    BlkTbl.AppendEntity(PolLpp)
                    ActTrn.AddNewlyCreatedDBObject _
                                                  (PolLpp, True)
                End If
                PolLpp.Dispose()
            Next
        End If
        '
        For Each MtxNod In MtxLst
            ' Cell texts are appended unchanged; unlike solids and borders, they are not merged.
            BlkTbl.AppendEntity(MtxNod)
            ActTrn.AddNewlyCreatedDBObject _
                                          (MtxNod, True)
            MtxNod.Dispose()
        Next
        '
        If HasValidKey(StySet, "ProcImages") Then If StySet.Item("ProcImages") = "False" Then TblDat.ImgLst.Clear()
        ' Images are placed at their own coordinates and size. They are added after OutExt was
        ' built, so a background does not grow to cover them.
        If TblDat.ImgLst.Count > 0 Then
            For Each ImgObj As ImageData In TblDat.ImgLst
                ImgDef = SupExtDatabase.ImageLoad(SupExtDatabase.ActDbs(), ImgObj.FilNam)
                ImgPos = New Point3d(ImgObj.InsHor, ImgObj.InsVer, 0)
                SupExtBlockRec.AddImage(BlkTbl, ImgDef, ImgPos, ImgObj.WidVal, ImgObj.HgtVal)
            Next
        End If
        '
        If HasValidKey(StySet, "ProcShapes") Then
            ' Only the exact string "False" suppresses the free text boxes and vector strings.
            If StySet.Item("ProcShapes") = "False" Then
                TblDat.TxtLst.Clear()
                TblDat.VecLst.Clear()
            End If
        End If
        ' Free text boxes are anchored TopLeft with their own height and width. The Using block
        ' disposes each wrapper after it has been appended and registered with the transaction.
        If TblDat.TxtLst.Count > 0 Then
            For Each TxtObj As TextData In TblDat.TxtLst
                Using MtxTmp As New MText
                    MtxTmp.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                    MtxTmp.Contents = TxtObj.TxtStr
                    MtxTmp.Location = New Point3d _
                                                  (TxtObj.InsHor, _
                                                   TxtObj.InsVer, _
                                                   0)
                    MtxTmp.Attachment = AttachmentPoint.TopLeft
                    MtxTmp.TextHeight = TxtObj.HgtVal
                    MtxTmp.Width = TxtObj.WidVal
                    MtxLst.Add(MtxTmp)
                    BlkTbl.AppendEntity(MtxTmp)
                    ActTrn.AddNewlyCreatedDBObject _
                                                  (MtxTmp, True)
                End Using
            Next
        End If
        '
        If TblDat.VecLst.Count > 0 Then
            ' Vector strings are handed to AddStrings, which adds them to the block definition.
            SupExtBlockRec.AddStrings(BlkTbl, TblDat.VecLst)
        End If
        ' The background solid spans OutExt, which covers only cell fills, hatches, borders and
        ' cell text. It is moved to the bottom of the draw order so the table shows above it.
        If HasValidKey(StySet, "BkgdColor") Then
            Dim ColStr As String
            Dim BakSld As Solid
            ColStr = StySet.Item("BkgdColor")
            BakSld = SupExtBlockRec.AddSolid(BlkTbl, _
                  SupExtExtents3d.Points3D(OutExt))
            BakSld.Color = SupExtColorAcd.String2Color(ColStr)
            SupExtBlockRec.MoveToBottom _
                           (BlkTbl, BakSld.ObjectId)
        End If
        '
        Return True
        '
    End Function
#End Region

#End Region

#Region "Routines - Update"

#Region "Routines - Update - Collection"
    ''' <summary>
    ''' Redraws every block reference queued in AppPrcLst, all inside one transaction that is
    ''' committed at the end. If an exception leaves the Using early, the uncommitted transaction is
    ''' disposed and so aborted. AppMod picks the path: ActiveX has Excel write a record file per
    ''' range, and Direct reads .xlsx files itself. An empty queue does nothing.
    ''' </summary>
    Public Sub UpdateCollection()

        Dim ColNum As Short()
        Dim ColVal As Object()
        Dim ColNam As String
        Dim LnkDat As LinkDataType
        Dim BlkRef As BlockReference
        Dim FilNam As String
        Dim StyFil As String
        Dim TblDat As TableData
        Dim OidLst As List(Of ObjectId)
        Dim TrnOid As ObjectId
        Dim RetTru As Boolean
        Dim TmpExw As ExcelComDriver
        Dim RngNam As String
        Dim DwsFil As String
        Dim BlkTbl As BlockTableRecord
        Dim RndOid As ObjectId
        Dim RngNod As Entity
        Dim RasNod As RasterImage
        Dim RndLen As Double
        Dim TmrCrr As Double
        Dim TmrPrc As Double
        Dim DefImg As RasterImageDef
        Dim ImgLck As Boolean
        Dim AryOid As List(Of ObjectId)
        Dim RetVal As Object()
        Dim RetNum As Short()
        Dim RefOid As ObjectId
        Dim SglVal As Single
        Dim DatTim As DateTime
        Dim ProCnt As Integer = 0
        Dim PrpLst As SortedDictionary _
                     (Of String, _
                      List(Of AppSupport.LinkDataType))
        Dim PrcSrc As List(Of AppSupport.LinkDataType)
        Dim FilLst As SortedDictionary _
                     (Of String, _
                      List(Of AppSupport.LinkDataType)).Enumerator
        '
        If AppPrcLst.Count > 0 Then
            ' Start time for the elapsed-seconds report printed at the end.
            DatTim = Now
            Select Case AppMod
                Case "ActiveX"
                    ' Links are grouped by upper-cased workbook path, so each workbook is opened
                    ' once and paths differing only in case share one group. The SortedDictionary
                    ' visits workbooks in sorted path order.
                    PrpLst = New SortedDictionary(Of String, List(Of AppSupport.LinkDataType))
                    Using TrnCrr As Transaction = ActDbs.TransactionManager.StartTransaction
                        For Lop As Integer = 0 To _
                                                 AppPrcLst.Count - 1
                            TrnOid = AppPrcLst.Item(Lop)
                            ' The 8-slot arrays are allocated fresh for each block reference
                            ' before XdataGet fills them.
                            ColNum = New Short(7) {}
                            ColVal = New Object(7) {}
                            BlkRef = TrnOid.GetObject(OpenMode.ForRead)
                            RetTru = XdataGet(BlkRef, "DSTP_XL2CAD", ColNum, ColVal)
                            If RetTru Then
                                LnkDat = AppSupport.LinkDataEval(ColVal)
                                ' Links whose workbook file does not exist are left out of the
                                ' grouping without a message.
                                If File.Exists(LnkDat.FilAct) Then
                                    ' The block reference id is stored with the link so it can be
                                    ' reopened when its workbook is processed.
                                    LnkDat.InsOid = TrnOid
                                    If Not PrpLst.ContainsKey _
                                              (LnkDat.FilAct.ToUpper) Then
                                        ' The first link for a path starts a new list; later links
                                        ' for the same path are added to it.
                                        Dim Tmp() As _
                                             AppSupport.LinkDataType = _
                                            New AppSupport.LinkDataType() _
                                            {LnkDat}
                                        PrcSrc = New List(Of AppSupport.LinkDataType) _
                                                          (Tmp)
                                        Call PrpLst.Add _
                                                       (LnkDat.FilAct.ToUpper, _
                                                        PrcSrc)
                                    Else
                                        Call PrpLst.Item _
                                                   _
                                                  (LnkDat.FilAct.ToUpper).Add _
                                                                              (LnkDat)
                                    End If
                                End If
                            End If
                        Next
                        RetTru = True
                        '
                        '  Update from Workbook(s)
                        '
                        SupExtEditor.SetStatus _
                                               (SupExtEditor.ActEdt, "Waiting for Excel Connection ... ")
                        ' DoEvents lets the status text show before the Excel connection is
                        ' attempted.
                        SupGenSystem.DoEvents()
                        ' The Excel driver is disposed by the Using block once all workbooks have
                        ' been processed. When it fails to connect, only a status message is
                        ' shown.
                        TmpExw = New ExcelComDriver(-1, False)
                        Using TmpExw
                            If TmpExw.Connected Then
                                SupExtEditor.SetStatus _
                                                       (SupExtEditor.ActEdt, "Waiting for Excel Connection ... Connected.")
                                SupGenSystem.DoEvents()
                                FilLst = PrpLst.GetEnumerator
                                Do While FilLst.MoveNext
                                    ' A workbook that FileOpen cannot open has all its links
                                    ' skipped without a message.
                                    If TmpExw.FileOpen _
                                              (FilLst.Current.Key) Then
                                        SupExtEditor.EchoString _
                                                                (SupExtEditor.ActEdt, _
                                                                 "DS> Processing File (" + FilLst.Current.Key + ") ...", True)
                                        For Each LnkDat In _
                                            FilLst.Current.Value
                                            ' When the style file is found, StySet is replaced;
                                            ' when it is not, the settings from the previous link,
                                            ' or from an earlier run, stay in effect.
                                            StyFil = AppSupport.FindStyleByName _
                                                                                 (LnkDat.StyNam, "XSF")
                                            If IsValid(StyFil) Then
                                                StySet = _
                                                       AppSupport.SettingsRead _
                                                                               (FindStyleByName _
                                                                                                (LnkDat.StyNam, "XSF"))
                                            Else
                                                SupExtEditor.EchoString _
                                                                        (SupExtEditor.ActEdt, _
                                                                         "DS> Style File [" + LnkDat.StyNam + "] Not Found, Using Previous Settings.", True)
                                            End If
                                            ' A link whose range ShowRange cannot show is skipped
                                            ' without a message.
                                            If TmpExw.ShowRange(LnkDat.LnkNam) Then
                                                RefOid = LnkDat.InsOid
                                                ' The block reference is opened for write, and so is
                                                ' its block definition, which DrawToBlock refills.
                                                ' Every other reference to that definition shows the
                                                ' new contents too.
                                                BlkRef = RefOid.GetObject(OpenMode.ForWrite)
                                                RndOid = BlkRef.BlockTableRecord
                                                BlkTbl = _
                                                       RndOid.GetObject _
                                                                        (OpenMode.ForWrite)
                                                AryOid = New List _
                                                               (Of ObjectId)
                                                ' Image definitions used by raster images already in
                                                ' the block are unloaded before redrawing, and their
                                                ' ids are kept in AryOid so they can be reloaded or
                                                ' erased afterwards.
                                                If SupExtEditor.HasImages _
                                                           (SupExtEditor.ActEdt) Then
                                                    For Each LopOid As ObjectId In BlkTbl
                                                        RngNod = _
                                                               LopOid.GetObject _
                                                                                (OpenMode.ForRead)
                                                        If TypeOf RngNod Is Autodesk.AutoCAD.DatabaseServices.RasterImage Then
                                                            RasNod = _
                                                                   CType(RngNod, Autodesk.AutoCAD.DatabaseServices.RasterImage)
                                                            RndOid = _
                                                                   RasNod.ImageDefId
                                                            DefImg = _
                                                                   RndOid.GetObject _
                                                                                    (OpenMode.ForWrite)
                                                            SupExtObjectId.CheckAdd _
                                                                            (AryOid, _
                                                                             RasNod.ImageDefId)
                                                            DefImg.Unload(True)
                                                        End If
                                                    Next
                                                End If
                                                SupExtEditor.EchoString _
                                                                        (SupExtEditor.ActEdt, _
                                                                         "DS> Processing Range (" + LnkDat.LnkNam + ") ...", False)
                                                ' RetTru works as an error flag here: it stays True
                                                ' unless drawing succeeds, and the success branch
                                                ' below runs only when it has been cleared.
                                                RetTru = True
                                                ' RangeToFile produces the record file that the
                                                ' record-file overload of DrawToBlock decodes into
                                                ' the block definition, with the link's scale factor
                                                ' passed on. An invalid path leaves RetTru set.
                                                DwsFil = TmpExw.RangeToFile(LnkDat.SclFac)
                                                If IsValid(DwsFil) Then
                                                    If DrawToBlock(DwsFil, BlkTbl.ObjectId) Then RetTru = _
                                                           False
                                                End If
                                                If Not RetTru Then
                                                    ' After a successful redraw, each unloaded
                                                    ' definition is reloaded if any entity still uses it
                                                    ' and erased otherwise. For example, an image that
                                                    ' the new range no longer contains leaves its
                                                    ' definition with a count of 0. The reload or erase
                                                    ' happens only on this success path.
                                                    If AryOid.Count > 0 Then
                                                        For Each RasOid As ObjectId In _
                                                            AryOid
                                                            DefImg = _
                                                                   RasOid.GetObject _
                                                                                    (OpenMode.ForWrite)
                                                            If DefImg.GetEntityCount(ImgLck) > 0 Then
                                                                DefImg.Load()
                                                            Else
                                                                DefImg.Erase()
                                                            End If
                                                        Next
                                                    End If
                                                    ' Fresh 8-slot arrays are read again. Slot 5 is then
                                                    ' rewritten with group code 1000, the extended-data
                                                    ' string code, holding the workbook's last write
                                                    ' time as text. In this mode the stamp is written
                                                    ' only after a successful redraw.
                                                    ReDim ColNum(7)
                                                    ReDim ColVal(7)
                                                    If XdataGet _
                                                           (BlkRef, _
                                                            "DSTP_XL2CAD", _
                                                            ColNum, _
                                                            ColVal) Then
                                                        ColNum(5) = _
                                                                    1000
                                                        ColVal(5) = _
                                                                    File.GetLastWriteTime _
                                                                                          (LnkDat.FilAct).ToString
                                                        Call XdataSet _
                                                                      (BlkRef, _
                                                                       ColNum, _
                                                                       ColVal)
                                                    End If
                                                    SupExtEditor.EchoString _
                                                                            (SupExtEditor.ActEdt, _
                                                                             "DS> Processing Range (" + LnkDat.LnkNam + ") ... Done.", True)
                                                Else
                                                    SupExtEditor.EchoString _
                                                                            (SupExtEditor.ActEdt, _
                                                                             "DS> Processing Range (" + LnkDat.LnkNam + ") ... Error!", True)
                                                End If
                                            End If
                                        Next
                                    End If
                                Loop
                            Else
                                SupExtEditor.SetStatus _
                                                       (SupExtEditor.ActEdt, "Waiting for Excel Connection ... Failed !!!")
                                SupGenSystem.DoEvents()
                            End If
                        End Using
                        ' One commit covers every block redrawn during this run.
                        TrnCrr.Commit()
                    End Using
                    SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")
                    '
                Case "Direct"
                    Using TrnCrr As Transaction = ActDbs.TransactionManager.StartTransaction
                        For Each TrnOid In AppPrcLst
                            RetVal = New Object(7) {}
                            RetNum = New Short(7) {}
                            ' Each block reference and its definition are opened for write before
                            ' its extended data is checked.
                            BlkRef = TrnOid.GetObject(OpenMode.ForWrite)
                            RndOid = BlkRef.BlockTableRecord
                            BlkTbl = RndOid.GetObject(OpenMode.ForWrite)
                            RetTru = XdataGet _
                                              (BlkRef, _
                                               "DSTP_XL2CAD", _
                                               RetNum, _
                                               RetVal)
                            If RetTru Then
                                ' Only a slot 3 value of "0" is processed; any other value is
                                ' reported as locked.
                                If RetVal(3) = "0" Then
                                    StyFil = AppSupport.FindStyleByName _
                                                     (RetVal(6), "XSF")
                                    ' Same style rule as the ActiveX path: a style file that is
                                    ' not found keeps the current StySet.
                                    If StyFil <> "" Then
                                        StySet = _
                                               AppSupport.SettingsRead _
                                                             (FindStyleByName _
                                                                              (RetVal(6), "XSF"))
                                    Else
                                        SupExtEditor.EchoString _
                                                     (SupExtEditor.ActEdt, _
                                                      "DS> Style File [" & RetVal(6) & "] Not Found, Using Previous Settings.", True)
                                    End If
                                    RetTru = True
                                    LnkDat = AppSupport.LinkDataEval(RetVal)
                                    SupExtEditor.EchoString _
                                                            (SupExtEditor.ActEdt, _
                                                             "DS> Processing (" + LnkDat.LnkNam + ") of (" + LnkDat.FilAct + ") ...", False)
                                    ' Only .XLSX workbooks, matched in any case, are read and
                                    ' drawn. Other extensions draw nothing and are reported as an
                                    ' error.
                                    If Path.GetExtension _
                                               (LnkDat.FilAct).ToUpper = _
                                       ".XLSX" Then
                                        TblDat = GetRangeCells _
                                                 _
                                                   (LnkDat.FilAct, _
                                                    LnkDat.LnkNam, _
                                                    SupExtEditor.DwgPath _
                                                                                            (SupExtEditor.ActEdt))
                                        ' AndAlso calls DrawToBlock only when the range read
                                        ' succeeded. Its True result clears the error flag.
                                        If TblDat.ValRes AndAlso DrawToBlock _
                                           _
                                              (TblDat, _
                                               BlkTbl.ObjectId) = _
                                           True Then
                                            RetTru = False
                                        End If
                                    End If
                                    ' Unlike the ActiveX path, the write-time stamp in slot 5 is
                                    ' stored whether or not drawing succeeded.
                                    RetNum(5) = 1000
                                    RetVal(5) = File.GetLastWriteTime _
                                                                      (LnkDat.FilAct).ToString
                                    Call XdataSet(BlkRef, RetNum, RetVal)
                                    If Not RetTru Then
                                        SupExtEditor.EchoString _
                                                                 (SupExtEditor.ActEdt, _
                                                                  "DS> Processing (" & RetVal(4) & ") of (" & RetVal(2) & ") ... Done.", True)
                                    Else
                                        SupExtEditor.EchoString _
                                                                 (SupExtEditor.ActEdt, _
                                                                  "DS> Processing (" & RetVal(4) & ") of (" & RetVal(2) & ") ... Error!", True)
                                    End If
                                Else
                                    SupExtEditor.EchoString _
                                                   (SupExtEditor.ActEdt, _
                                                    vbLf & "DS> Object (" & RetVal(4) & ") Locked !!!", True)
                                End If
                            End If
                            BlkRef.Dispose()
                            BlkTbl.Dispose()
                        Next
                        TrnCrr.Commit()
                    End Using
                    '
            End Select
            ' Reports the time elapsed since the run started in seconds.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> XL2CAD Update Complete ... " + Now.Subtract(DatTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        End If

    End Sub
#End Region

#Region "Routines - Update - Drawing"
    ''' <summary>
    ''' Collects linked block references, either picked by the user or all of them when PrcAll is
    ''' True. It queues in AppPrcLst those whose link option is "0", whose workbook exists and whose
    ''' workbook changed enough since the stored date, then hands the queue to UpdateCollection.
    ''' </summary>
    Public Sub UpdateDrawing(PrcAll As Boolean)

        Dim SelFil As SelectionFilter
        ' The filter list starts from a zero-length array and receives two conditions: block
        ' inserts only, and only those carrying DSTP_XL2CAD extended data.
        Dim FiltBuf As New List(Of TypedValue)(New TypedValue(-1) {})
        Dim TrnOid As ObjectId
        Dim ColNum As Short()
        Dim ColVal As Object()
        Dim DatTim As Date
        Dim RegVal As Object
        Dim RegNum As Int64
        Dim LnkDat As LinkDataType
        Dim BlkRef As BlockReference
        Dim TimDel As Int64
        Dim Return1 As PromptSelectionResult
        Dim Oid01 As ObjectId
        Dim OidLst As List(Of ObjectId)
        FiltBuf.Add(New TypedValue(CInt(DxfCode.Start), "INSERT"))
        FiltBuf.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "DSTP_XL2CAD"))
        SelFil = New SelectionFilter(FiltBuf.ToArray)
        Return1 = Nothing
        If PrcAll = False Then
            Return1 = SupExtEditor.ActEdt.GetSelection(SelFil)
        Else
            Return1 = SupExtEditor.ActEdt.SelectAll(SelFil)
        End If
        '
        If Return1.Value IsNot Nothing Then
            If Return1.Value.GetObjectIds.Length > 0 Then
                ' AppPrcLst is shared with UpdateCollection and is cleared here, so only this
                ' selection's links are processed.
                AppPrcLst.Clear()
                ColNum = New Short(7) {}
                ColVal = New Object(7) {}
                OidLst = New List(Of ObjectId)(Return1.Value.GetObjectIds)
                ' DelTim from the registry, defaulting to 0, is a threshold in minutes. -1 queues
                ' every link without looking at times.
                RegVal = SupExtRegistry.RegGetValue("XL2CAD", _
                                                    "Defaults", _
                                                    "DelTim", _
                                                    0)
                RegNum = CLng(RegVal)
                Using TrnCrr As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each Oid01 In OidLst
                        BlkRef = Oid01.GetObject(OpenMode.ForWrite)
                        If XdataGet(BlkRef, _
                                    "DSTP_XL2CAD", _
                                    ColNum, _
                                    ColVal) Then
                            LnkDat = AppSupport.LinkDataEval(ColVal)
                            ' Links whose option is not "0" are skipped without a message.
                            If LnkDat.LnkOpt = "0" Then
                                If File.Exists(LnkDat.FilAct) Then
                                    If RegNum = -1 Then
                                        AppPrcLst.Add(Oid01)
                                    Else
                                        Try
                                            ' The minute difference between the stored date and
                                            ' the workbook's write time must exceed DelTim. For
                                            ' example, with DelTim 5, a stored 10:00 against a
                                            ' write time of 10:05 gives 5 and is skipped, while
                                            ' 10:06 is queued. Any exception in this block, such
                                            ' as the stored date failing to convert, is reported
                                            ' as a date-format message and the link is not queued.
                                            DatTim = File.GetLastWriteTime(LnkDat.FilAct)
                                            TimDel = _
                                                   CLng _
                                                                (DateDiff("n", _
                                                                          LnkDat.OrgDat, _
                                                                          DatTim))
                                            If TimDel > RegNum Then
                                                AppPrcLst.Add(Oid01)
                                            Else
                                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Link [" + LnkDat.LnkNam + "] Appears Unchanged, Skipped.", True)
                                            End If
                                        Catch EX As System.Exception
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> *** System Settings Date Format (MM/DD -vs- DD/MM) Error ***", True)
                                        End Try
                                    End If
                                Else
                                    SupExtEditor.EchoString _
                                                            (SupExtEditor.ActEdt, _
                                                             "DS> File [" & ColVal(2) & "] Not Found !!!", True)
                                End If
                            End If
                        End If
                    Next
                    ' The transaction only read the block references; committing it ends it before
                    ' UpdateCollection starts its own.
                    TrnCrr.Commit()
                End Using
                ' UpdateCollection is called even when nothing was queued; it does nothing for an
                ' empty list.
                UpdateCollection()
            End If
        End If
        '
    End Sub
#End Region

#End Region

#Region "Support - Local"

#Region "Support - Local - CnvCol"
    ''' <summary>
    ''' Converts a stored color integer into an AutoCAD color. 0 gives color index 7, -257 gives
    ''' index 0 (ByBlock), -256 gives index 256 (ByLayer), and -1 to -255 give that index. Every
    ''' other value is read as an RGB triple from its absolute value.
    ''' </summary>
    Private Function Value2Color _
                     (ByVal ColNum As Long) As Color
        '
        Dim AutColor As Color
        Dim BluVal As Byte
        Dim GrnVal As Byte
        Dim RedVal As Byte
        '
        AutColor = New Color
        If ColNum = 0 Then
            AutColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex _
                               (ColorMethod.ByAci, _
                                CType(7, Short))
        ElseIf ColNum = -257 Then
            AutColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex _
                               (ColorMethod.ByAci, _
                                CType(0, Short))
        ElseIf ColNum = -256 Then
            AutColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex _
                               (ColorMethod.ByAci, _
                                CType(256, Short))
        ElseIf ColNum > -256 And ColNum < 0 Then
            AutColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex _
                               (ColorMethod.ByAci, _
                                CType(Math.Abs(ColNum), Short))
        Else
            ' The lowest byte is passed first to FromRgb, which takes red first. For example,
            ' 33023 gives 33023 Mod 256 = 255, then 128 Mod 256 = 128, then 0, so the result is
            ' RGB 255,128,0. 16777215 gives 255,255,255. Bits above the third byte are dropped by
            ' the last Mod.
            ColNum = Math.Abs(ColNum)
            BluVal = CType(ColNum Mod 256, Byte)
            ColNum = CType((ColNum \ 256), Long)
            GrnVal = CType(ColNum Mod 256, Byte)
            ColNum = CType((ColNum \ 256), Long)
            RedVal = CType(ColNum Mod 256, Byte)
            AutColor = Autodesk.AutoCAD.Colors.Color.FromRgb(BluVal, GrnVal, RedVal)
        End If
        '
        Return AutColor
        '
    End Function
#End Region

#End Region

End Module
