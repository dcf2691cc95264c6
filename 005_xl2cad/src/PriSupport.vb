' Redraws linked spreadsheet ranges as the entity contents of block definitions in the active
' drawing. UpdateDrawing selects block inserts that carry this application's xdata, queues in
' AppSupport.AppPrcLst those whose source file exists and appears changed, and then calls
' UpdateCollection. Depending on AppSupport.AppMod, UpdateCollection either has Excel export each
' range to a binary record file, which the first DrawToBlock replays, or reads .xlsx cell data
' directly and passes it to the second DrawToBlock. Before each drawing call the module-level
' StySet is loaded from the link's style file, and the table overload reads its keys for layers,
' fills, borders, fonts and padding. Both overloads rebuild the block record behind the insert and
' convert stored colour numbers through Value2Color.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Windows
Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.Geometry
Imports Teigha.DatabaseServices

Module PriSupport

    Private Const DemMin As Integer = 2
    Private Const DemMax As Integer = 9

    Public AppOidLst As New List(Of ObjectId)
    Public StySet As Dictionary(Of String, String)

    ''' <summary>
    ''' Replays a binary record file into the block record BlkOid. Each record starts with an Int16
    ''' code. Codes 1 to 8 select an entity layout, and the loop ends once a code of 999 is read.
    ''' Text fields are stored as an Int16 character count followed by that many characters. The
    ''' result is True once the stream has been read through the end code. Read or drawing errors
    ''' are not caught and propagate to the caller.
    ''' </summary>
    Public Function DrawToBlock(ByVal FilNam As String, ByVal BlkOid As ObjectId) As Boolean

        Dim Rsp As Boolean = False

        Dim NxtEnt As Integer = 0

        Dim ImgLst As New List(Of String)

        Dim BlkTabRec As BlockTableRecord
        Dim StyCol As Dictionary(Of String, ObjectId)
        Dim SrcExt As Extents3d

        ' ObjectId.GetObject works inside the current top transaction, so a caller must have one
        ' open. Both callers in UpdateCollection start one before drawing.
        BlkTabRec = BlkOid.GetObject(OpenMode.ForWrite)
        ' The record's contents are emptied before any record is read, so the entities in the
        ' block come from this file alone.
        SupExtBlockRec.EmptyContents(BlkTabRec, Nothing)

        ' Text style names mapped to their ids in the active database. Only the MText records
        ' (code 3) look names up here.
        StyCol = SupExtDatabase.StyleDictionary(SupExtDatabase.ActDbs, False)

        SrcExt = New Extents3d

        Using BinRdr As BinaryReader = New BinaryReader(File.Open(FilNam, FileMode.Open))
            ' Loop runs until a code of 999 is read. A code outside 1 to 8 matches no case, so
            ' nothing more is read for it before the next Int16 code.
            Do

                NxtEnt = BinRdr.ReadInt16

                Select Case NxtEnt

                    ' Line record: start X, Y and end X, Y as doubles, an Int32 colour, layer
                    ' name, linetype name and a Single lineweight.
                    Case 1

                        Dim DblLx, DblLy, DblGx, DblGy As Double
                        DblLx = BinRdr.ReadDouble
                        DblLy = BinRdr.ReadDouble
                        DblGx = BinRdr.ReadDouble
                        DblGy = BinRdr.ReadDouble

                        Dim PtLft, PtRgt As Point3d
                        PtLft = New Point3d(DblLx, DblLy, 0.0)
                        PtRgt = New Point3d(DblGx, DblGy, 0.0)
                        Dim LinOid As ObjectId = SupExtBlockRec.AddLine(BlkTabRec, PtLft, PtRgt)

                        Dim LinObj As Line
                        LinObj = LinOid.GetObject(OpenMode.ForWrite)

                        ' Every colour field in the stream is an Int32 widened to Long, then
                        ' decoded by Value2Color into an ACI index, ByBlock, ByLayer or RGB.
                        Dim ColVal As Long = BinRdr.ReadInt32

                        LinObj.Color = Value2Color(ColVal)

                        ' Layer and linetype names are added to the active database through
                        ' LayerAdd and LtypeAdd, and their ids are assigned. The second text read
                        ' for the linetype must follow the layer text, because the fields are
                        ' consumed in stream order.
                        LinObj.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, New String(BinRdr.ReadChars(BinRdr.ReadInt16)), -1)
                        LinObj.LinetypeId = SupExtDatabase.LtypeAdd(SupExtDatabase.ActDbs, New String(BinRdr.ReadChars(BinRdr.ReadInt16)))
                        ' CInt rounds the stored Single to the nearest integer, with halves going
                        ' to the even value, so 2.5 becomes 2 and 3.5 becomes 4.
                        LinObj.LineWeight = CInt(BinRdr.ReadSingle)

                        SrcExt.AddExtents(LinObj.GeometricExtents)

                        NxtEnt = 0

                    ' Lightweight polyline record: Int16 vertex count, that many X, Y double
                    ' pairs, Single constant width, Int16 closed flag, Int32 colour, then layer
                    ' and linetype names.
                    Case 2

                        Dim DblVrtLst As New List(Of Point3d)
                        Dim DblNumVrt As Integer
                        DblNumVrt = BinRdr.ReadInt16
                        For cnt As Integer = 0 To DblNumVrt - 1
                            Dim DblVx, DblVy As Double
                            DblVx = BinRdr.ReadDouble
                            DblVy = BinRdr.ReadDouble
                            DblVrtLst.Add(New Point3d(DblVx, DblVy, 0.0))
                        Next

                        Dim PliObj As Polyline
                        PliObj = SupExtBlockRec.AddLwPolyline(BlkTabRec, DblVrtLst, Nothing)

                        PliObj.ConstantWidth = BinRdr.ReadSingle
                        Dim Clsd As Integer = BinRdr.ReadInt16
                        ' Only a stored flag of exactly 1 closes the polyline. Any other value
                        ' leaves it open.
                        PliObj.Closed = IIf(Clsd = 1, True, False)

                        Dim ColVal As Long = BinRdr.ReadInt32
                        PliObj.Color = Value2Color(ColVal)

                        PliObj.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, New String(BinRdr.ReadChars(BinRdr.ReadInt16)), -1)
                        PliObj.LinetypeId = SupExtDatabase.LtypeAdd(SupExtDatabase.ActDbs, New String(BinRdr.ReadChars(BinRdr.ReadInt16)))

                        SrcExt.AddExtents(PliObj.GeometricExtents)

                        NxtEnt = 0

                    ' MText record: insertion X, Y, then width, text height, Int16 attachment and
                    ' rotation as doubles. After these come a prefix text, an Int16 byte count to
                    ' skip, the content text, a style name, an Int32 colour, the layer name, an
                    ' Int16 and a final text.
                    Case 3

                        Dim DblInsLftx, DblInsLfty As Double
                        Dim PtInsLft As Point3d
                        DblInsLftx = BinRdr.ReadDouble
                        DblInsLfty = BinRdr.ReadDouble
                        PtInsLft = New Point3d(DblInsLftx, DblInsLfty, 0.0)

                        ' The MText is created with empty contents and a top-left attachment. The
                        ' size, attachment and rotation fields that follow in the stream then
                        ' overwrite those settings.
                        Dim MtxOid As ObjectId = SupExtBlockRec.AddMtext(BlkTabRec, PtInsLft, 0.0, AttachmentPoint.TopLeft, "")
                        Dim MtxObj As MText = MtxOid.GetObject(OpenMode.ForWrite)

                        MtxObj.Width = BinRdr.ReadDouble
                        MtxObj.TextHeight = BinRdr.ReadDouble
                        ' The Int16 is taken directly as an AttachmentPoint value, so 1 is TopLeft
                        ' and 9 is BottomRight.
                        MtxObj.Attachment = BinRdr.ReadInt16
                        MtxObj.Rotation = BinRdr.ReadDouble

                        Dim LyrTxt As String = New String(BinRdr.ReadChars(BinRdr.ReadInt16))
                        ' The Int16 here counts bytes, not characters. Seek moves the stream past
                        ' them from the current position, and the content text follows.
                        BinRdr.BaseStream.Seek(BinRdr.ReadInt16, SeekOrigin.Current)

                        Dim CmpTxt As String = New String(BinRdr.ReadChars(BinRdr.ReadInt16))
                        ' A trailing MText paragraph break is removed so the text does not end
                        ' with an empty line, e.g. "Total\P" becomes "Total".
                        If CmpTxt.EndsWith("\P") Then CmpTxt = CmpTxt.Substring(0, CmpTxt.Length - 2)

                        Dim StyTxt As String = New String(BinRdr.ReadChars(BinRdr.ReadInt16))

                        ' The first text read in the record is placed ahead of the content text.
                        MtxObj.Contents = LyrTxt & CmpTxt
                        ' The style is applied only when the name is non-empty and already defined
                        ' in the drawing. Otherwise the MText keeps its default style.
                        If StyTxt.IsValid And StyCol.ContainsKey(StyTxt) Then MtxObj.TextStyleId = StyCol(StyTxt)

                        Dim ColVal As Long = BinRdr.ReadInt32
                        MtxObj.Color = Value2Color(ColVal)

                        MtxObj.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, New String(BinRdr.ReadChars(BinRdr.ReadInt16)), -1)

                        ' These last two fields complete the text record. Reading them keeps the
                        ' reader aligned on the next record code.
                        Dim SavVis As Boolean = BinRdr.ReadInt16

                        Dim SavRot As String = New String(BinRdr.ReadChars(BinRdr.ReadInt16))

                        SrcExt.AddExtents(MtxObj.GeometricExtents)

                        NxtEnt = 0

                    ' Solid record: four X, Y double pairs in stored corner order, an Int32 colour
                    ' and a layer name.
                    Case 4

                        Dim LilVrt As New List(Of Point3d)

                        For LilPos As Integer = 0 To 3
                            Dim DblVx, DblVy As Double
                            DblVx = BinRdr.ReadDouble
                            DblVy = BinRdr.ReadDouble
                            LilVrt.Add(New Point3d(DblVx, DblVy, 0.0))
                        Next

                        Dim SolObj As Solid
                        SolObj = SupExtBlockRec.AddSolid(BlkTabRec, LilVrt)

                        Dim ColVal As Long = BinRdr.ReadInt32
                        SolObj.Color = Value2Color(ColVal)

                        SolObj.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, New String(BinRdr.ReadChars(BinRdr.ReadInt16)), -1)

                        SrcExt.AddExtents(SolObj.GeometricExtents)

                        NxtEnt = 0

                    ' Hatch record: Int16 boundary vertex count, X, Y pairs, pattern name, Single
                    ' scale, pattern angle in degrees, an Int16 passed to AddHatch, an Int32
                    ' colour and a layer name.
                    Case 5

                        Dim DblVrtLst As New List(Of Point3d)
                        Dim DblNumVrt As Integer
                        DblNumVrt = BinRdr.ReadInt16
                        For cnt As Integer = 0 To DblNumVrt - 1
                            Dim DblVx, DblVy As Double
                            DblVx = BinRdr.ReadDouble
                            DblVy = BinRdr.ReadDouble
                            DblVrtLst.Add(New Point3d(DblVx, DblVy, 0.0))
                        Next

                        Dim HatPat As String = New String(BinRdr.ReadChars(BinRdr.ReadInt16))
                        Dim HatSca, HatAng As Double

                        HatSca = BinRdr.ReadSingle
                        ' The stream stores degrees. AddHatch and PatternAngle are given radians,
                        ' e.g. 45 becomes about 0.7854.
                        HatAng = SupGenMath.Deg2Rad(BinRdr.ReadDouble)

                        Dim SolObj As Hatch
                        ' The Int16 is read inline as an argument, so it is consumed after the
                        ' angle and before the colour. It fills the same AddHatch argument that
                        ' the table overload gives HatAss.
                        SolObj = SupExtBlockRec.AddHatch(BlkTabRec, DblVrtLst, HatPat, HatSca, HatAng, BinRdr.ReadInt16, False)
                        ' PatternAngle is assigned again after creation with the same radian
                        ' value.
                        SolObj.PatternAngle = HatAng

                        Dim ColVal As Long = BinRdr.ReadInt32
                        SolObj.Color = Value2Color(ColVal)

                        SolObj.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, New String(BinRdr.ReadChars(BinRdr.ReadInt16)), -1)

                        SrcExt.AddExtents(SolObj.GeometricExtents)

                        NxtEnt = 0

                    ' Circle record: centre X, Y as doubles, radius as a Single, an Int32 colour,
                    ' layer name, linetype name and a Single lineweight.
                    Case 6

                        Dim DblCx, DblCy, DblRad As Double
                        Dim PtCen As Point3d

                        DblCx = BinRdr.ReadDouble
                        DblCy = BinRdr.ReadDouble
                        PtCen = New Point3d(DblCx, DblCy, 0)

                        DblRad = BinRdr.ReadSingle

                        Dim CirObj As Circle
                        CirObj = SupExtBlockRec.AddCircle(BlkTabRec, PtCen, DblRad)

                        Dim ColVal As Long = BinRdr.ReadInt32
                        CirObj.Color = Value2Color(ColVal)

                        CirObj.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, New String(BinRdr.ReadChars(BinRdr.ReadInt16)), -1)
                        CirObj.LinetypeId = SupExtDatabase.LtypeAdd(SupExtDatabase.ActDbs, New String(BinRdr.ReadChars(BinRdr.ReadInt16)))
                        CirObj.LineWeight = CInt(BinRdr.ReadSingle)

                        SrcExt.AddExtents(CirObj.GeometricExtents)

                        NxtEnt = 0

                    ' Raster image record: image file name, insertion X, Y, then two doubles
                    ' passed to AddImage as its size values.
                    Case 7

                        Dim InsFil As String = New String(BinRdr.ReadChars(BinRdr.ReadInt16))

                        Dim ImgIx, ImgIy, ImgZx, ImgZy As Double
                        Dim ImgLoc As Point3d

                        ImgIx = BinRdr.ReadDouble
                        ImgIy = BinRdr.ReadDouble
                        ImgLoc = New Point3d(ImgIx, ImgIy, 0)

                        ImgZx = BinRdr.ReadDouble
                        ImgZy = BinRdr.ReadDouble

                        Dim ImgDef As RasterImageDef
                        ImgDef = SupExtDatabase.ImageLoad(SupExtDatabase.ActDbs, InsFil)

                        Dim ImgRef As RasterImage
                        ImgRef = SupExtBlockRec.AddImage(BlkTabRec, ImgDef, ImgLoc, ImgZx, ImgZy)
                        ' Database defaults are applied after the image is added, and the image is
                        ' then placed on layer 0. Images take no colour or layer from the stream.
                        ImgRef.SetDatabaseDefaults()
                        ImgRef.LayerId = SupExtDatabase.ActDbs.LayerZero
                        SrcExt.AddExtents(ImgRef.GeometricExtents)

                        NxtEnt = 0

                    ' Metafile record: file name, base X, Y, then the target width and height that
                    ' the imported entities are scaled to fit.
                    Case 8

                        Dim InsFil As String = New String(BinRdr.ReadChars(BinRdr.ReadInt16))

                        Dim InsIx, InsIy, InsWid, InsHgt As Double
                        Dim InsBse As Point3d

                        InsIx = BinRdr.ReadDouble
                        InsIy = BinRdr.ReadDouble
                        InsBse = New Point3d(InsIx, InsIy, 0)

                        InsWid = BinRdr.ReadDouble
                        InsHgt = BinRdr.ReadDouble

                        ' If the metafile is missing, nothing is drawn for this record. Its name
                        ' is still queued for deletion below.
                        If System.IO.File.Exists(InsFil) Then

                            ' The metafile is imported at scale 1.0, so its natural extents can be
                            ' measured before scaling.
                            Dim EntCol As List(Of Entity) = GenMetafile.ImportWMF(InsFil, 1.0)

                            If EntCol.Count > 0 Then

                                Dim EntExt As Extents3d
                                EntExt = New Extents3d

                                For Each TmpEnt As Entity In EntCol
                                    EntExt.AddExtents(TmpEnt.GeometricExtents)
                                Next

                                Dim SclVrt As Double
                                ' One uniform factor is used, the mean of the vertical and
                                ' horizontal ratios. A 20 by 10 import fitted to width 10 and
                                ' height 4 gives SclHor 0.5 and SclVrt 0.4, so both axes are
                                ' scaled by 0.45.
                                SclVrt = InsHgt / EntExt.Height
                                Dim SclHor As Double
                                SclHor = InsWid / EntExt.Width
                                Dim SclFac As Double = SclVrt.Add(SclHor).MultiplyBy(0.5)

                                For Each AddEnt As Entity In EntCol

                                    ' Scaling is about the origin, followed by a shift of the
                                    ' insertion base. The entities reach the base only as far as
                                    ' their own coordinates start at the origin.
                                    AddEnt.TransformBy(Matrix3d.Scaling(SclFac, New Point3d))
                                    Dim EntVct As New Vector3d(InsBse.X, InsBse.Y, 0)
                                    AddEnt.TransformBy(Matrix3d.Displacement(EntVct))

                                    ' The imported entities are new objects. Each is appended to
                                    ' the block and registered with the editor's transaction, so
                                    ' it is committed along with the rest.
                                    BlkTabRec.AppendEntity(AddEnt)
                                    SupExtEditor.ActTrn.AddNewlyCreatedDBObject(AddEnt, True)

                                    SrcExt.AddExtents(AddEnt.GeometricExtents)

                                Next

                            End If

                        End If

                        ' Only metafile names are collected. Image files from code 7 stay in place
                        ' because the drawing references them.
                        ImgLst.Add(InsFil)

                End Select

            Loop While (Not NxtEnt = 999)
            BinRdr.Close()
        End Using

        ' Rsp is set only after the Using block has read the whole stream. An exception while
        ' reading exits before this point.
        Rsp = True

        ' Each collected metafile is deleted once drawing is finished, whether or not it existed
        ' when its record was read.
        If ImgLst.Count > 0 Then
            For Each CurFil As String In ImgLst
                File.Delete(CurFil)
            Next
        End If

        Return Rsp

    End Function

    ''' <summary>
    ''' Draws a parsed spreadsheet range into the block record BlkOid. Cells are walked in rows from
    ''' the top down and in columns from left to right. Each cell gets a fill, borders and text.
    ''' Fills, borders and text are first collected in lists, then merged and appended in that
    ''' order, so text lies above borders and borders above fills. Images, free text and vector
    ''' shapes from the table data are added afterwards, and an optional background solid goes to
    ''' the bottom. Settings come from StySet, which must be loaded first. The function has no path
    ''' that returns False.
    ''' </summary>
    Public Function DrawToBlock(ByVal TblDat As ExcelXmlDriver.TableData, ByVal BlkOid As ObjectId)

        ' Margin kept between a cell edge and a text anchor, in drawing units, for every alignment
        ' that sits against an edge.
        Dim ValBak As Double = 0.035
        Dim FntMphFac As Double

        Dim BlkTabRec As BlockTableRecord = BlkOid.GetObject(OpenMode.ForWrite)
        ' The block is emptied first, so repeated updates replace rather than stack earlier
        ' output.
        SupExtBlockRec.EmptyContents(BlkTabRec, Nothing)

        Dim BkgExt As Extents3d
        BkgExt = New Extents3d

        '*** Text Scaling Factor...
        FntMphFac = 0.65
        ' Cell font sizes are multiplied by this factor, 0.65 unless StySet has a valid FntScale,
        ' e.g. size 11 gives a text height of 7.15.
        If AppSupport.HasValidKey(StySet, "FntScale") Then FntMphFac = StySet.Item("FntScale").ToDouble

        Dim NxtRec As Integer = 0
        Dim NxtCel As Integer = 0

        ' Solids, border polylines and cell texts are held here, outside the database, until the
        ' grid is finished. Solids and borders can then be merged before appending, and each group
        ' is appended as a whole.
        Dim SolLst As New List(Of Solid)
        Dim PliLst As New List(Of Polyline)

        Dim TxtLst As New List(Of MText)

        ' Top edge of the current row. It starts at 0 and decreases by each row height, so the
        ' table extends downward into negative Y.
        Dim RowPos As Double = 0

        ' The progress bar steps once per row and is stopped after the last row.
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Generating:", TblDat.RowHgt.Count)

        '*** Process Top-Down...
        '*** Set Parameters...
        For RowCnt As Integer = 1 To TblDat.RowHgt.Count

            ' Left edge of the current column. It is reset to 0 at the start of every row.
            Dim ColPos As Double = 0
            Dim ColRng As Integer

            '*** Font Overrides...
            ColRng = 0
            ' Counts how many of the four font override keys are set. Zero means inline font codes
            ' are used, and any other count switches to override text styles below.
            If AppSupport.HasValidKey(StySet, "FntOvrNormal") Then ColRng = ColRng + 1
            If AppSupport.HasValidKey(StySet, "FntOvrItalic") Then ColRng = ColRng + 1
            If AppSupport.HasValidKey(StySet, "FntOvrBold") Then ColRng = ColRng + 1
            If AppSupport.HasValidKey(StySet, "FntOvrBoldItalic") Then ColRng = ColRng + 1

            ' Text style names mapped to their ids. The map is used only to resolve the font
            ' override style names.
            Dim StyCol As Dictionary(Of String, ObjectId) = SupExtDatabase.StyleDictionary(SupExtDatabase.ActDbs, False)

            For ColCnt As Integer = 1 To TblDat.ColWid.Count

                ' Every cell in CelLst is scanned for each grid position, and only the cell whose
                ' 1-based position matches is drawn. A cell appears once, at its top-left
                ' position, and its span sets how far its fill, borders and text extend.
                For Each CelObj As ExcelXmlDriver.CellData In TblDat.CelLst

                    If CelObj.RowPos = RowCnt AndAlso CelObj.ColPos = ColCnt Then

                        Dim CelExtWid As Double = 0
                        For ColSpn As Integer = 1 To CelObj.ColSpn
                            ' RowPos and ColPos in the cells are 1-based, while ColWid and RowHgt
                            ' are zero-based lists, hence the -2. For example, a cell in column 3
                            ' spanning 2 columns sums ColWid(2) + ColWid(3). Columns spanned beyond
                            ' the last column of the range add no width, as rows do below.
                            If (ColCnt + ColSpn - 2) < TblDat.ColWid.Count Then
                                CelExtWid = CelExtWid + TblDat.ColWid.Item(ColCnt + ColSpn - 2)
                            End If
                        Next

                        ' Row spans add heights the same way as column spans, e.g. a cell in row 2
                        ' spanning 3 rows sums RowHgt(1), RowHgt(2) and RowHgt(3) when those
                        ' exist.
                        Dim CelExtHgt As Double = 0
                        For RowSpn As Integer = 1 To CelObj.RowSpn
                            If (RowCnt + RowSpn - 2) < TblDat.RowHgt.Count Then
                                CelExtHgt = CelExtHgt + TblDat.RowHgt.Item(RowCnt + RowSpn - 2)
                            End If
                        Next

                        '*** check fill pattern data
                        If AppSupport.HasValidKey(StySet, "FillData") AndAlso Not CBool(StySet.Item("FillData")) Then CelObj.FilPat = "NONE"

                        ' When FillData is False, the fill pattern is overwritten with NONE on the
                        ' cell object itself, so no fill is drawn.
                        If Not CelObj.FilPat.ToUpper = "NONE" Then

                            Dim FilPnt As List(Of Point3d)
                            FilPnt = New List(Of Point3d)
                            ' Corners of the cell area in the order bottom-left, top-left,
                            ' top-right, bottom-right.
                            FilPnt.Add(New Point3d(ColPos, RowPos - CelExtHgt, 0))
                            FilPnt.Add(New Point3d(ColPos, RowPos, 0))
                            FilPnt.Add(New Point3d(ColPos + CelExtWid, RowPos, 0))
                            FilPnt.Add(New Point3d(ColPos + CelExtWid, RowPos - CelExtHgt, 0))

                            Select Case CelObj.FilPat.ToUpper

                                Case "SOLID"

                                    ' Value2Color turns 16777215 into RGB 255, 255, 255, and a
                                    ' solid fill of that value is not drawn.
                                    If CelObj.FilCol <> 16777215 Then

                                        ' A Solid joins its third and fourth corners across from
                                        ' the first two. Passing bottom-left, top-left,
                                        ' bottom-right, top-right therefore fills the rectangle
                                        ' without crossing itself.
                                        Dim TmpSol As Solid = New Solid(FilPnt(0), FilPnt(1), FilPnt(3), FilPnt(2))
                                        TmpSol.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                                        TmpSol.LayerId = SupExtDatabase.ActDbs.LayerZero
                                        TmpSol.Color = Value2Color(CelObj.FilCol)

                                        BkgExt.AddExtents(TmpSol.GeometricExtents)

                                        ' The solid is only collected here. It joins the database
                                        ' later, after same-coloured neighbours have been merged.
                                        SolLst.Add(TmpSol)

                                    End If

                                Case Else

                                    Dim HatPat As String = ""
                                    Dim HatAng As Double = 0.0
                                    Dim HatAss As Boolean = False
                                    Dim HatSca As Double = 0.0

                                    ' Spreadsheet pattern names map to hatch settings. The gray
                                    ' levels use DOTS, with a larger scale for the lighter names.
                                    ' The line patterns use ANSI31 or ANSI37 at an angle in
                                    ' degrees. Each DARK name matches its LIGHT name except that
                                    ' HatAss is True.
                                    Select Case CelObj.FilPat.ToUpper
                                        Case "DARKGRAY"
                                            HatPat = "DOTS"
                                            HatSca = 15.0
                                        Case "MEDIUMGRAY"
                                            HatPat = "DOTS"
                                            HatSca = 20.0
                                        Case "LIGHTGRAY"
                                            HatPat = "DOTS"
                                            HatSca = 30.0
                                        Case "GRAY125"
                                            HatPat = "DOTS"
                                            HatSca = 40.0
                                        Case "GRAY0625"
                                            HatPat = "DOTS"
                                            HatSca = 50.0
                                        Case "DARKHORIZONTAL"
                                            HatPat = "ANSI31"
                                            HatSca = 20.0
                                            HatAng = 135.0
                                            HatAss = True
                                        Case "DARKVERTICAL"
                                            HatPat = "ANSI31"
                                            HatSca = 20.0
                                            HatAng = 45.0
                                            HatAss = True
                                        Case "DARKDOWN"
                                            HatPat = "ANSI31"
                                            HatSca = 20.0
                                            HatAng = 90.0
                                            HatAss = True
                                        Case "DARKUP"
                                            HatPat = "ANSI31"
                                            HatSca = 20.0
                                            HatAss = True
                                        Case "DARKGRID"
                                            HatPat = "ANSI37"
                                            HatSca = 20.0
                                            HatAng = 90
                                            HatAss = True
                                        Case "DARKTRELLIS"
                                            HatPat = "ANSI37"
                                            HatSca = 20.0
                                            HatAng = 0
                                            HatAss = True
                                        Case "LIGHTHORIZONTAL"
                                            HatPat = "ANSI31"
                                            HatSca = 20.0
                                            HatAng = 135.0
                                        Case "LIGHTVERTICAL"
                                            HatPat = "ANSI31"
                                            HatSca = 20.0
                                            HatAng = 45.0
                                        Case "LIGHTDOWN"
                                            HatPat = "ANSI31"
                                            HatAng = 90.0
                                            HatSca = 20.0
                                        Case "LIGHTUP"
                                            HatPat = "ANSI31"
                                            HatSca = 20.0
                                        Case "LIGHTGRID"
                                            HatPat = "ANSI37"
                                            HatSca = 20.0
                                            HatAng = 45.0
                                        Case "LIGHTTRELLIS"
                                            HatPat = "ANSI37"
                                            HatSca = 20.0
                                            HatAng = 0
                                    End Select

                                    ' A pattern name with no mapping leaves HatPat empty, and no
                                    ' hatch is drawn. Hatches go straight into the block and are
                                    ' never merged.
                                    If HatPat.IsValid Then

                                        Dim HatObj As Hatch = SupExtBlockRec.AddHatch(BlkTabRec, FilPnt, HatPat, HatSca, SupGenMath.Deg2Rad(HatAng), HatAss, False)
                                        BkgExt.AddExtents(HatObj.GeometricExtents)

                                        HatObj.EvaluateHatch(False)

                                    End If

                            End Select

                        End If

                        '*** Check output border data...
                        If AppSupport.HasValidKey(StySet, "CellBord") AndAlso Not CBool(StySet.Item("CellBord")) Then CelObj.BrdCol = Nothing
                        ' Setting CellBord to False clears the cell's border collection, and this
                        ' block is skipped.
                        If Not CelObj.BrdCol Is Nothing Then

                            ' BrdTyp codes: A outlines the whole cell as a closed four-vertex
                            ' polyline. T, B, L and R each draw one two-vertex edge of the spanned
                            ' area.
                            For Each CelLin As ExcelXmlDriver.Border In CelObj.BrdCol

                                '*** Top = 1
                                '*** Left = 2
                                '*** Bottom = 3
                                '*** Right = 4

                                Dim BrdLin As Polyline
                                ' The constructor argument reserves vertex capacity only. The
                                ' vertices are added in the Select below.
                                BrdLin = New Polyline(IIf(CelLin.BrdTyp = "A", 4, 2))

                                BrdLin.SetDatabaseDefaults(SupExtDatabase.ActDbs)

                                Select Case CelLin.BrdTyp
                                    Case "A"
                                        BrdLin.AddVertexAt(0, New Point2d(ColPos, RowPos - CelExtHgt), 0, 0, 0)
                                        BrdLin.AddVertexAt(1, New Point2d(ColPos, RowPos), 0, 0, 0)
                                        BrdLin.AddVertexAt(2, New Point2d(ColPos + CelExtWid, RowPos), 0, 0, 0)
                                        BrdLin.AddVertexAt(3, New Point2d(ColPos + CelExtWid, RowPos - CelExtHgt), 0, 0, 0)
                                        BrdLin.Closed = True
                                    Case "T"
                                        BrdLin.AddVertexAt(0, New Point2d(ColPos, RowPos), 0, 0, 0)
                                        BrdLin.AddVertexAt(1, New Point2d(ColPos + CelExtWid, RowPos), 0, 0, 0)
                                    Case "B"
                                        BrdLin.AddVertexAt(0, New Point2d(ColPos, RowPos - CelExtHgt), 0, 0, 0)
                                        BrdLin.AddVertexAt(1, New Point2d(ColPos + CelExtWid, RowPos - CelExtHgt), 0, 0, 0)
                                    Case "L"
                                        BrdLin.AddVertexAt(0, New Point2d(ColPos, RowPos - CelExtHgt), 0, 0, 0)
                                        BrdLin.AddVertexAt(1, New Point2d(ColPos, RowPos), 0, 0, 0)
                                    Case "R"
                                        BrdLin.AddVertexAt(0, New Point2d(ColPos + CelExtWid, RowPos - CelExtHgt), 0, 0, 0)
                                        BrdLin.AddVertexAt(1, New Point2d(ColPos + CelExtWid, RowPos), 0, 0, 0)
                                End Select

                                '*** LineWeight = 1, 2, 3
                                '*** Thin = 0.25
                                '*** Medium = 0.50
                                '*** Thick = 1.00

                                Select Case CelLin.BrdWgt

                                    ' Border weights 1, 2 and 3 take their width from PolyThinFac,
                                    ' PolyMedFac and PolyThickFac. Any other weight keeps the
                                    ' default width.
                                    Case 1
                                        BrdLin.ConstantWidth = StySet.Item("PolyThinFac").ToDouble
                                    Case 2
                                        BrdLin.ConstantWidth = StySet.Item("PolyMedFac").ToDouble
                                    Case 3
                                        BrdLin.ConstantWidth = StySet.Item("PolyThickFac").ToDouble

                                End Select

                                ' Without a valid LineLayer key, borders keep the layer set by
                                ' SetDatabaseDefaults.
                                If AppSupport.HasValidKey(StySet, "LineLayer") Then BrdLin.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, StySet.Item("LineLayer"), -1)
                                BrdLin.Color = Value2Color(CelLin.BrdCol)

                                BkgExt.AddExtents(BrdLin.GeometricExtents)

                                ' Borders are collected so that shared and touching edges can be
                                ' merged before they are appended.
                                PliLst.Add(BrdLin)

                            Next

                        End If

                        '*** Handle text generation...
                        If SupExtStrings.IsValid(CelObj.TxtStr) Then

                            '*** 1-9 pic box...
                            '******************
                            '* 7 * 8 * 9 *
                            '******************
                            '* 4 * 5 * 6 *
                            '******************
                            '* 1 * 2 * 3 *
                            '******************

                            '*** Anchors...
                            Dim TxtWid As Double
                            Dim TxtHgt As Double

                            ' By the code, TxtAli 1 to 3 place the anchor near the top edge, 4 to
                            ' 6 at mid-height and 7 to 9 near the bottom. Within each row of three
                            ' the anchor is left, centre and right. This matches the
                            ' AttachmentPoint values TopLeft = 1 through BottomRight = 9 assigned
                            ' below. TxtWid is measured right from the cell's left edge and TxtHgt
                            ' down from its top edge.
                            Select Case CelObj.TxtAli

                                Case 1
                                    TxtWid = ValBak
                                    TxtHgt = ValBak
                                Case 2
                                    TxtWid = CelExtWid * 0.5
                                    TxtHgt = ValBak
                                Case 3
                                    TxtWid = CelExtWid - ValBak
                                    TxtHgt = ValBak
                                Case 4
                                    TxtWid = ValBak
                                    TxtHgt = CelExtHgt * 0.5
                                Case 5
                                    TxtWid = CelExtWid * 0.5
                                    TxtHgt = CelExtHgt * 0.5
                                Case 6
                                    TxtWid = CelExtWid - ValBak
                                    TxtHgt = CelExtHgt * 0.5
                                Case 7
                                    TxtWid = ValBak
                                    TxtHgt = CelExtHgt - ValBak
                                Case 8
                                    TxtWid = CelExtWid * 0.5
                                    TxtHgt = CelExtHgt - ValBak
                                Case 9
                                    TxtWid = CelExtWid - ValBak
                                    TxtHgt = CelExtHgt - ValBak

                            End Select

                            ' Read without a key check for every text cell, so FntPadPt must be
                            ' present in StySet.
                            Dim PadVal As Double = StySet.Item("FntPadPt").ToDouble

                            ' A positive pad moves the anchor further inward from each edge it is
                            ' kept against. Top anchors move down, bottom anchors up, left anchors
                            ' right and right anchors left, and centre alignment 5 is unchanged.
                            ' With pad 0.1, alignment 1 moves from offset (0.035, 0.035) to
                            ' (0.135, 0.135).
                            If PadVal > 0.0 Then

                                Select Case CelObj.TxtAli
                                    Case 1
                                        TxtHgt = TxtHgt + PadVal
                                        TxtWid = TxtWid + PadVal
                                    Case 2
                                        TxtHgt = TxtHgt + PadVal
                                    Case 3
                                        TxtHgt = TxtHgt + PadVal
                                        TxtWid = TxtWid - PadVal
                                    Case 4
                                        TxtWid = TxtWid + PadVal
                                    Case 5
                                    Case 6
                                        TxtWid = TxtWid - PadVal
                                    Case 7
                                        TxtHgt = TxtHgt - PadVal
                                        TxtWid = TxtWid + PadVal
                                    Case 8
                                        TxtHgt = TxtHgt - PadVal
                                    Case 9
                                        TxtHgt = TxtHgt - PadVal
                                        TxtWid = TxtWid - PadVal
                                End Select

                            End If

                            Dim CelTxt As MText
                            CelTxt = New MText

                            CelTxt.SetDatabaseDefaults(SupExtDatabase.ActDbs)

                            ' Offsets are applied from the cell's top-left corner. For a 2 by 0.5
                            ' cell with alignment 5, the location is (ColPos + 1, RowPos - 0.25).
                            CelTxt.Location = New Point3d(ColPos + TxtWid, RowPos - TxtHgt, 0.0)
                            CelTxt.Attachment = CelObj.TxtAli
                            CelTxt.TextHeight = CelObj.FntSiz * FntMphFac
                            ' Wrapped cells get a wrap width equal to the full spanned cell width.
                            ' Unwrapped text keeps the default width.
                            If CelObj.TxtWrp Then CelTxt.Width = CelExtWid

                            Dim CelFnt As String = ""
                            ' Builds an inline MText font code from the cell font, e.g. Arial,
                            ' bold and not italic gives "\fArial|b1|i0;".
                            CelFnt = CelFnt & "\f" & CelObj.FntNam & "|b"
                            CelFnt = CelFnt & IIf(CelObj.FntBld, 1, 0) & "|i"
                            CelFnt = CelFnt & IIf(CelObj.FntIta, 1, 0) & ";"

                            ' With no overrides configured, FontProp set to "False" removes the
                            ' inline code, so the text takes its look from the default style.
                            If ColRng = 0 Then
                                If AppSupport.HasValidKey(StySet, "FontProp") Then
                                    If StySet.Item("FontProp") = "False" Then CelFnt = ""
                                End If
                            Else
                                ' With overrides configured, the override key matching the cell's
                                ' bold and italic combination is used. The inline code is dropped
                                ' only when that key names a style defined in the drawing, and
                                ' otherwise it stays. FontProp is not checked in this branch.
                                If Not CelObj.FntBld AndAlso Not CelObj.FntIta Then
                                    If AppSupport.HasValidKey(StySet, "FntOvrNormal") Then
                                        If StyCol.ContainsKey(StySet.Item("FntOvrNormal")) Then
                                            CelTxt.TextStyleId = StyCol.Item(StySet.Item("FntOvrNormal"))
                                            CelFnt = ""
                                        End If
                                    End If
                                ElseIf CelObj.FntBld AndAlso CelObj.FntIta Then
                                    If AppSupport.HasValidKey(StySet, "FntOvrBoldItalic") Then
                                        If StyCol.ContainsKey(StySet.Item("FntOvrBoldItalic")) Then
                                            CelTxt.TextStyleId = StyCol.Item(StySet.Item("FntOvrBoldItalic"))
                                            CelFnt = ""
                                        End If
                                    End If
                                ElseIf CelObj.FntBld Then
                                    If AppSupport.HasValidKey(StySet, "FntOvrBold") Then
                                        If StyCol.ContainsKey(StySet.Item("FntOvrBold")) Then
                                            CelTxt.TextStyleId = StyCol.Item(StySet.Item("FntOvrBold"))
                                            CelFnt = ""
                                        End If
                                    End If
                                ElseIf CelObj.FntIta Then
                                    If AppSupport.HasValidKey(StySet, "FntOvrItalic") Then
                                        If StyCol.ContainsKey(StySet.Item("FntOvrItalic")) Then
                                            CelTxt.TextStyleId = StyCol.Item(StySet.Item("FntOvrItalic"))
                                            CelFnt = ""
                                        End If
                                    End If
                                End If
                            End If

                            CelTxt.Contents = CelFnt & CelObj.TxtStr

                            ' Without a valid TextLayer key, cell text goes on layer 0.
                            If AppSupport.HasValidKey(StySet, "TextLayer") Then
                                CelTxt.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, StySet.Item("TextLayer"), -1)
                            Else
                                CelTxt.LayerId = SupExtDatabase.ActDbs.LayerZero
                            End If
                            CelTxt.Color = Value2Color(CelObj.FntCol)

                            BkgExt.AddExtents(CelTxt.GeometricExtents)

                            TxtLst.Add(CelTxt)

                        End If

                    End If

                Next
                ' The column edge advances by this column's width whether or not a cell started
                ' here, keeping later columns aligned under spans and gaps.
                ColPos = ColPos + TblDat.ColWid.Item(ColCnt - 1)

            Next ColCnt
            ' The row edge moves down by the row's height, taken from the 0-based list at RowCnt -
            ' 1.
            RowPos = RowPos - TblDat.RowHgt.Item(RowCnt - 1)

            '*** Bump Progress Bar...
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

        Next RowCnt

        '*** Stop Progress Bar...
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

        ' Merges same-coloured fill solids in two passes. Each pass compares every pair not yet
        ' marked in SolDel. The first pass matches corners 2 and 3 of one solid with corners 1 and
        ' 0 of another. The first solid takes the other's corners 2 and 3, and the other is
        ' marked. Marked solids take part in no further matches.
        If SolLst.Count > 0 Then
            Dim SolDel As New List(Of Integer)
            If SolLst.Count > 1 Then
                For SolCnt1 As Integer = 0 To SolLst.Count - 1
                    If Not SolDel.Contains(SolCnt1) Then
                        For SolCnt2 As Integer = 0 To SolLst.Count - 1
                            If Not SolDel.Contains(SolCnt2) AndAlso Not SolCnt1.Equals(SolCnt2) Then
                                Dim SolEnt1 As Solid = SolLst.Item(SolCnt1)
                                Dim SolEnt2 As Solid = SolLst.Item(SolCnt2)
                                If SolEnt1.Color.Equals(SolEnt2.Color) Then
                                    Dim SolVrt1 As List(Of Point3d) = SolEnt1.GetCorners
                                    Dim SolVrt2 As List(Of Point3d) = SolEnt2.GetCorners
                                    If SolVrt1.Item(2).Equals(SolVrt2.Item(1)) Then
                                        If SolVrt1.Item(3).Equals(SolVrt2.Item(0)) Then
                                            SolVrt1.Item(2) = SolVrt2.Item(2)
                                            SolVrt1.Item(3) = SolVrt2.Item(3)
                                            SolEnt1.SetCorners(SolVrt1)
                                            SolDel.Add(SolCnt2)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
                ' Second pass: when corner 0 of the first solid equals corner 1 of the other and
                ' corner 3 equals corner 2, the first takes the other's corners 0 and 3, and the
                ' other is marked.
                For SolCnt1 As Integer = 0 To SolLst.Count - 1
                    If Not SolDel.Contains(SolCnt1) Then
                        For SolCnt2 As Integer = 0 To SolLst.Count - 1
                            If Not SolDel.Contains(SolCnt2) AndAlso Not SolCnt1.Equals(SolCnt2) Then
                                Dim SolEnt1 As Solid = SolLst.Item(SolCnt1)
                                Dim SolEnt2 As Solid = SolLst.Item(SolCnt2)
                                If SolEnt1.Color.Equals(SolEnt2.Color) Then
                                    Dim SolVrt1 As List(Of Point3d) = SolEnt1.GetCorners
                                    Dim SolVrt2 As List(Of Point3d) = SolEnt2.GetCorners
                                    If SolVrt1.Item(0).Equals(SolVrt2.Item(1)) Then
                                        If SolVrt1.Item(3).Equals(SolVrt2.Item(2)) Then
                                            SolVrt1.Item(0) = SolVrt2.Item(0)
                                            SolVrt1.Item(3) = SolVrt2.Item(3)
                                            SolEnt1.SetCorners(SolVrt1)
                                            SolDel.Add(SolCnt2)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            ' Unmarked solids go into the block, on the FillLayer layer when that key is valid and
            ' otherwise on layer 0 as set at creation. Every solid in the list, merged away or
            ' not, is disposed here.
            For SolCnt As Integer = 0 To SolLst.Count - 1
                Dim SolEnt As Solid = SolLst.Item(SolCnt)
                If Not SolDel.Contains(SolCnt) Then
                    If AppSupport.HasValidKey(StySet, "FillLayer") Then SolEnt.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, StySet.Item("FillLayer"), -1)
                    BlkTabRec.AppendEntity(SolEnt)
                    SupExtEditor.ActTrn.AddNewlyCreatedDBObject(SolEnt, True)
                End If
                SolEnt.Dispose()
            Next
        End If

        ' Merges two-vertex border segments with equal width and colour. Closed four-vertex
        ' outlines are never merged. A segment marked in PliDel is not appended.
        If PliLst.Count > 0 Then
            Dim PliDel As New List(Of Integer)
            If PliLst.Count > 1 Then
                For PliCnt1 As Integer = 0 To PliLst.Count - 1
                    If Not PliDel.Contains(PliCnt1) Then
                        For PliCnt2 As Integer = 0 To PliLst.Count - 1
                            If Not PliDel.Contains(PliCnt2) AndAlso Not PliCnt1.Equals(PliCnt2) Then
                                Dim PliObj1 As Polyline = PliLst.Item(PliCnt1)
                                Dim PliObj2 As Polyline = PliLst.Item(PliCnt2)
                                If PliObj1.NumberOfVertices = 2 AndAlso PliObj2.NumberOfVertices = 2 Then
                                    If PliObj1.ConstantWidth.Equals(PliObj2.ConstantWidth) Then
                                        If PliObj1.Color.Equals(PliObj2.Color) Then
                                            Dim p00 As Point2d = PliObj1.GetPoint2dAt(0)
                                            Dim p01 As Point2d = PliObj1.GetPoint2dAt(1)
                                            Dim p10 As Point2d = PliObj2.GetPoint2dAt(0)
                                            Dim p11 As Point2d = PliObj2.GetPoint2dAt(1)
                                            ' An identical segment is dropped. For example, a
                                            ' cell's right edge and the next cell's left edge both
                                            ' run from (x, top - h) to (x, top) and reduce to one
                                            ' line.
                                            If p00.Equals(p10) AndAlso p01.Equals(p11) Then
                                                PliDel.Add(PliCnt2)
                                            Else
                                                ' Segments are joined only when their direction
                                                ' angles are exactly equal, so a reversed segment is
                                                ' never joined. End-to-start joins extend the first
                                                ' segment, e.g. (0,0)-(2,0) and (2,0)-(5,0) become
                                                ' (0,0)-(5,0).
                                                If p00.GetVectorTo(p01).Angle.Equals(p10.GetVectorTo(p11).Angle) Then
                                                    If p01.Equals(p10) Then
                                                        PliObj1.SetPointAt(1, p11)
                                                        PliDel.Add(PliCnt2)
                                                    ElseIf p00.Equals(p11) Then
                                                        PliObj1.SetPointAt(0, p10)
                                                        PliDel.Add(PliCnt2)
                                                    ElseIf p00.Equals(p10) Then
                                                        ' With a shared start point, the first segment keeps
                                                        ' the farther of the two end points, and the other
                                                        ' segment is dropped.
                                                        If p00.GetDistanceTo(p11) > p00.GetDistanceTo(p01) Then PliObj1.SetPointAt(1, p11)
                                                        PliDel.Add(PliCnt2)
                                                    End If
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
            For PliCnt As Integer = 0 To PliLst.Count - 1
                Dim PliObj As Polyline = PliLst.Item(PliCnt)
                If Not PliDel.Contains(PliCnt) Then
                    BlkTabRec.AppendEntity(PliObj)
                    SupExtEditor.ActTrn.AddNewlyCreatedDBObject(PliObj, True)
                End If
                PliObj.Dispose()
            Next
        End If

        ' Cell text is appended last of the three groups, so it sits above fills and borders in
        ' the block's order.
        For Each TxtObj As MText In TxtLst
            BlkTabRec.AppendEntity(TxtObj)
            SupExtEditor.ActTrn.AddNewlyCreatedDBObject(TxtObj, True)
            TxtObj.Dispose()
        Next

        '*** Process POI Images...
        If AppSupport.HasValidKey(StySet, "ProcImages") AndAlso StySet.Item("ProcImages") = "False" Then TblDat.ImgLst.Clear()
        ' ProcImages set to "False" clears the table's images. Each remaining image is loaded
        ' through ImageLoad and placed at its stored position and size.
        If TblDat.ImgLst.Count > 0 Then
            For Each ImgObj As ExcelXmlDriver.ImageData In TblDat.ImgLst
                Dim ImgDef As RasterImageDef
                ImgDef = SupExtDatabase.ImageLoad(SupExtDatabase.ActDbs, ImgObj.FilNam)
                Dim DwgPnt As Point3d = New Point3d(ImgObj.InsHor, ImgObj.InsVer, 0)
                SupExtBlockRec.AddImage(BlkTabRec, ImgDef, DwgPnt, ImgObj.WidVal, ImgObj.HgtVal)
            Next
        End If

        ' ProcShapes set to "False" clears both the free text and the vector shapes from the table
        ' data.
        If AppSupport.HasValidKey(StySet, "ProcShapes") AndAlso StySet.Item("ProcShapes") = "False" Then
            TblDat.TxtLst.Clear()
            TblDat.VecLst.Clear()
        End If

        If TblDat.TxtLst.Count > 0 Then
            For Each TxtObj As ExcelXmlDriver.TextData In TblDat.TxtLst
                ' Each free text is a top-left-attached MText with its own height and wrap width,
                ' appended directly to the block.
                Using CelTxt As New MText
                    CelTxt.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                    CelTxt.Contents = TxtObj.TxtStr
                    CelTxt.Location = New Point3d(TxtObj.InsHor, TxtObj.InsVer, 0.0)
                    CelTxt.Attachment = AttachmentPoint.TopLeft
                    CelTxt.TextHeight = TxtObj.HgtVal
                    CelTxt.Width = TxtObj.WidVal
                    TxtLst.Add(CelTxt)
                    BlkTabRec.AppendEntity(CelTxt)
                    SupExtEditor.ActTrn.AddNewlyCreatedDBObject(CelTxt, True)
                End Using
            Next
        End If

        If TblDat.VecLst.Count > 0 Then
            SupExtBlockRec.AddStrings(BlkTabRec, TblDat.VecLst)
        End If

        '*** Add table background...
        If AppSupport.HasValidKey(StySet, "BkgdColor") Then
            ' The background is a solid over the extents gathered from fills, hatches, borders and
            ' cell text. Images, free text and shapes added afterwards do not enlarge it. It is
            ' moved to the bottom of the block's draw order.
            Dim ColLst As String = StySet.Item("BkgdColor")
            Dim BkgSol As Solid
            BkgSol = SupExtBlockRec.AddSolid(BlkTabRec, SupExtExtents3d.Points3D(BkgExt))
            BkgSol.Color = SupExtColorAcd.String2Color(ColLst)
            SupExtBlockRec.MoveToBottom(BlkTabRec, BkgSol.ObjectId)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Redraws every insert queued in AppSupport.AppPrcLst, using the route chosen by
    ''' AppSupport.AppMod, inside one transaction. UpdateDrawing fills the queue before calling
    ''' this. An empty queue does nothing and prints no message.
    ''' </summary>
    Public Sub UpdateCollection()

        If AppSupport.AppPrcLst.Count > 0 Then

            ' Start time, used for the elapsed seconds printed at the end.
            Dim PrcTim As Date = Now

            Select Case AppSupport.AppMod
                ' ActiveX route: links are grouped by source file so each workbook is opened once
                ' in Excel. Each linked range is exported to a record file, and that file is drawn
                ' into its block.
                Case "ActiveX"

                    ' Keys are upper-cased file paths, so paths that differ only in letter case
                    ' share one workbook. The sorted dictionary processes workbooks in key order.
                    Dim LnkDbs As SortedDictionary(Of String, List(Of AppSupport.LinkDataType))
                    LnkDbs = New SortedDictionary(Of String, List(Of AppSupport.LinkDataType))
                    ' Every insert drawn in this branch is changed inside this transaction.
                    ' Disposing it without Commit, for instance after an exception, discards all
                    ' the changes.
                    Dim DbsTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    Using DbsTrn

                        For Each CurOid As ObjectId In AppSupport.AppPrcLst
                            Dim AttMod(7) As Short
                            Dim AttVal(7) As Object
                            Dim CurIns As BlockReference = CurOid.GetObject(OpenMode.ForRead)
                            If SupExtEntity.XdataGet(CurIns, AppNam, AttMod, AttVal) Then
                                Dim LnkDat As AppSupport.LinkDataType = AppSupport.LinkDataEval(AttVal)
                                ' Links whose file is missing are left out of the grouping and get
                                ' no message in this branch.
                                If File.Exists(LnkDat.FilAct) Then
                                    LnkDat.InsOid = CurOid
                                    If Not LnkDbs.ContainsKey(LnkDat.FilAct.ToUpper) Then
                                        Dim NewLst As New List(Of AppSupport.LinkDataType)(New AppSupport.LinkDataType() {LnkDat})
                                        LnkDbs.Add(LnkDat.FilAct.ToUpper, NewLst)
                                    Else
                                        LnkDbs.Item(LnkDat.FilAct.ToUpper).Add(LnkDat)
                                    End If
                                End If
                            End If
                        Next

                        Dim ErrFlg As Boolean = True

                        SupExtEditor.SetStatus(SupExtEditor.ActEdt, "Waiting for Excel Connection ... ")
                        SupGenSystem.DoEvents()

                        ' The Excel connection is disposed at the end of this Using, before the
                        ' transaction commits. A failed connection leaves every link in this
                        ' branch undrawn.
                        Using XLApp As ExcelComDriver = New ExcelComDriver(-1, False)

                            If XLApp.Connected Then

                                SupExtEditor.SetStatus(SupExtEditor.ActEdt, "Waiting for Excel Connection ... Connected.")
                                SupGenSystem.DoEvents()

                                For Each PthNam As KeyValuePair(Of String, List(Of AppSupport.LinkDataType)) In LnkDbs

                                    ' A workbook that fails to open skips all of its links without
                                    ' a message.
                                    If XLApp.FileOpen(PthNam.Value(0).FilAct) Then

                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing File (" & PthNam.Key & ") ...", True)

                                        For Each CurLnk As AppSupport.LinkDataType In PthNam.Value

                                            ' ErrFlg stays True unless the range was drawn.
                                            ' It is reset for every link.
                                            ErrFlg = True

                                            ' A link whose style file is not found keeps whatever
                                            ' StySet the previous link loaded, as the message
                                            ' says.
                                            Dim StyNam As String = AppSupport.FindStyleByName(CurLnk.StyNam, "XSF")
                                            If StyNam.IsValid Then
                                                StySet = AppSupport.SettingsRead(AppSupport.FindStyleByName(CurLnk.StyNam, "XSF"))
                                            Else
                                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Style File [" & CurLnk.StyNam & "] Not Found, Using Previous Settings.", True)
                                            End If

                                            ' Ranges that ShowRange rejects are skipped with no
                                            ' Done or Error message.
                                            If XLApp.ShowRange(CurLnk.LnkNam) Then

                                                Dim XENRef As BlockReference = CurLnk.InsOid.GetObject(OpenMode.ForWrite)
                                                Dim BTRRec As BlockTableRecord = XENRef.BlockTableRecord.GetObject(OpenMode.ForWrite)

                                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Range (" & CurLnk.LnkNam & ") ...", False)

                                                ' The link's scale factor is passed as a Single to
                                                ' the export. The returned path is drawn only when
                                                ' it is non-empty.
                                                Dim ImpFil As String = XLApp.RangeToFile(CSng(CurLnk.SclFac))
                                                If ImpFil.IsValid AndAlso DrawToBlock(ImpFil, BTRRec.ObjectId) Then
                                                    ErrFlg = False
                                                End If

                                                If Not ErrFlg Then
                                                    Dim AttMod(7) As Short
                                                    Dim AttVal(7) As Object
                                                    If SupExtEntity.XdataGet(XENRef, AppNam, AttMod, AttVal) Then
                                                        ' On success, xdata slot 5 is rewritten as a string
                                                        ' (group code 1000) holding the source file's last
                                                        ' write time.
                                                        AttMod(5) = 1000
                                                        AttVal(5) = File.GetLastWriteTime(CurLnk.FilAct).ToString
                                                        SupExtEntity.XdataSet(XENRef, AttMod, AttVal)
                                                    End If
                                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Range (" & CurLnk.LnkNam & ") ... Done.", True)
                                                Else
                                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Range (" & CurLnk.LnkNam & ") ... Error!", True)
                                                End If

                                            End If

                                        Next

                                    End If

                                Next

                            Else

                                SupExtEditor.SetStatus(SupExtEditor.ActEdt, "Waiting for Excel Connection ... Failed !!!")
                                SupGenSystem.DoEvents()

                            End If

                        End Using

                        ' The commit comes after the Excel Using block ends, so every range from
                        ' every workbook is saved together.
                        DbsTrn.Commit()

                    End Using
                    SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")


                ' Direct route: each queued insert is processed on its own by reading cell data
                ' from the workbook file, without Excel.
                Case "Direct"

                    Dim DbsTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    Using DbsTrn

                        For Each CurOid As ObjectId In AppSupport.AppPrcLst

                            Dim AttMod(7) As Short
                            Dim AttVal(7) As Object
                            Dim CurIns As BlockReference = CurOid.GetObject(OpenMode.ForWrite)
                            Dim BTRRec As BlockTableRecord = CurIns.BlockTableRecord.GetObject(OpenMode.ForWrite)

                            If SupExtEntity.XdataGet(CurIns, AppNam, AttMod, AttVal) Then

                                ' Slot 3 must be "0" for the insert to be redrawn. Any other value
                                ' reports the object as locked.
                                If AttVal(3) = "0" Then

                                    ' Slot 6 holds the style name looked up among XSF style files.
                                    ' If it is not found, the previous StySet is kept.
                                    Dim StyNam As String = AppSupport.FindStyleByName(AttVal(6), "XSF")
                                    If Not StyNam = "" Then
                                        StySet = AppSupport.SettingsRead(AppSupport.FindStyleByName(AttVal(6), "XSF"))
                                    Else
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Style File [" & AttVal(6) & "] Not Found, Using Previous Settings.", True)
                                    End If

                                    Dim ErrFlg As Boolean = True

                                    Dim LnkDat As AppSupport.LinkDataType = AppSupport.LinkDataEval(AttVal)
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing (" & LnkDat.LnkNam & ") of (" & LnkDat.FilAct & ") ...", False)

                                    ' Only .XLSX sources are drawn. Any other extension falls
                                    ' through with ErrFlg still True and is reported as an error.
                                    Select Case Path.GetExtension(LnkDat.FilAct).ToUpper
                                        ' For .XLSX, the range is read with the drawing's path
                                        ' passed along. It is drawn only when ValRes reports a
                                        ' valid result.
                                        Case ".XLSX"
                                            Dim TblDat As ExcelXmlDriver.TableData
                                            TblDat = ExcelXmlDriver.GetRangeCells(LnkDat.FilAct, LnkDat.LnkNam, SupExtEditor.DwgPath(SupExtEditor.ActEdt))
                                            If TblDat.ValRes Then
                                                If DrawToBlock(TblDat, BTRRec.ObjectId) = True Then ErrFlg = False
                                            End If
                                    End Select

                                    ' Unlike the ActiveX route, the timestamp in slot 5 is
                                    ' rewritten even when drawing failed or the extension was not
                                    ' .XLSX.
                                    AttMod(5) = 1000
                                    AttVal(5) = File.GetLastWriteTime(LnkDat.FilAct).ToString
                                    SupExtEntity.XdataSet(CurIns, AttMod, AttVal)

                                    If Not ErrFlg Then
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing (" & AttVal(4) & ") of (" & AttVal(2) & ") ... Done.", True)
                                    Else
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing (" & AttVal(4) & ") of (" & AttVal(2) & ") ... Error!", True)
                                    End If

                                Else

                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Object (" & AttVal(4) & ") Locked !!!", True)

                                End If

                            End If

                            CurIns.Dispose()
                            BTRRec.Dispose()

                        Next

                        DbsTrn.Commit()

                    End Using

            End Select

            ' Printed after either route, and also when AppMod matches neither.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> XL2CAD Update Complete ... " & Now.Subtract(PrcTim).TotalSeconds.ToString("0.0000 Seconds"), True)

        End If

    End Sub

    ''' <summary>
    ''' Builds the work queue for UpdateCollection and then runs it. PrcAll selects every matching
    ''' insert in the drawing, and otherwise the user picks them. Only links whose option is "0",
    ''' whose file exists and whose file appears changed are queued.
    ''' </summary>
    Public Sub UpdateDrawing(ByVal PrcAll As Boolean)

        '*** Update Tags...
        Dim AppFilTyp As New List(Of TypedValue)
        ' Filter: block inserts (group 0) that carry xdata registered under AppNam (group 1001).
        AppFilTyp.Add(New TypedValue(0, "INSERT"))
        AppFilTyp.Add(New TypedValue(1001, AppNam))

        Dim MyFilTab As New SelectionFilter(AppFilTyp.ToArray)

        Dim MySelSet As PromptSelectionResult = Nothing

        If Not PrcAll Then
            MySelSet = SupExtEditor.ActEdt.GetSelection(MyFilTab)
        Else
            MySelSet = SupExtEditor.ActEdt.SelectAll(MyFilTab)
        End If

        ' A cancelled or empty selection leaves Value as Nothing or without ids. In that case the
        ' previous queue is left as it was and UpdateCollection is not called.
        If Not MySelSet.Value Is Nothing AndAlso MySelSet.Value.GetObjectIds.Length > 0 Then

            ' The queue is cleared only once there is a selection to rebuild it from.
            AppSupport.AppPrcLst.Clear()
            Dim AttMod(7) As Short
            Dim AttVal(7) As Object
            Dim WrkOidLst As New List(Of ObjectId)(MySelSet.Value.GetObjectIds)
            ' Threshold in minutes from the registry, defaulting to 0. A value of -1 queues every
            ' link whose file exists, with no time check.
            Dim SavTimDel As Long = SupExtRegistry.RegGetValue("XL2CAD", "Defaults", "DelTim", 0)
            Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                For Each WrkOid As ObjectId In WrkOidLst
                    Dim InsRef As BlockReference = WrkOid.GetObject(OpenMode.ForWrite)
                    If SupExtEntity.XdataGet(InsRef, AppNam, AttMod, AttVal) Then
                        Dim DatPck As AppSupport.LinkDataType = AppSupport.LinkDataEval(AttVal)
                        ' Links with any option other than "0" are passed over without a message.
                        If DatPck.LnkOpt = "0" Then
                            If File.Exists(DatPck.FilAct) Then
                                If SavTimDel = -1 Then
                                    AppSupport.AppPrcLst.Add(WrkOid)
                                Else
                                    Try
                                        Dim CurDat As DateTime = File.GetLastWriteTime(DatPck.FilAct)
                                        ' Whole minutes from the stored time to the file's current
                                        ' write time. With DelTim 0, a file saved 3 minutes later
                                        ' gives 3, which is greater than 0 and queues the link. A
                                        ' difference of 0 skips it.
                                        Dim CurDif As Long = DateDiff("n", DatPck.OrgDat, CurDat)
                                        If CurDif > SavTimDel Then
                                            AppSupport.AppPrcLst.Add(WrkOid)
                                        Else
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Link [" & DatPck.LnkNam & "] Appears Unchanged, Skipped.", True)
                                        End If
                                    Catch ex As System.Exception
                                        ' Any exception while reading the write time or computing
                                        ' the difference ends up here, and the link is not queued.
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> *** System Settings Date Format (MM/DD -vs- DD/MM) Error ***", True)
                                    End Try
                                End If
                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> File [" & AttVal(2) & "] Not Found !!!", True)
                            End If
                        End If
                    End If
                Next
                ' The queue is committed before UpdateCollection runs, which opens its own
                ' transaction over the same inserts.
                CurTrn.Commit()
            End Using

            '*** Drawing Reserializer...
            UpdateCollection()

        End If

    End Sub

    ''' <summary>
    ''' Decodes a stored colour number. 0 gives ACI 7. -257 and -256 give ByBlock and ByLayer. -255
    ''' to -1 give the ACI index of the absolute value. Every other value is read as RGB, with red
    ''' in the lowest byte.
    ''' </summary>
    Private Function Value2Color(ByVal ColNum As Long) As Color

        Dim RetVal As New Color

        If ColNum = 0 Then
            RetVal = Color.FromColorIndex(ColorMethod.ByAci, 7)
        ElseIf ColNum = -257 Then
            RetVal = Color.FromColorIndex(ColorMethod.ByAci, SupExtColorAcd.ColorByBlock)
        ElseIf ColNum = -256 Then
            RetVal = Color.FromColorIndex(ColorMethod.ByAci, SupExtColorAcd.ColorByLayer)
        ElseIf ColNum > -256 AndAlso ColNum < 0 Then
            RetVal = Color.FromColorIndex(ColorMethod.ByAci, Math.Abs(ColNum))
        Else
            ' Positive values and negatives below -257 both take the absolute value before the
            ' bytes are split.
            ColNum = Math.Abs(ColNum)
            ' Red, green and blue are taken from successive base-256 digits. 255 gives (255, 0,
            ' 0), 65280 gives (0, 255, 0), and 16777215 gives (255, 255, 255). Bits above the
            ' third byte are ignored.
            Dim RedVal As Byte = ColNum Mod 256
            ColNum = ColNum \ 256
            Dim GrnVal As Byte = ColNum Mod 256
            ColNum = ColNum \ 256
            Dim BluVal As Byte = ColNum Mod 256
            RetVal = Color.FromRgb(RedVal, GrnVal, BluVal)
        End If
        Return RetVal

    End Function

End Module
