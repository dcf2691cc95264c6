' Rebuilds the contents of block definitions whose block references carry DSTP_XL2CAD xdata that
' links them to a workbook range. UpdateDrawing selects such references, keeps the ones whose
' workbook is newer than the stored date by more than a registry threshold, and puts their ids in
' AppPrcLst for UpdateCollection. UpdateCollection works in one of two ways. In the ActiveX mode
' Excel is driven through ExcelComDriver, which writes each range to a temporary binary record
' file that the first DrawToBlock parses. In the Direct mode ExcelXmlDriver reads .xlsx cells into
' a TableData that the second DrawToBlock lays out. StySet is module state: UpdateCollection fills
' it from a style file for each link, and the table drawer reads it.
Imports System.IO
Imports System.Security
Imports IntelliCAD.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports IntelliCAD.EditorInput
Imports Teigha.Colors
Imports AppSupport
Imports ExcelXmlDriver
Module PriSupport
    Private Const DemMin As Integer = 2
    Private Const DemMax As Integer = 9
    Public AppOidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Holds the style settings as string pairs. UpdateCollection replaces it when a link's style
    ''' file is found and otherwise leaves it as it was, so a link without a style file is drawn
    ''' with the settings of the link processed before it. The table DrawToBlock reads keys such as
    ''' FntPadPt and PolyThinFac from it without checking for them first.
    ''' </summary>
    Public StySet As Dictionary(Of String, String)
    ''' <summary>
    ''' Parses an opcode-driven binary record file into entities of the block record BlkOid. The
    ''' method returns True once a record with code 999 ends the loop. A read past the end of the
    ''' stream, or a failing entity call, throws out of the method instead of returning False. In
    ''' that case the metafiles queued in FilLst are not deleted.
    ''' </summary>
    Public Function DrawToBlock(FilNam As String, BlkOid As ObjectId) As Boolean
        DrawToBlock = False
        Dim OpcCod As Integer = 0
        Dim FilLst As New List(Of String)
        Dim LngWid As Double
        Dim LngHgt As Double
        Dim SldCol As Color
        ' The record is emptied before anything is drawn, so a refresh replaces the old table
        ' instead of stacking a new copy on top of it.
        Dim BlkRec As BlockTableRecord = BlkOid.GetObject(OpenMode.ForWrite)
        SupExtBlockRec.EmptyContents(BlkRec, Nothing)
        ' Text style ids are looked up once for the whole file. Record 3 applies a style only when
        ' its name is already a key here.
        Dim StyDic As Dictionary(Of String, ObjectId) = SupExtDatabase.StyleDictionary(SupExtDatabase.ActDbs, False)
        Dim Dwgext As Extents3d = New Extents3d
        ' FileMode.Open throws if FilNam does not exist. The Using block disposes the reader and
        ' its stream even when a record fails to parse.
        Using FilObj As BinaryReader = New BinaryReader(File.Open(FilNam, FileMode.Open))
            Do
                ' Every record starts with an Int16 code, and its fields follow in a fixed order.
                ' Reading one field too many or too few shifts every later record. A code that no
                ' Case handles reads nothing more, so the next two bytes are taken as the
                ' following code.
                OpcCod = FilObj.ReadInt16
                Select Case OpcCod
                    ' Line record: x1, y1, x2, y2 as doubles, an Int32 colour, a layer name, a
                    ' linetype name, then a Single lineweight.
                    Case 1
                        LngWid = FilObj.ReadDouble
                        LngHgt = FilObj.ReadDouble
                        Dim LnePt1 As New Point3d(LngWid, LngHgt, 0)
                        LngWid = FilObj.ReadDouble
                        LngHgt = FilObj.ReadDouble
                        Dim LnePt2 As New Point3d(LngWid, LngHgt, 0)
                        Dim LneEnt As Line = CType(SupExtBlockRec.AddLine(BlkRec, LnePt1, LnePt2).GetObject(OpenMode.ForWrite), Line)
                        SldCol = Value2Color(FilObj.ReadInt32)
                        LneEnt.Color = SldCol
                        ' Each name is stored as an Int16 character count followed by that many
                        ' characters. The count is read first because the argument is evaluated
                        ' before ReadChars runs.
                        LneEnt.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, New String(FilObj.ReadChars(FilObj.ReadInt16)), -1)
                        LneEnt.LinetypeId = SupExtDatabase.LtypeAdd(SupExtDatabase.ActDbs, New String(FilObj.ReadChars(FilObj.ReadInt16)))
                        ' The Single is converted to the LineWeight enumeration, so the file must
                        ' hold one of that enumeration's numeric values.
                        LneEnt.LineWeight = CType(FilObj.ReadSingle, LineWeight)
                        Dwgext.AddExtents(LneEnt.GeometricExtents)
                    ' Polyline record: an Int16 vertex count, that many x/y double pairs, a Single
                    ' constant width, an Int16 closed flag, an Int32 colour, a layer name and a
                    ' linetype name.
                    Case 2
                        Dim PlyPts As New List(Of Point3d)
                        ' The count is lowered by one for the inclusive For loop. A stored count
                        ' of 3 gives VerCnt 2 and reads indices 0, 1 and 2. A count of 0 gives -1,
                        ' so the loop reads no points.
                        Dim VerCnt As Integer = FilObj.ReadInt16 - 1
                        For I As Integer = 0 To VerCnt
                            LngWid = FilObj.ReadDouble
                            LngHgt = FilObj.ReadDouble
                            PlyPts.Add(New Point3d(LngWid, LngHgt, 0))
                        Next
                        Dim PlyEnt As Polyline = SupExtBlockRec.AddLwPolyline(BlkRec, PlyPts, Nothing)
                        PlyEnt.ConstantWidth = FilObj.ReadSingle
                        Dim VarCod As Integer = FilObj.ReadInt16
                        ' Only a flag of exactly 1 closes the polyline; 0, 2 or any other value
                        ' leaves it open.
                        PlyEnt.Closed = IIf(VarCod = 1, True, False)
                        SldCol = Value2Color(FilObj.ReadInt32)
                        PlyEnt.Color = SldCol
                        PlyEnt.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, New String(FilObj.ReadChars(FilObj.ReadInt16)), -1)
                        PlyEnt.LinetypeId = SupExtDatabase.LtypeAdd(SupExtDatabase.ActDbs, New String(FilObj.ReadChars(FilObj.ReadInt16)))
                        Dwgext.AddExtents(PlyEnt.GeometricExtents)
                    ' Multiline text record: insertion x/y, width, height, an Int16 attachment,
                    ' rotation, a prefix string, an Int16 skip count, the text, a style name, an
                    ' Int32 colour, a layer name, an Int16 flag and one more string.
                    Case 3
                        LngWid = FilObj.ReadDouble
                        LngHgt = FilObj.ReadDouble
                        Dim TxtIns As New Point3d(LngWid, LngHgt, 0)
                        ' The text is created empty at TopLeft, and its real attachment and
                        ' contents are set from the following fields.
                        Dim TxtEnt As MText = CType(SupExtBlockRec.AddMtext(BlkRec, TxtIns, 0, AttachmentPoint.TopLeft, "").GetObject(OpenMode.ForWrite), MText)
                        TxtEnt.Width = FilObj.ReadDouble
                        TxtEnt.TextHeight = FilObj.ReadDouble
                        TxtEnt.Attachment = CType(FilObj.ReadInt16, AttachmentPoint)
                        TxtEnt.Rotation = FilObj.ReadDouble
                        Dim TxtPrn As String = New String(FilObj.ReadChars(FilObj.ReadInt16))
                        ' The Int16 that is read gives a number of bytes to jump forward from the
                        ' current position. Those bytes are skipped without being interpreted.
                        FilObj.BaseStream.Seek(FilObj.ReadInt16, SeekOrigin.Current)
                        Dim TxtStr As String = New String(FilObj.ReadChars(FilObj.ReadInt16))
                        ' A trailing MText paragraph code is dropped so the cell does not end with
                        ' an empty line. For example, "Total\P" becomes "Total".
                        If TxtStr.EndsWith("\P") Then
                            TxtStr = TxtStr.Substring(0, TxtStr.Length - 2)
                        End If
                        Dim TxtSty As String = New String(FilObj.ReadChars(FilObj.ReadInt16))
                        ' The prefix string is placed in front of the body, so any formatting
                        ' codes it holds apply to the whole text.
                        TxtEnt.Contents = TxtPrn & TxtStr
                        ' A style is applied only when the name is non-empty by IsValid and
                        ' already exists in the drawing. Otherwise the text keeps the style it was
                        ' created with.
                        If SupExtStrings.IsValid(TxtSty) And StyDic.ContainsKey(TxtSty) Then
                            TxtEnt.TextStyleId = StyDic.Item(TxtSty)
                        End If
                        SldCol = Value2Color(FilObj.ReadInt32)
                        TxtEnt.Color = SldCol
                        TxtEnt.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, New String(FilObj.ReadChars(FilObj.ReadInt16)), -1)
                        ' These two fields are read so the reader ends up at the start of the next
                        ' record.
                        Dim FlgBak As Boolean = CType(FilObj.ReadInt16, Boolean)
                        Dim BakNam As New String(FilObj.ReadChars(FilObj.ReadInt16))
                        Dwgext.AddExtents(TxtEnt.GeometricExtents)
                    ' Solid record: four x/y double pairs, an Int32 colour and a layer name. There
                    ' is no linetype or lineweight.
                    Case 4
                        Dim PntLst As New List(Of Point3d)
                        For I As Integer = 0 To 3
                            LngWid = FilObj.ReadDouble
                            LngHgt = FilObj.ReadDouble
                            PntLst.Add(New Point3d(LngWid, LngHgt, 0))
                        Next
                        ' The corners are passed to AddSolid in the order they appear in the file.
                        Dim SldEnt As Solid = SupExtBlockRec.AddSolid(BlkRec, PntLst)
                        SldCol = Value2Color(FilObj.ReadInt32)
                        SldEnt.Color = SldCol
                        SldEnt.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, New String(FilObj.ReadChars(FilObj.ReadInt16)), -1)
                        Dwgext.AddExtents(SldEnt.GeometricExtents)
                    ' Hatch record: an Int16 vertex count with its points, a pattern name, a
                    ' Single scale, an angle in degrees, an Int16 flag, an Int32 colour and a
                    ' layer name.
                    Case 5
                        Dim PlyPts As New List(Of Point3d)
                        Dim VerCnt As Integer = FilObj.ReadInt16 - 1
                        For I As Integer = 0 To VerCnt
                            LngWid = FilObj.ReadDouble
                            LngHgt = FilObj.ReadDouble
                            PlyPts.Add(New Point3d(LngWid, LngHgt, 0))
                        Next
                        Dim PatNam As String = New String(FilObj.ReadChars(FilObj.ReadInt16))
                        Dim HtcScl As Double = FilObj.ReadSingle
                        ' The file stores degrees, while AddHatch and PatternAngle take radians.
                        ' For example, 45 becomes about 0.7854.
                        Dim BakPat As Double = SupGenMath.Deg2Rad(FilObj.ReadDouble)
                        Dim FlgTyp As Integer = FilObj.ReadInt16
                        ' The Int16 flag becomes True for any non-zero value.
                        Dim HtcSrf As Hatch = SupExtBlockRec.AddHatch(BlkRec, PlyPts, PatNam, HtcScl, BakPat, CType(FlgTyp, Boolean), False)
                        HtcSrf.PatternAngle = BakPat
                        SldCol = Value2Color(FilObj.ReadInt32)
                        HtcSrf.Color = SldCol
                        HtcSrf.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, New String(FilObj.ReadChars(FilObj.ReadInt16)), -1)
                        Dwgext.AddExtents(HtcSrf.GeometricExtents)
                    ' Circle record: the centre as x/y doubles, a Single radius, an Int32 colour,
                    ' a layer name, a linetype name and a Single lineweight.
                    Case 6
                        LngWid = FilObj.ReadDouble
                        LngHgt = FilObj.ReadDouble
                        Dim CirCen As New Point3d(LngWid, LngHgt, 0)
                        Dim CirRad As Double = FilObj.ReadSingle
                        Dim CirEnt As Circle = SupExtBlockRec.AddCircle(BlkRec, CirCen, CirRad)
                        SldCol = Value2Color(FilObj.ReadInt32)
                        CirEnt.Color = SldCol
                        CirEnt.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, New String(FilObj.ReadChars(FilObj.ReadInt16)), -1)
                        CirEnt.LinetypeId = SupExtDatabase.LtypeAdd(SupExtDatabase.ActDbs, New String(FilObj.ReadChars(FilObj.ReadInt16)))
                        CirEnt.LineWeight = CType(FilObj.ReadSingle, LineWeight)
                        Dwgext.AddExtents(CirEnt.GeometricExtents)
                    ' Raster image record: a file name, the insertion x/y, then the width and
                    ' height, all doubles except the name. The image always goes on layer 0, and
                    ' it takes no colour.
                    Case 7
                        Dim ImgNam As String = New String(FilObj.ReadChars(FilObj.ReadInt16))
                        LngWid = FilObj.ReadDouble
                        LngHgt = FilObj.ReadDouble
                        Dim ImgIns As New Point3d(LngWid, LngHgt, 0)
                        Dim ImgWid As Double = FilObj.ReadDouble
                        Dim ImgHgt As Double = FilObj.ReadDouble
                        Dim ImgDef As RasterImageDef = SupExtDatabase.ImageLoad(SupExtDatabase.ActDbs, ImgNam)
                        Dim ImgObj As RasterImage = SupExtBlockRec.AddImage(BlkRec, ImgDef, ImgIns, ImgWid, ImgHgt)
                        ImgObj.SetDatabaseDefaults()
                        ImgObj.LayerId = SupExtDatabase.ActDbs.LayerZero
                        Dwgext.AddExtents(ImgObj.GeometricExtents)
                    ' Metafile record: a file name, the insertion x/y, and the target width and
                    ' height. The metafile is imported, scaled to fit and moved to the insertion
                    ' point.
                    Case 8
                        Dim GrfNam As String = New String(FilObj.ReadChars(FilObj.ReadInt16))
                        LngWid = FilObj.ReadDouble
                        LngHgt = FilObj.ReadDouble
                        Dim GrfIns As New Point3d(LngWid, LngHgt, 0)
                        Dim GrfWid As Double = FilObj.ReadDouble
                        Dim GrfHgt As Double = FilObj.ReadDouble
                        ' When the metafile is missing, the record's fields have still been read,
                        ' so parsing stays in step and only the drawing is skipped.
                        If File.Exists(GrfNam) Then
                            Dim GrpLst As List(Of Entity) = GenMetafile.ImportWMF(GrfNam, 1)
                            If GrpLst.Count > 0 Then
                                ' The combined extents of every imported entity give the
                                ' metafile's natural size, which is used to work out the scale.
                                Dim WmfExt As New Extents3d
                                For Each GrpEnt As Entity In GrpLst
                                    WmfExt.AddExtents(GrpEnt.GeometricExtents)
                                Next
                                Dim FacHgt As Double = GrfHgt / SupExtExtents3d.Height(WmfExt)
                                Dim FacWid As Double = GrfWid / SupExtExtents3d.Width(WmfExt)
                                ' The factor is the average of the height and width ratios, so the
                                ' aspect ratio is kept. For a 10 by 2 target and 5 by 2 extents,
                                ' FacWid is 2 and FacHgt is 1, giving 1.5.
                                Dim FacScl As Double = SupGenDouble.MultiplyBy(SupGenDouble.Add(FacHgt, FacWid), 0.5)
                                For Each GrpEnt As Entity In GrpLst
                                    ' Scaling about the origin comes before the displacement. If
                                    ' the order were reversed, the insertion offset would be
                                    ' scaled as well.
                                    GrpEnt.TransformBy(Matrix3d.Scaling(FacScl, New Point3d))
                                    Dim VctPnt As New Vector3d(GrfIns.X, GrfIns.Y, 0)
                                    GrpEnt.TransformBy(Matrix3d.Displacement(VctPnt))
                                    BlkRec.AppendEntity(GrpEnt)
                                    ' Imported entities are appended straight to the block and
                                    ' registered with the editor's transaction, unlike the other
                                    ' record types, which go through the SupExtBlockRec helpers.
                                    SupExtEditor.ActTrn.AddNewlyCreatedDBObject(GrpEnt, True)
                                    Dwgext.AddExtents(GrpEnt.GeometricExtents)
                                Next
                            End If
                        End If
                        ' The path is queued for deletion whether or not the file existed or was
                        ' drawn.
                        FilLst.Add(GrfNam)
                End Select
            Loop Until OpcCod = 999
            FilObj.Close()
        End Using
        ' The result is set before the cleanup, so the deletions below run only after the whole
        ' file parsed without an exception.
        DrawToBlock = True
        'remove the image files that were created
        If FilLst.Count > 0 Then
            ' The For Each reuses the FilNam variable, so the name of the parsed file is no longer
            ' held once this loop starts.
            For Each FilNam In FilLst
                File.Delete(FilNam)
            Next
        End If
    End Function
    ''' <summary>
    ''' Lays out a TableData grid in the block record BlkOid. Fill solids, border polylines and cell
    ''' text are collected first and appended in a fixed order after the scan. Hatches are appended
    ''' during the scan. Images, free text, vector strings and an optional background follow. Relies
    ''' on StySet being loaded beforehand.
    ''' </summary>
    Public Function DrawToBlock(TblDat As TableData, BlkOid As ObjectId)
        Dim Dwgext As New Extents3d
        Dim BlkRec As BlockTableRecord = BlkOid.GetObject(OpenMode.ForWrite)
        SupExtBlockRec.EmptyContents(BlkRec, Nothing)
        ' The scale multiplies each cell's FntSiz to give the text height. With the default 0.65,
        ' a size of 10 gives a height of 6.5. The FntScale setting replaces the default.
        Dim FntScl As Double = 0.65
        If HasValidKey(StySet, "FntScale") Then
            FntScl = SupExtStrings.ToDouble(StySet.Item("FntScale"))
        End If
        Dim BegRow As Integer = 0
        Dim BegCol As Integer = 0
        ' The inset keeps text away from the cell edges. FntPadPt padding is added on top of it
        ' further down.
        Dim BrdOfs As Double = 0.035
        ' Solids and border polylines are held back so that equal neighbours can be merged before
        ' anything is appended.
        Dim FilLst As New List(Of Solid)
        Dim BrdLst As New List(Of Polyline)
        Dim TxtLst As New List(Of MText)
        Dim LngWid As Double
        ' LngHgt is the top edge of the current row. It starts at 0 and moves downward, so a cell
        ' spans from LngHgt down to LngHgt - CurHgt.
        Dim LngHgt As Double = 0
        ' The progress meter counts rows. It moves once per outer iteration.
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Generating:", TblDat.RowHgt.Count)
        For RowIdx As Integer = 1 To TblDat.RowHgt.Count
            LngWid = 0.0
            ' IntCou counts how many font override keys are configured, from 0 to 4. When it is 0,
            ' fonts come from inline MText codes. Otherwise the override text styles are tried
            ' first.
            Dim IntCou As Integer = 0
            If HasValidKey(StySet, "FntOvrNormal") Then
                IntCou += 1
            End If
            If HasValidKey(StySet, "FntOvrItalic") Then
                IntCou += 1
            End If
            If HasValidKey(StySet, "FntOvrBold") Then
                IntCou += 1
            End If
            If HasValidKey(StySet, "FntOvrBoldItalic") Then
                IntCou += 1
            End If
            ' The style dictionary is read again for each row, before the override style names are
            ' matched against it.
            Dim StyDic As Dictionary(Of String, ObjectId) = SupExtDatabase.StyleDictionary(SupExtDatabase.ActDbs, False)
            For ColIdx As Integer = 1 To TblDat.ColWid.Count
                ' Every cell is scanned for every grid position, so the work grows as rows times
                ' columns times cells. Positions with no CellData, such as positions covered by a
                ' span, draw nothing, but the cursor still advances past them.
                For Each CelDat As CellData In TblDat.CelLst
                    If CelDat.RowPos = RowIdx Then
                        If CelDat.ColPos = ColIdx Then
                            'cell found, setup
                            'colspan calc
                            Dim CurWid As Double = 0
                            ' Widths are summed from the zero-based ColWid starting at ColPos - 1.
                            ' With ColPos 2, ColSpn 3 and widths 1,2,3,4 this gives 2 + 3 + 4 = 9.
                            ' Columns spanned past the last column add nothing, as rows do below.
                            For I As Integer = 1 To CelDat.ColSpn
                                If ColIdx + I - 2 < TblDat.ColWid.Count Then
                                    CurWid += TblDat.ColWid.Item(ColIdx + I - 2)
                                End If
                            Next
                            'rowspan calc
                            Dim CurHgt As Double = 0
                            ' Heights are summed the same way as widths. A RowSpn of 2 on row 3
                            ' adds the zero-based heights at indices 2 and 3, and rows past the
                            ' last row add nothing.
                            For I As Integer = 1 To CelDat.RowSpn
                                If RowIdx + I - 2 < TblDat.RowHgt.Count Then
                                    CurHgt += TblDat.RowHgt.Item(RowIdx + I - 2)
                                End If
                            Next
                            'check for fill
                            If HasValidKey(StySet, "FillData") AndAlso Not CType(StySet.Item("FillData"), Boolean) Then
                                CelDat.FilPat = "NONE"
                            End If
                            If CelDat.FilPat.ToUpper <> "NONE" Then
                                Dim PntLst As New List(Of Point3d)
                                ' The rectangle runs bottom-left, top-left, top-right,
                                ' bottom-right. For a cell at (2, -3) that is 4 wide and 1 high,
                                ' the corners are (2,-4), (2,-3), (6,-3) and (6,-4).
                                PntLst.Add(New Point3d(LngWid, LngHgt - CurHgt, 0))
                                PntLst.Add(New Point3d(LngWid, LngHgt, 0))
                                PntLst.Add(New Point3d(LngWid + CurWid, LngHgt, 0))
                                PntLst.Add(New Point3d(LngWid + CurWid, LngHgt - CurHgt, 0))
                                If CelDat.FilPat.ToUpper = "SOLID" Then
                                    ' A FilCol of 16777215 breaks down in Value2Color to 255, 255,
                                    ' 255, and such cells get no solid at all.
                                    If CelDat.FilCol <> 16777215 Then
                                        ' Passing corners 0, 1, 3, 2 follows the solid's zigzag
                                        ' vertex order, which fills the rectangle instead of
                                        ' drawing a bow-tie.
                                        Dim SldEnt As New Solid(PntLst(0), PntLst(1), PntLst(3), PntLst(2))
                                        SldEnt.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                                        SldEnt.LayerId = SupExtDatabase.ActDbs.LayerZero
                                        SldEnt.Color = Value2Color(CelDat.FilCol)
                                        Dwgext.AddExtents(SldEnt.GeometricExtents)
                                        FilLst.Add(SldEnt)
                                    End If
                                ElseIf CelDat.FilPat.ToUpper <> "NONE" Then
                                    'default values
                                    Dim PatNam As String = ""
                                    Dim PatAng As Double = 0
                                    Dim PatFlg As Boolean = False
                                    Dim PatScl As Double = 0
                                    'switch to get pattern names
                                    Select Case CelDat.FilPat.ToUpper
                                        Case "DARKGRAY"
                                            PatNam = "DOTS"
                                            PatScl = 15
                                        Case "MEDIUMGRAY"
                                            PatNam = "DOTS"
                                            PatScl = 20
                                        Case "LIGHTGRAY"
                                            PatNam = "DOTS"
                                            PatScl = 30
                                        Case "GRAY125"
                                            PatNam = "DOTS"
                                            PatScl = 40
                                        Case "GRAY0625"
                                            PatNam = "DOTS"
                                            PatScl = 50

                                        Case "DARKHORIZONTAL"
                                            PatNam = "ANSI31"
                                            PatScl = 20
                                            PatAng = 135
                                            PatFlg = True
                                        Case "DARKVERTICAL"
                                            PatNam = "ANSI31"
                                            PatScl = 20
                                            PatAng = 45
                                            PatFlg = True
                                        Case "DARKDOWN"
                                            PatNam = "ANSI31"
                                            PatScl = 20
                                            PatAng = 90
                                            PatFlg = True
                                        Case "DARKUP"
                                            PatNam = "ANSI31"
                                            PatScl = 20
                                            PatFlg = True
                                        Case "DARKGRID"
                                            PatNam = "ANSI37"
                                            PatScl = 20
                                            PatAng = 90
                                            PatFlg = True
                                        Case "DARKTRELLIS"
                                            PatNam = "ANSI37"
                                            PatScl = 20
                                            PatAng = 0
                                            PatFlg = True

                                        Case "LIGHTHORIZONTAL"
                                            PatNam = "ANSI31"
                                            PatScl = 20
                                            PatAng = 135
                                        Case "LIGHTVERTICAL"
                                            PatNam = "ANSI31"
                                            PatScl = 20
                                            PatAng = 45
                                        Case "LIGHTDOWN"
                                            PatNam = "ANSI31"
                                            PatScl = 20
                                            PatAng = 90
                                        Case "LIGHTUP"
                                            PatNam = "ANSI31"
                                            PatScl = 20
                                        Case "LIGHTGRID"
                                            PatNam = "ANSI37"
                                            PatScl = 20
                                            PatAng = 45
                                        Case "LIGHTTRELLIS"
                                            PatNam = "ANSI37"
                                            PatScl = 20
                                            PatAng = 0

                                    End Select
                                    'check for valid
                                    If SupExtStrings.IsValid(PatNam) Then
                                        ' AddHatch appends the hatch at once, so hatches are
                                        ' appended before every fill solid, border and text of the
                                        ' table. The hatch's extents still feed the background
                                        ' size.
                                        Dim TmpHtc As Hatch = SupExtBlockRec.AddHatch(BlkRec, PntLst, PatNam, PatScl, SupGenMath.Deg2Rad(PatAng), PatFlg, False)
                                        Dwgext.AddExtents(TmpHtc.GeometricExtents)
                                        TmpHtc.EvaluateHatch(False)
                                    End If
                                End If
                            End If
                            'check for border
                            If HasValidKey(StySet, "CellBord") AndAlso Not CType(StySet.Item("CellBord"), Boolean) Then
                                CelDat.BrdCol = Nothing
                            End If
                            If CelDat.BrdCol IsNot Nothing Then
                                For Each BorDat As Border In CelDat.BrdCol
                                    ' Type A is the whole cell outline as a closed four-vertex
                                    ' polyline. T, B, L and R are single edges with two vertices
                                    ' each.
                                    Dim cntVer As Integer = IIf(BorDat.BrdTyp = "A", 4, 2)
                                    Dim BrdPly As New Polyline(cntVer)
                                    BrdPly.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                                    Select Case BorDat.BrdTyp
                                        Case "A"
                                            BrdPly.AddVertexAt(0, New Point2d(LngWid, LngHgt - CurHgt), 0, 0, 0)
                                            BrdPly.AddVertexAt(1, New Point2d(LngWid, LngHgt), 0, 0, 0)
                                            BrdPly.AddVertexAt(2, New Point2d(LngWid + CurWid, LngHgt), 0, 0, 0)
                                            BrdPly.AddVertexAt(3, New Point2d(LngWid + CurWid, LngHgt - CurHgt), 0, 0, 0)
                                            BrdPly.Closed = True
                                        Case "T"
                                            BrdPly.AddVertexAt(0, New Point2d(LngWid, LngHgt), 0, 0, 0)
                                            BrdPly.AddVertexAt(1, New Point2d(LngWid + CurWid, LngHgt), 0, 0, 0)
                                        Case "B"
                                            BrdPly.AddVertexAt(0, New Point2d(LngWid, LngHgt - CurHgt), 0, 0, 0)
                                            BrdPly.AddVertexAt(1, New Point2d(LngWid + CurWid, LngHgt - CurHgt), 0, 0, 0)
                                        Case "L"
                                            BrdPly.AddVertexAt(0, New Point2d(LngWid, LngHgt - CurHgt), 0, 0, 0)
                                            BrdPly.AddVertexAt(1, New Point2d(LngWid, LngHgt), 0, 0, 0)
                                        Case "R"
                                            BrdPly.AddVertexAt(0, New Point2d(LngWid + CurWid, LngHgt - CurHgt), 0, 0, 0)
                                            BrdPly.AddVertexAt(1, New Point2d(LngWid + CurWid, LngHgt), 0, 0, 0)
                                    End Select
                                    ' Weights 1 to 3 read their width keys from StySet directly,
                                    ' so those keys must exist whenever such a border occurs. Any
                                    ' other weight keeps the default width.
                                    Select Case BorDat.BrdWgt
                                        Case 1
                                            BrdPly.ConstantWidth = SupExtStrings.ToDouble(StySet.Item("PolyThinFac"))
                                        Case 2
                                            BrdPly.ConstantWidth = SupExtStrings.ToDouble(StySet.Item("PolyMedFac"))
                                        Case 3
                                            BrdPly.ConstantWidth = SupExtStrings.ToDouble(StySet.Item("PolyThickFac"))
                                    End Select
                                    ' Without a LineLayer setting, the border stays on the layer
                                    ' set by SetDatabaseDefaults.
                                    If HasValidKey(StySet, "LineLayer") Then
                                        BrdPly.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, StySet.Item("LineLayer"), -1)
                                    End If
                                    BrdPly.Color = Value2Color(BorDat.BrdCol)
                                    Dwgext.AddExtents(BrdPly.GeometricExtents)
                                    BrdLst.Add(BrdPly)
                                Next
                            End If
                            ' Only non-empty text by IsValid produces an MText. A cell that has
                            ' borders or fill but no text still drew those above.
                            If SupExtStrings.IsValid(CelDat.TxtStr) Then
                                Dim TxtOfs As Double
                                Dim TxtOfX As Double
                                Dim TxtOfY As Double
                                ' The offsets place the anchor inside the cell. For MiddleCenter
                                ' in a 4 by 1 cell they are 2 and 0.5. An alignment outside 1 to 9
                                ' leaves both offsets at 0, which is the top-left corner.
                                Select Case CelDat.TxtAli
                                    Case 1 'TopLeft
                                        TxtOfX = BrdOfs
                                        TxtOfY = BrdOfs
                                    Case 2 'TopCenter
                                        TxtOfX = CurWid * 0.5
                                        TxtOfY = BrdOfs
                                    Case 3 'TopRight
                                        TxtOfX = CurWid - BrdOfs
                                        TxtOfY = BrdOfs
                                    Case 4 'MiddleLeft
                                        TxtOfX = BrdOfs
                                        TxtOfY = CurHgt * 0.5
                                    Case 5 'MiddleCenter
                                        TxtOfX = CurWid * 0.5
                                        TxtOfY = CurHgt * 0.5
                                    Case 6 'MiddleRight
                                        TxtOfX = CurWid - BrdOfs
                                        TxtOfY = CurHgt * 0.5
                                    Case 7 'BottomLeft
                                        TxtOfX = BrdOfs
                                        TxtOfY = CurHgt - BrdOfs
                                    Case 8 'BottomCenter
                                        TxtOfX = CurWid * 0.5
                                        TxtOfY = CurHgt - BrdOfs
                                    Case 9 'BottomRight
                                        TxtOfX = CurWid - BrdOfs
                                        TxtOfY = CurHgt - BrdOfs
                                End Select
                                ' FntPadPt is read without checking for it, so it must be set.
                                ' Positive padding pushes the anchor further inward. For TopRight
                                ' with width 2 and padding 0.1, X becomes 2 - 0.035 - 0.1 = 1.865
                                ' and Y becomes 0.135.
                                TxtOfs = SupExtStrings.ToDouble(StySet.Item("FntPadPt"))
                                If TxtOfs > 0 Then
                                    Select Case CelDat.TxtAli
                                        Case 1 'TopLeft
                                            TxtOfY += TxtOfs
                                            TxtOfX += TxtOfs
                                        Case 2 'TopCenter
                                            TxtOfY += TxtOfs
                                        Case 3 'TopRight
                                            TxtOfY += TxtOfs
                                            TxtOfX -= TxtOfs
                                        Case 4 'MiddleLeft
                                            TxtOfX += TxtOfs
                                        Case 5 'MiddleCenter
                                        Case 6 'MiddleRight
                                            TxtOfX -= TxtOfs
                                        Case 7 'BottomLeft
                                            TxtOfY -= TxtOfs
                                            TxtOfX += TxtOfs
                                        Case 8 'BottomCenter
                                            TxtOfY -= TxtOfs
                                        Case 9 'BottomRight
                                            TxtOfY -= TxtOfs
                                            TxtOfX -= TxtOfs
                                    End Select
                                End If
                                Dim TxtEnt As New MText
                                TxtEnt.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                                ' Y is subtracted because the offsets are measured downward from
                                ' the cell's top edge.
                                TxtEnt.Location = New Point3d(LngWid + TxtOfX, LngHgt - TxtOfY, 0)
                                ' The numbers 1 to 9 used for TxtAli line up with the
                                ' AttachmentPoint values TopLeft to BottomRight, so the anchor
                                ' point and the attachment agree.
                                TxtEnt.Attachment = CelDat.TxtAli
                                TxtEnt.TextHeight = CelDat.FntSiz * FntScl
                                ' Only wrapping cells get a width. Other text keeps its default
                                ' width and may run past the cell.
                                If CelDat.TxtWrp Then
                                    TxtEnt.Width = CurWid
                                End If
                                'begin setting the font
                                Dim FntDef As String = ""
                                ' With FntNam Arial, bold and not italic, the prefix is
                                ' "\fArial|b1|i0;".
                                FntDef &= "\f" & CelDat.FntNam & "|b"
                                FntDef &= IIf(CelDat.FntBld = True, 1, 0) & "|i"
                                FntDef &= IIf(CelDat.FntIta = True, 1, 0) & ";"
                                ' With no overrides configured, a FontProp value of "False" drops
                                ' the inline font so the text uses its style's font. When
                                ' overrides exist, the inline font is dropped only if the matching
                                ' override style is found in the drawing.
                                If IntCou = 0 Then
                                    If HasValidKey(StySet, "FontProp") Then
                                        If StySet.Item("FontProp") = "False" Then
                                            FntDef = ""
                                        End If
                                    End If
                                Else
                                    ' The bold and italic combination picks exactly one override
                                    ' key. When that key is missing or unknown, the inline font
                                    ' prefix is kept.
                                    If CelDat.FntBld = False And CelDat.FntIta = False Then
                                        If HasValidKey(StySet, "FntOvrNormal") Then
                                            If StyDic.ContainsKey(StySet.Item("FntOvrNormal")) Then
                                                TxtEnt.TextStyleId = StyDic.Item(StySet.Item("FntOvrNormal"))
                                                FntDef = ""
                                            End If
                                        End If
                                    ElseIf CelDat.FntBld = True And CelDat.FntIta = True Then
                                        If HasValidKey(StySet, "FntOvrBoldItalic") Then
                                            If StyDic.ContainsKey(StySet.Item("FntOvrBoldItalic")) Then
                                                TxtEnt.TextStyleId = StyDic.Item(StySet.Item("FntOvrBoldItalic"))
                                                FntDef = ""
                                            End If
                                        End If
                                    ElseIf CelDat.FntBld = True Then
                                        If HasValidKey(StySet, "FntOvrBold") Then
                                            If StyDic.ContainsKey(StySet.Item("FntOvrBold")) Then
                                                TxtEnt.TextStyleId = StyDic.Item(StySet.Item("FntOvrBold"))
                                                FntDef = ""
                                            End If
                                        End If
                                    ElseIf CelDat.FntIta = True Then
                                        If HasValidKey(StySet, "FntOvrItalic") Then
                                            If StyDic.ContainsKey(StySet.Item("FntOvrItalic")) Then
                                                TxtEnt.TextStyleId = StyDic.Item(StySet.Item("FntOvrItalic"))
                                                FntDef = ""
                                            End If
                                        End If
                                    End If
                                End If
                                TxtEnt.Contents = FntDef & CelDat.TxtStr
                                ' Cell text goes on the TextLayer layer when that setting exists,
                                ' and on layer 0 otherwise.
                                If HasValidKey(StySet, "TextLayer") Then
                                    TxtEnt.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, StySet.Item("TextLayer"), -1)
                                Else
                                    TxtEnt.LayerId = SupExtDatabase.ActDbs.LayerZero
                                End If
                                TxtEnt.Color = Value2Color(CelDat.FntCol)
                                Dwgext.AddExtents(TxtEnt.GeometricExtents)
                                TxtLst.Add(TxtEnt)
                            End If
                        End If
                    End If
                Next
                'bump the width by current cell value
                LngWid += TblDat.ColWid.Item(ColIdx - 1)
            Next
            'bump the height
            LngHgt -= TblDat.RowHgt.Item(RowIdx - 1)
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        'draw the solids first to prevent hiding fill data
        If FilLst.Count > 0 Then
            Dim DupList As New List(Of Integer)
            If FilLst.Count > 1 Then
                ' For each solid still alive, the first pass looks for another solid of the same
                ' colour whose corners 1 and 0 equal its corners 2 and 3. It takes over that
                ' solid's corners 2 and 3 and marks the other as merged. The inner scan goes on
                ' with the widened corners, so a whole run can collapse into one solid.
                For IdxOri As Integer = 0 To FilLst.Count - 1
                    If Not DupList.Contains(IdxOri) Then
                        For IdxChk As Integer = 0 To FilLst.Count - 1
                            If Not DupList.Contains(IdxChk) AndAlso Not IdxOri.Equals(IdxChk) Then
                                Dim SldOri As Solid = FilLst.Item(IdxOri)
                                Dim SldCmp As Solid = FilLst.Item(IdxChk)
                                If SldOri.Color.Equals(SldCmp.Color) Then
                                    Dim VrtOri As List(Of Point3d) = SupExtSolid2d.GetCorners(SldOri)
                                    Dim VrtChk As List(Of Point3d) = SupExtSolid2d.GetCorners(SldCmp)
                                    If VrtOri.Item(2).Equals(VrtChk.Item(1)) Then
                                        If VrtOri.Item(3).Equals(VrtChk.Item(0)) Then
                                            VrtOri.Item(2) = VrtChk.Item(2)
                                            VrtOri.Item(3) = VrtChk.Item(3)
                                            SupExtSolid2d.SetCorners(SldOri, VrtOri)
                                            DupList.Add(IdxChk)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
                ' The second pass does the same on the other pair of corners: corners 0 and 3 are
                ' matched against the other solid's 1 and 2. Solids already merged by the first
                ' pass are skipped.
                For IdxOri As Integer = 0 To FilLst.Count - 1
                    If Not DupList.Contains(IdxOri) Then
                        For IdxChk As Integer = 0 To FilLst.Count - 1
                            If Not DupList.Contains(IdxChk) AndAlso Not IdxOri.Equals(IdxChk) Then
                                Dim SldOri As Solid = FilLst.Item(IdxOri)
                                Dim SldCmp As Solid = FilLst.Item(IdxChk)
                                If SldOri.Color.Equals(SldCmp.Color) Then
                                    Dim VrtOri As List(Of Point3d) = SupExtSolid2d.GetCorners(SldOri)
                                    Dim VrtChk As List(Of Point3d) = SupExtSolid2d.GetCorners(SldCmp)
                                    If VrtOri.Item(0).Equals(VrtChk.Item(1)) Then
                                        If VrtOri.Item(3).Equals(VrtChk.Item(2)) Then
                                            VrtOri.Item(0) = VrtChk.Item(0)
                                            VrtOri.Item(3) = VrtChk.Item(3)
                                            SupExtSolid2d.SetCorners(SldOri, VrtOri)
                                            DupList.Add(IdxChk)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            ' Solids in DupList were absorbed into others and are not appended. Only the survivors
            ' get the FillLayer layer.
            For IdxOri As Integer = 0 To FilLst.Count - 1
                Dim TmpSld As Solid = FilLst.Item(IdxOri)
                If Not DupList.Contains(IdxOri) Then
                    If HasValidKey(StySet, "FillLayer") Then
                        TmpSld.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, StySet.Item("FillLayer"), -1)
                    End If
                    BlkRec.AppendEntity(TmpSld)
                    SupExtEditor.ActTrn.AddNewlyCreatedDBObject(TmpSld, True)
                End If
                ' Every collected solid is disposed here, whether it was appended or not.
                TmpSld.Dispose()
            Next
        End If
        'draw the polylines for borders, cleaning
        If BrdLst.Count > 0 Then
            Dim DupList As New List(Of Integer)
            If BrdLst.Count > 1 Then
                For IdxOri As Integer = 0 To BrdLst.Count - 1
                    If Not DupList.Contains(IdxOri) Then
                        For IdxChk As Integer = 0 To BrdLst.Count - 1
                            If Not DupList.Contains(IdxChk) AndAlso Not IdxOri.Equals(IdxChk) Then
                                Dim LnePly As Polyline = BrdLst.Item(IdxOri)
                                Dim LneChk As Polyline = BrdLst.Item(IdxChk)
                                If LnePly.NumberOfVertices = 2 Then
                                    If LneChk.NumberOfVertices = 2 Then
                                        Dim LneWdp As Double = LnePly.ConstantWidth
                                        If LneWdp.Equals(LneChk.ConstantWidth) Then
                                            If LnePly.Color.Equals(LneChk.Color) Then
                                                Dim PlyPt0 As Point2d = LnePly.GetPoint2dAt(0)
                                                Dim PlyPt1 As Point2d = LnePly.GetPoint2dAt(1)
                                                Dim ChkPt0 As Point2d = LneChk.GetPoint2dAt(0)
                                                Dim ChkPt1 As Point2d = LneChk.GetPoint2dAt(1)
                                                ' An exact duplicate, such as the shared edge of two
                                                ' adjacent cells, is dropped.
                                                If PlyPt0.Equals(ChkPt0) AndAlso PlyPt1.Equals(ChkPt1) Then
                                                    DupList.Add(IdxChk)
                                                Else
                                                    ' Collinear edges are those whose direction angles
                                                    ' are exactly equal. For example, (0,0)-(1,0)
                                                    ' followed by (1,0)-(2,0) becomes (0,0)-(2,0), and
                                                    ' the second edge is dropped.
                                                    Dim LneAng As Double = PlyPt0.GetVectorTo(PlyPt1).Angle
                                                    If LneAng.Equals(ChkPt0.GetVectorTo(ChkPt1).Angle) Then
                                                        If PlyPt1.Equals(ChkPt0) Then
                                                            LnePly.SetPointAt(1, ChkPt1)
                                                            DupList.Add(IdxChk)
                                                        ElseIf PlyPt0.Equals(ChkPt1) Then
                                                            LnePly.SetPointAt(0, ChkPt0)
                                                            DupList.Add(IdxChk)
                                                        ElseIf PlyPt0.Equals(ChkPt0) Then
                                                            ' When both edges start at the same point, the first
                                                            ' edge is extended only if the other reaches
                                                            ' further. The other edge is dropped either way.
                                                            If PlyPt0.GetDistanceTo(ChkPt1) > PlyPt0.GetDistanceTo(PlyPt1) Then LnePly.SetPointAt(1, ChkPt1)
                                                            DupList.Add(IdxChk)
                                                        End If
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
            ' Absorbed edges are skipped and every polyline is disposed, mirroring the handling of
            ' the solids.
            For IdxOri As Integer = 0 To BrdLst.Count - 1
                Dim LnePly As Polyline = BrdLst.Item(IdxOri)
                If Not DupList.Contains(IdxOri) Then
                    BlkRec.AppendEntity(LnePly)
                    SupExtEditor.ActTrn.AddNewlyCreatedDBObject(LnePly, True)
                End If
                LnePly.Dispose()
            Next
        End If
        'text werks last
        For Each MtxDat As MText In TxtLst
            BlkRec.AppendEntity(MtxDat)
            SupExtEditor.ActTrn.AddNewlyCreatedDBObject(MtxDat, True)
            MtxDat.Dispose()
        Next

        'process any remaining values
        If HasValidKey(StySet, "ProcImages") AndAlso StySet.Item("ProcImages") = "False" Then TblDat.ImgLst.Clear()
        If TblDat.ImgLst.Count > 0 Then
            For Each ImgDat As ImageData In TblDat.ImgLst
                ' Images are placed at the stored insertion point and size. They do not add to
                ' Dwgext, so the background does not grow to cover them.
                Dim ImgDef As RasterImageDef = SupExtDatabase.ImageLoad(SupExtDatabase.ActDbs, ImgDat.FilNam)
                Dim InsPnt As New Point3d(ImgDat.InsHor, ImgDat.InsVer, 0)
                SupExtBlockRec.AddImage(BlkRec, ImgDef, InsPnt, ImgDat.WidVal, ImgDat.HgtVal)
            Next
        End If
        ' With ProcShapes set to "False", both the free text and the vector lists are emptied in
        ' the caller's TableData.
        If HasValidKey(StySet, "ProcShapes") AndAlso StySet.Item("ProcShapes") = "False" Then
            TblDat.TxtLst.Clear()
            TblDat.VecLst.Clear()
        End If
        If TblDat.TxtLst.Count > 0 Then
            For Each TxtDat As TextData In TblDat.TxtLst
                ' Free text is anchored TopLeft with the stored height and width. The Using block
                ' disposes each MText once it has been appended and registered.
                Using TxtEnt As New MText
                    TxtEnt.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                    TxtEnt.Contents = TxtDat.TxtStr
                    TxtEnt.Location = New Point3d(TxtDat.InsHor, TxtDat.InsVer, 0)
                    TxtEnt.Attachment = AttachmentPoint.TopLeft
                    TxtEnt.TextHeight = TxtDat.HgtVal
                    TxtEnt.Width = TxtDat.WidVal
                    TxtLst.Add(TxtEnt)
                    BlkRec.AppendEntity(TxtEnt)
                    SupExtEditor.ActTrn.AddNewlyCreatedDBObject(TxtEnt, True)
                End Using
            Next
        End If
        If TblDat.VecLst.Count > 0 Then
            ' Vector data goes to AddStrings as a whole, and it is not counted in Dwgext either.
            SupExtBlockRec.AddStrings(BlkRec, TblDat.VecLst)
        End If
        ' The background solid covers Dwgext, which holds only the table's fills, hatches, borders
        ' and cell text. It is then sent to the bottom of the draw order so everything else stays
        ' visible.
        If HasValidKey(StySet, "BkgdColor") Then
            Dim BkgCol As String = StySet.Item("BkgdColor")
            Dim SldEnt As Solid = SupExtBlockRec.AddSolid(BlkRec, SupExtExtents3d.Points3D(Dwgext))
            SldEnt.Color = SupExtColorAcd.String2Color(BkgCol)
            SupExtBlockRec.MoveToBottom(BlkRec, SldEnt.ObjectId)
        End If

        ' The result is always True once the layout finishes, and a failure surfaces as an
        ' exception instead.
        Return True
    End Function
    ''' <summary>
    ''' Redraws every reference in AppPrcLst using the mode held in AppMod. Both modes work inside
    ''' one transaction that is committed after all references have been handled. The time taken is
    ''' echoed at the end. An AppMod other than ActiveX or Direct processes nothing but still
    ''' reports the time.
    ''' </summary>
    Public Sub UpdateCollection()
        If AppPrcLst.Count > 0 Then
            Dim TimSta As Date = Now
            Select Case AppMod
                Case "ActiveX"
                    'prepares the list to be sorted by linked file name
                    Dim FilLst As New SortedDictionary(Of String, List(Of LinkDataType))
                    Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        For Each ObjOid As ObjectId In AppPrcLst
                            Dim DatTyp(7) As Short
                            Dim DatVal(7) As Object
                            ' XdataGet fills DatTyp and DatVal, and LinkDataEval turns those
                            ' values into the link fields used below.
                            If SupExtEntity.XdataGet(CType(ObjOid.GetObject(OpenMode.ForRead), BlockReference), "DSTP_XL2CAD", DatTyp, DatVal) Then
                                Dim LnkDat As LinkDataType = AppSupport.LinkDataEval(DatVal)
                                If File.Exists(LnkDat.FilAct) Then
                                    LnkDat.InsOid = ObjOid
                                    If Not FilLst.ContainsKey(LnkDat.FilAct.ToUpper) Then
                                        Dim ValLst As New List(Of LinkDataType)({LnkDat})
                                        FilLst.Add(LnkDat.FilAct.ToUpper, ValLst)
                                    Else
                                        FilLst(LnkDat.FilAct.ToUpper).Add(LnkDat)
                                    End If
                                End If
                            End If
                        Next
                        ' ExlOld means the range has not been drawn yet. It is reset for each link
                        ' and cleared only when DrawToBlock succeeds.
                        Dim ExlOld As Boolean = True
                        SupExtEditor.SetStatus(SupExtEditor.ActEdt, "Waiting for Excel Connection ... ")
                        SupGenSystem.DoEvents()
                        ' The Using block disposes the COM driver even when a link fails. When the
                        ' connection fails, only the status line reports it, and no link is
                        ' touched.
                        Using ExcOle As New ExcelComDriver(-1, False)
                            If ExcOle.Connected Then
                                SupExtEditor.SetStatus(SupExtEditor.ActEdt, "Waiting for Excel Connection ... Connected.")
                                SupGenSystem.DoEvents()
                                For Each FilPar As KeyValuePair(Of String, List(Of LinkDataType)) In FilLst
                                    ' When a workbook does not open, all of its links are skipped
                                    ' without a message.
                                    If ExcOle.FileOpen(FilPar.Key) Then
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing File (" & FilPar.Key & ") ...", True)
                                        For Each LnkDat As LinkDataType In FilPar.Value
                                            'try and resolve style file
                                            If SupExtStrings.IsValid(AppSupport.FindStyleByName(LnkDat.StyNam, "XSF")) Then
                                                StySet = AppSupport.SettingsRead(AppSupport.FindStyleByName(LnkDat.StyNam, "XSF"))
                                            Else
                                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Style File [" & LnkDat.StyNam & "] Not Found, Using Previous Settings.", True)
                                            End If
                                            ' When ShowRange fails for a named range, that link is
                                            ' skipped without any message.
                                            If ExcOle.ShowRange(LnkDat.LnkNam) Then
                                                Dim InsRef As BlockReference = LnkDat.InsOid.GetObject(OpenMode.ForWrite)
                                                Dim BlkOid As ObjectId = InsRef.BlockTableRecord
                                                Dim BlkRec As BlockTableRecord = BlkOid.GetObject(OpenMode.ForWrite)
                                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Range (" & LnkDat.LnkNam & ") ...", False)
                                                ExlOld = True
                                                ' The driver writes the range to a temporary file in
                                                ' the binary record format, and its path is handed
                                                ' to the file-based DrawToBlock.
                                                Dim TmpImg As String = ExcOle.RangeToFile(LnkDat.SclFac)
                                                If SupExtStrings.IsValid(TmpImg) Then
                                                    If DrawToBlock(TmpImg, BlkRec.ObjectId) Then ExlOld = False
                                                End If
                                                If Not ExlOld Then
                                                    Dim DatTyp(7) As Short
                                                    Dim DatVal(7) As Object
                                                    If SupExtEntity.XdataGet(InsRef, "DSTP_XL2CAD", DatTyp, DatVal) Then
                                                        ' Slot 5 is rewritten as a string item, type 1000,
                                                        ' holding the workbook's last write time. Only
                                                        ' successful redraws get it, so a failed link is
                                                        ' retried on the next update.
                                                        DatTyp(5) = 1000
                                                        DatVal(5) = File.GetLastWriteTime(LnkDat.FilAct).ToString
                                                        SupExtEntity.XdataSet(InsRef, DatTyp, DatVal)
                                                    End If
                                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Range (" & LnkDat.LnkNam & ") ... Done.", True)
                                                Else
                                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Range (" & LnkDat.LnkNam & ") ... Error!", True)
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
                        ' The commit comes after the Excel driver has been disposed, which keeps
                        ' every block change from this run in one transaction.
                        ActTrn.Commit()
                    End Using
                    SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")
                ' The Direct mode draws without Excel. It opens each reference and its block for
                ' write and reads the xdata straight from the DatVal slots.
                Case "Direct"
                    Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        For Each ObjOid As ObjectId In AppPrcLst
                            Dim DatTyp(7) As Short
                            Dim DatVal(7) As Object
                            Dim EntObj As BlockReference = ObjOid.GetObject(OpenMode.ForWrite)
                            Dim BlkRec As BlockTableRecord = EntObj.BlockTableRecord.GetObject(OpenMode.ForWrite)
                            If SupExtEntity.XdataGet(EntObj, "DSTP_XL2CAD", DatTyp, DatVal) Then
                                ' Only a slot 3 value of "0" is processed. Any other value is
                                ' reported as locked, and the block is left as it was.
                                If DatVal(3) = "0" Then
                                    If AppSupport.FindStyleByName(DatVal(6), "XSF") <> "" Then
                                        StySet = AppSupport.SettingsRead(AppSupport.FindStyleByName(DatVal(6), "XSF"))
                                    Else
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Style File [" & DatVal(6) & "] Not Found, Using Previous Settings.", True)
                                    End If
                                    ' ProOk stays True until a drawing succeeds, and a True value
                                    ' leads to the Error message further down.
                                    Dim ProOk As Boolean = True
                                    Dim TmpLnk As LinkDataType = AppSupport.LinkDataEval(DatVal)
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing (" & TmpLnk.LnkNam & ") of (" & TmpLnk.FilAct & ") ...", False)
                                    ' Only .xlsx workbooks are read. Any other extension draws
                                    ' nothing and ends in the Error message.
                                    If Path.GetExtension(TmpLnk.FilAct).ToUpper = ".XLSX" Then
                                        Dim DrwDat As TableData = ExcelXmlDriver.GetRangeCells(TmpLnk.FilAct, TmpLnk.LnkNam, SupExtEditor.DwgPath(SupExtEditor.ActEdt))
                                        ' A TableData whose ValRes is False is not drawn.
                                        If DrwDat.ValRes Then
                                            If DrawToBlock(DrwDat, BlkRec.ObjectId) = True Then
                                                ProOk = False
                                            End If
                                        End If
                                    End If
                                    ' Here the timestamp is written whether or not the drawing
                                    ' succeeded, so a failed workbook counts as up to date on the
                                    ' next check.
                                    DatTyp(5) = 1000
                                    DatVal(5) = File.GetLastWriteTime(TmpLnk.FilAct).ToString
                                    SupExtEntity.XdataSet(EntObj, DatTyp, DatVal)
                                    If Not ProOk Then
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing (" & DatVal(4) & ") of (" & DatVal(2) & ") ... Done.", True)
                                    Else
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing (" & DatVal(4) & ") of (" & DatVal(2) & ") ... Error!", True)
                                    End If
                                Else
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, ControlChars.Lf & "DS> Object (" & DatVal(4) & ") Locked !!!", True)
                                End If
                            End If
                            ' Both objects are disposed after each reference, inside the
                            ' still-open transaction.
                            EntObj.Dispose()
                            BlkRec.Dispose()
                        Next
                        ActTrn.Commit()
                    End Using
            End Select
            ' The elapsed time covers the whole update and is printed with four decimals.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> XL2CAD Update Complete ... " & Now.Subtract(TimSta).TotalSeconds.ToString("0.0000 Seconds"), True)
        End If
    End Sub
    ''' <summary>
    ''' Collects the linked block references that are due for a refresh and passes them to
    ''' UpdateCollection. PrcAll selects every matching reference in the drawing; otherwise the user
    ''' is asked to pick.
    ''' </summary>
    Public Sub UpdateDrawing(PrcAll As Boolean)
        'setup the selection filter, need selection queue
        Dim FltLst As New List(Of TypedValue)
        ' The filter admits only block references that carry DSTP_XL2CAD xdata, so plain blocks
        ' can never reach AppPrcLst.
        FltLst.Add(New TypedValue(DxfCode.Start, "INSERT"))
        FltLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSTP_XL2CAD"))
        Dim SelFil As New SelectionFilter(FltLst.ToArray)
        Dim SelObj As PromptSelectionResult = Nothing
        If PrcAll = False Then
            SelObj = SupExtEditor.ActEdt.GetSelection(SelFil)
        Else
            SelObj = SupExtEditor.ActEdt.SelectAll(SelFil)
        End If
        ' A cancelled or empty selection leaves Value as Nothing, and then nothing is cleared or
        ' updated.
        If SelObj.Value IsNot Nothing Then
            If SelObj.Value.GetObjectIds.Length > 0 Then
                ' The list is cleared only when there is a new selection, so UpdateCollection sees
                ' just this run's references.
                AppPrcLst.Clear()
                Dim DatTyp(7) As Short
                Dim DatVal(7) As Object
                Dim AppOri As New List(Of ObjectId)(SelObj.Value.GetObjectIds)
                ' DelTim is a threshold in minutes and defaults to 0. A value of -1 turns the date
                ' check off.
                Dim CacVal As Long = CLng(SupExtRegistry.RegGetValue("XL2CAD", "Defaults", "DelTim", 0))
                Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    For Each ObjOid As ObjectId In AppOri
                        Dim InsRef As BlockReference = ObjOid.GetObject(OpenMode.ForWrite)
                        If SupExtEntity.XdataGet(InsRef, "DSTP_XL2CAD", DatTyp, DatVal) Then
                            Dim LnkDat As LinkDataType = AppSupport.LinkDataEval(DatVal)
                            ' Only links whose LnkOpt is "0" are considered. Others are skipped
                            ' here without a message.
                            If LnkDat.LnkOpt = "0" Then
                                If File.Exists(LnkDat.FilAct) Then
                                    If CacVal = -1 Then
                                        AppPrcLst.Add(ObjOid)
                                    Else
                                        Try
                                            Dim OutLst As Date = File.GetLastWriteTime(LnkDat.FilAct)
                                            ' DateDiff with "n" counts whole minutes from the
                                            ' stored date to the file's write time. With a
                                            ' threshold of 0, a stored time of 10:00 and a write
                                            ' at 10:05 give 5, which is greater than 0, so the
                                            ' link is queued. An unchanged time gives 0, and the
                                            ' link is skipped.
                                            Dim DifLst As Long = DateDiff("n", LnkDat.OrgDat, OutLst)
                                            If DifLst > CacVal Then
                                                AppPrcLst.Add(ObjOid)
                                            Else
                                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Link [" & LnkDat.LnkNam & "] Appears Unchanged, Skipped.", True)
                                            End If
                                        Catch ex As Exception
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> *** System Settings Date Format (MM/DD -vs- DD/MM) Error ***", True)
                                        End Try
                                    End If
                                Else
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> File [" & DatVal(2) & "] Not Found !!!", True)
                                End If
                            End If
                        End If
                    Next
                    ' The selection transaction is committed before UpdateCollection starts its
                    ' own transaction.
                    ActTrn.Commit()
                End Using
                UpdateCollection()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Turns a stored colour number into a Color. 0 maps to ACI 7, -257 to ACI 0 and -256 to ACI
    ''' 256. Values from -255 to -1 map to their absolute ACI index. Every other value is treated as
    ''' a packed RGB number.
    ''' </summary>
    Private Function Value2Color(ColNum As Long) As Color
        Value2Color = New Color
        If ColNum = 0 Then
            Value2Color = Color.FromColorIndex(ColorMethod.ByAci, 7)
        ElseIf ColNum = -257 Then
            Value2Color = Color.FromColorIndex(ColorMethod.ByAci, 0)
        ElseIf ColNum = -256 Then
            Value2Color = Color.FromColorIndex(ColorMethod.ByAci, 256)
        ElseIf (ColNum > -256) And (ColNum < 0) Then
            Value2Color = Color.FromColorIndex(ColorMethod.ByAci, CShort(Math.Abs(ColNum)))
        Else
            ' The low byte becomes the red argument of FromRgb. For example, 255 gives red 255,
            ' green 0, blue 0, and 65280 gives green 255. Bits above the third byte are dropped by
            ' the last Mod.
            ColNum = Math.Abs(ColNum)
            Dim BlbVal As Byte = ColNum Mod 256
            ColNum = ColNum \ 256
            Dim GrnVal As Byte = ColNum Mod 256
            ColNum = ColNum \ 256
            Dim RedVal As Byte = ColNum Mod 256
            Value2Color = Color.FromRgb(BlbVal, GrnVal, RedVal)
        End If
    End Function
End Module
