' Rebuilds the contents of linked block definitions from spreadsheet ranges and keeps those links
' current in the drawing. UpdateDrawing picks block references that carry DSTP_XL2CAD extended
' data, keeps those whose workbook changed enough since the stored time, and passes them to
' UpdateCollection through AppPrcLst. In "ActiveX" mode UpdateCollection has ExcelComDriver write
' each range to a binary record file, which the file overload of DrawToBlock replays. In "Direct"
' mode an .xlsx range is read into table data, which the other overload lays out as fills, borders
' and text. Both overloads empty the target block first and open objects through
' ObjectId.GetObject, so a transaction must already be running; the table overload takes its
' options from the shared StySet dictionary.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.IO

Module PriSupport
    Public AppOidLst As New List(Of ObjectId)
    Const DemMin As Integer = 2
    Const DemMax As Integer = 9
    ''' <summary>
    ''' Shared settings read by the table overload of DrawToBlock. UpdateCollection replaces them
    ''' with SettingsRead output whenever a link's style file is found; otherwise whatever was
    ''' loaded last stays in force for the next link.
    ''' </summary>
    Public StySet As Dictionary(Of String, String)
    ''' <summary>
    ''' Replays a binary record file into the block BlkOid. Each record starts with an Int16 type
    ''' code followed by fixed fields; strings are an Int16 character count followed by that many
    ''' characters. Code 999 ends the file. Returns True once the end record is reached, while a
    ''' read or I/O error raises an exception instead. Metafiles named in records are deleted
    ''' afterwards whether or not they could be imported.
    ''' </summary>
    Public Function DrawToBlock(ByVal FilNam As String, ByVal BlkOid As ObjectId) As Boolean
        Dim Stat As Boolean = False
        Dim RecTyp As Integer = Nothing
        Dim RemLst As New List(Of String)
        Dim BlkRec As BlockTableRecord = BlkOid.GetObject(OpenMode.ForWrite)
        ' Any old geometry is cleared first, so every call fully replaces the block's contents
        ' rather than adding to them.
        BlkRec.EmptyContents(Nothing)
        ' Maps text style names to ids. MText records only get a style when their stored name is a
        ' key here.
        Dim StyDic As Dictionary(Of String, ObjectId) = StyleDictionary(ActDbs, False)
        Dim BlkExt As New Extents3d
        Using StrInp As BinaryReader = New BinaryReader(File.Open(FilNam, FileMode.Open))
            Do
                ' A code outside 1 to 8 (and not 999) reads nothing more, so the next Int16 is
                ' taken as the following record's type. Each case must consume exactly its
                ' record's fields, or every later record is misread.
                RecTyp = StrInp.ReadInt16()
                Select Case RecTyp
                    Case 1 ' Line
                        ' Line record: start X, start Y, end X, end Y as doubles, then an Int32
                        ' colour, layer name, linetype name and a single-precision lineweight, in
                        ' that order.
                        Dim StrLoc As Double = StrInp.ReadDouble()
                        Dim StrHgt As Double = StrInp.ReadDouble()
                        Dim EndLoc As Double = StrInp.ReadDouble()
                        Dim EndHgt As Double = StrInp.ReadDouble()
                        Dim StrPt As New Point3d(StrLoc, StrHgt, 0.0)
                        Dim EndPt As New Point3d(EndLoc, EndHgt, 0.0)
                        Dim NewLin As Line = AddLine(BlkRec, StrPt, EndPt).GetObject(OpenMode.ForWrite)
                        NewLin.Color = Value2Color(StrInp.ReadInt32)
                        ' The inner ReadInt16 runs before ReadChars, so the length prefix is
                        ' consumed first. For example, a prefix of 4 followed by four characters
                        ' yields a four-character layer name.
                        NewLin.LayerId = LayerAdd(ActDbs, New String(StrInp.ReadChars(StrInp.ReadInt16)), -1)
                        NewLin.LinetypeId = LtypeAdd(ActDbs, New String(StrInp.ReadChars(StrInp.ReadInt16)))
                        NewLin.LineWeight = StrInp.ReadSingle
                        BlkExt.AddExtents(NewLin.GeometricExtents)
                    Case 2 ' LwPolyline
                        Dim VerLst As New List(Of Point3d)
                        ' VB evaluates the For upper bound once, so the vertex count is read a
                        ' single time before the loop starts. A count of 0 gives an empty range
                        ' and no coordinates are read.
                        For VerTdx As Integer = 0 To StrInp.ReadInt16 - 1
                            Dim VerLoc As Double = StrInp.ReadDouble()
                            Dim VerHgt As Double = StrInp.ReadDouble()
                            VerLst.Add(New Point3d(VerLoc, VerHgt, 0.0))
                        Next
                        Dim NewPly As Polyline = AddLwPolyline(BlkRec, VerLst, Nothing)
                        ' Width, closed flag, colour, layer and linetype follow the vertices. Only
                        ' a flag value of exactly 1 closes the polyline; any other value leaves it
                        ' open.
                        NewPly.ConstantWidth = StrInp.ReadSingle
                        Dim Closed As Integer = StrInp.ReadInt16
                        NewPly.Closed = IIf(Closed = 1, True, False)
                        NewPly.Color = Value2Color(StrInp.ReadInt32)
                        NewPly.LayerId = LayerAdd(ActDbs, New String(StrInp.ReadChars(StrInp.ReadInt16)), -1)
                        NewPly.LinetypeId = LtypeAdd(ActDbs, New String(StrInp.ReadChars(StrInp.ReadInt16)))
                        BlkExt.AddExtents(NewPly.GeometricExtents)
                    Case 3 ' MText
                        Dim StrLoc As Double = StrInp.ReadDouble()
                        Dim StrHgt As Double = StrInp.ReadDouble()
                        Dim InsPnt As New Point3d(StrLoc, StrHgt, 0.0)
                        ' The MText is created empty at the insertion point with a TopLeft
                        ' attachment. Width, height, attachment and rotation then come from the
                        ' stream, and Attachment is set from the raw Int16 value.
                        Dim NewTxt As MText = AddMtext(BlkRec, InsPnt, 0.0, AttachmentPoint.TopLeft, "").GetObject(OpenMode.ForWrite)
                        NewTxt.Width = StrInp.ReadDouble
                        NewTxt.TextHeight = StrInp.ReadDouble
                        NewTxt.Attachment = StrInp.ReadInt16
                        NewTxt.Rotation = StrInp.ReadDouble
                        ' SynCod is placed in front of the text as its formatting prefix. The Seek
                        ' offset is read before seeking, so the skipped block is measured from
                        ' just after its own Int16 length field.
                        Dim SynCod As String = New String(StrInp.ReadChars(StrInp.ReadInt16))
                        StrInp.BaseStream.Seek(StrInp.ReadInt16(), SeekOrigin.Current)
                        Dim FulTxt As String = New String(StrInp.ReadChars(StrInp.ReadInt16))
                        ' A trailing "\P" is the MText paragraph break; dropping it avoids an
                        ' empty final line. For example, "Total\P" becomes "Total".
                        If FulTxt.EndsWith("\P") Then FulTxt = FulTxt.Substring(0, FulTxt.Length - 2)
                        Dim StyNam As String = New String(StrInp.ReadChars(StrInp.ReadInt16))
                        NewTxt.Contents = SynCod & FulTxt
                        ' Missing or unknown style names leave the style set by AddMtext
                        ' unchanged.
                        If IsValid(StyNam) And StyDic.ContainsKey(StyNam) Then NewTxt.TextStyleId = StyDic(StyNam)
                        NewTxt.Color = Value2Color(StrInp.ReadInt32)
                        NewTxt.LayerId = LayerAdd(ActDbs, New String(StrInp.ReadChars(StrInp.ReadInt16)), -1)
                        Dim VerTxt As Boolean = StrInp.ReadInt16()
                        Dim AlnDat As String = New String(StrInp.ReadChars(StrInp.ReadInt16))
                        BlkExt.AddExtents(NewTxt.GeometricExtents)
                    Case 4 ' Solid
                        Dim VerLst As New List(Of Point3d)
                        ' Solid records always hold exactly four vertices, with no count prefix.
                        For VerTdx As Integer = 0 To 3
                            Dim VerLoc As Double = StrInp.ReadDouble()
                            Dim VerHgt As Double = StrInp.ReadDouble()
                            VerLst.Add(New Point3d(VerLoc, VerHgt, 0.0))
                        Next
                        Dim NewSld As Solid = AddSolid(BlkRec, VerLst)
                        NewSld.Color = Value2Color(StrInp.ReadInt32)
                        NewSld.LayerId = LayerAdd(ActDbs, New String(StrInp.ReadChars(StrInp.ReadInt16)), -1)
                        BlkExt.AddExtents(NewSld.GeometricExtents)
                    Case 5 ' Hatch
                        Dim VerLst As New List(Of Point3d)
                        For VerTdx As Integer = 0 To StrInp.ReadInt16 - 1
                            Dim VerLoc As Double = StrInp.ReadDouble()
                            Dim VerHgt As Double = StrInp.ReadDouble()
                            VerLst.Add(New Point3d(VerLoc, VerHgt, 0.0))
                        Next
                        Dim PatNam As String = New String(StrInp.ReadChars(StrInp.ReadInt16))
                        Dim PatSca As Double = StrInp.ReadSingle
                        ' The pattern scale is stored as a single and the angle in degrees;
                        ' Deg2Rad converts it, because the hatch API works in radians.
                        Dim PatAng As Double = Deg2Rad(StrInp.ReadDouble())
                        Dim DblVal As Integer = StrInp.ReadInt16
                        ' AddHatch receives any non-zero flag as "double". PatternDouble is then
                        ' set again so that only a value of exactly 1 leaves it on, and the angle
                        ' is set again after creation.
                        Dim NewHat As Hatch = AddHatch(BlkRec, VerLst, PatNam, PatSca, PatAng, DblVal <> 0, False)
                        NewHat.PatternDouble = IIf(DblVal = 1, True, False)
                        NewHat.PatternAngle = PatAng
                        NewHat.Color = Value2Color(StrInp.ReadInt32)
                        NewHat.LayerId = LayerAdd(ActDbs, New String(StrInp.ReadChars(StrInp.ReadInt16)), -1)
                        BlkExt.AddExtents(NewHat.GeometricExtents)
                    Case 6 ' Circle
                        Dim CenLoc As Double = StrInp.ReadDouble()
                        Dim CenHgt As Double = StrInp.ReadDouble()
                        Dim CenPt As New Point3d(CenLoc, CenHgt, 0.0)
                        ' The radius is stored as a single, unlike the centre, which is two
                        ' doubles.
                        Dim RadVal As Double = StrInp.ReadSingle()
                        Dim NewCir As Circle = AddCircle(BlkRec, CenPt, RadVal)
                        NewCir.Color = Value2Color(StrInp.ReadInt32)
                        NewCir.LayerId = LayerAdd(ActDbs, New String(StrInp.ReadChars(StrInp.ReadInt16)), -1)
                        NewCir.LinetypeId = LtypeAdd(ActDbs, New String(StrInp.ReadChars(StrInp.ReadInt16)))
                        NewCir.LineWeight = StrInp.ReadSingle
                        BlkExt.AddExtents(NewCir.GeometricExtents)
                    Case 7 ' Image
                        ' Image record: file name, lower-left X and Y, then width and height. The
                        ' image is placed on layer 0 whatever layer the database defaults gave it.
                        Dim RasNam As String = New String(StrInp.ReadChars(StrInp.ReadInt16))
                        Dim StrLoc As Double = StrInp.ReadDouble()
                        Dim StrHgt As Double = StrInp.ReadDouble()
                        Dim LowLef As New Point3d(StrLoc, StrHgt, 0.0)
                        Dim RasWid As Double = StrInp.ReadDouble()
                        Dim RasHgt As Double = StrInp.ReadDouble()
                        ' ImageLoad supplies the image definition for the named file; AddImage
                        ' places a reference to it in this block.
                        Dim DefAdr As RasterImageDef = ImageLoad(ActDbs, RasNam)
                        Dim RasAdr As RasterImage = AddImage(BlkRec, DefAdr, LowLef, RasWid, RasHgt)
                        RasAdr.SetDatabaseDefaults()
                        RasAdr.LayerId = ActDbs.LayerZero
                        BlkExt.AddExtents(RasAdr.GeometricExtents)
                    Case 8 ' Metafile
                        ' Metafile record: file name, lower-left X and Y, then the target width
                        ' and height.
                        Dim WmfNam As String = New String(StrInp.ReadChars(StrInp.ReadInt16))
                        Dim StrLoc As Double = StrInp.ReadDouble()
                        Dim StrHgt As Double = StrInp.ReadDouble()
                        Dim LowLef As New Point3d(StrLoc, StrHgt, 0.0)
                        Dim VecWid As Double = StrInp.ReadDouble()
                        Dim VecHgt As Double = StrInp.ReadDouble()
                        ' Check For File
                        If File.Exists(WmfNam) Then
                            ' Entities are imported at scale 1.0 and then fitted to the target box
                            ' in the loop below. An import that returns no entities adds nothing.
                            Dim VecEnt As List(Of Entity) = GenMetafile.ImportWMF(WmfNam, 1.0)
                            If VecEnt.Count > 0 Then
                                Dim VecExt As New Extents3d
                                For Each VecAdr As Entity In VecEnt
                                    VecExt.AddExtents(VecAdr.GeometricExtents)
                                Next
                                ' The fit uses one uniform factor, the mean of the height and
                                ' width ratios. Example: imported extents 2 wide by 4 high and a 4
                                ' by 4 target give WidFac 2 and HgtFac 1, so MasFac is 1.5.
                                Dim HgtFac As Double = VecHgt / SupExtExtents3d.Height(VecExt)
                                Dim WidFac As Double = VecWid / SupExtExtents3d.Width(VecExt)
                                Dim MasFac As Double = SupGenDouble.Add(HgtFac, WidFac).MultiplyBy(0.5)
                                For Each VecAdr As Entity In VecEnt
                                    ' Passing Nothing for a Point3d gives the default (0,0,0), so
                                    ' scaling is about the origin. The scaled geometry is then
                                    ' moved by the record's lower-left point.
                                    VecAdr.TransformBy(Matrix3d.Scaling(MasFac, Nothing))
                                    VecAdr.TransformBy(Matrix3d.Displacement(New Vector3d(LowLef.X, LowLef.Y, 0.0)))
                                    BlkRec.AppendEntity(VecAdr)
                                    ' Each imported entity is appended to the block and then
                                    ' registered with the transaction, so it is committed together
                                    ' with the rest.
                                    ActTrn.AddNewlyCreatedDBObject(VecAdr, True)
                                    BlkExt.AddExtents(VecAdr.GeometricExtents)
                                Next
                            End If
                        End If
                        ' Either Way Add To List
                        RemLst.Add(WmfNam)
                End Select
            Loop Until RecTyp = 999
            StrInp.Close()
        End Using
        ' Reaching this point means the 999 record was read and the stream was closed; exceptions
        ' raised earlier skip the cleanup below.
        Stat = True
        If RemLst.Count > 0 Then
            For Each RemNam As String In RemLst
                ' The deletion runs after the reader is closed, so none of these files is still
                ' open when it is removed.
                File.Delete(RemNam)
            Next
        End If
        Return Stat
    End Function
    ''' <summary>
    ''' Lays out a spreadsheet range as block geometry. Cells are placed from a top-left origin at
    ''' (0,0): X grows to the right and Y becomes more negative row by row. Fill solids, border
    ''' polylines and cell text are first collected in lists and appended in that order after
    ''' merging, while hatches are appended as soon as they are made. Images, free text and shapes
    ''' follow, then an optional background solid that covers the cell geometry.
    ''' </summary>
    Public Function DrawToBlock(ByVal TblDat As ExcelXmlDriver.TableData, ByVal BlkOid As ObjectId)
        Dim LclExt As New Extents3d
        Dim BlkRec As BlockTableRecord = BlkOid.GetObject(OpenMode.ForWrite)
        BlkRec.EmptyContents(Nothing)

        ' Cell font sizes are multiplied by this factor to get the text height; StySet key
        ' "FntScale" overrides the default of 0.65.
        Dim TxtFac As Double = 0.65
        If HasValidKey(StySet, "FntScale") Then TxtFac = ToDouble(StySet.Item("FntScale"))

        Dim RowNum As Integer = 0
        Dim ColNum As Integer = 0
        ' Fixed inset from the cell edge used for text placement, added to any "FntPadPt" padding.
        Dim FntPad As Double = 0.035

        ' These entities are built without a database owner and are only appended after the merge
        ' passes, so adjacent fills and collinear borders can be combined first.
        Dim EntBoxLst As New List(Of Solid)
        Dim EntRecLst As New List(Of Polyline)
        Dim EntTxTLst As New List(Of MText)

        ' Top edge of the current row. It starts at 0 and is lowered by each row's height after
        ' the row is drawn.
        Dim RowStr As Double = 0.0
        ProgressInit(ActEdt, "Generating:", TblDat.RowHgt.Count)
        For RowTdx As Integer = 1 To TblDat.RowHgt.Count

            Dim ColStr As Double = 0.0

            ' Counts the font override keys present. A count of 0 selects the FontProp rule below
            ' instead of style overrides.
            Dim FontCnt As Integer = 0
            If HasValidKey(StySet, "FntOvrNormal") Then FontCnt += 1
            If HasValidKey(StySet, "FntOvrItalic") Then FontCnt += 1
            If HasValidKey(StySet, "FntOvrBold") Then FontCnt += 1
            If HasValidKey(StySet, "FntOvrBoldItalic") Then FontCnt += 1

            ' The style lookup is rebuilt for each row, so it reflects any text styles present in
            ' the drawing at that point.
            Dim StyDic As Dictionary(Of String, ObjectId) = StyleDictionary(ActDbs, False)

            For ColTdx As Integer = 1 To TblDat.ColWid.Count
                For Each CelDat As ExcelXmlDriver.CellData In TblDat.CelLst
                    ' Every cell record is checked against each row and column pair, so only a
                    ' cell anchored at this position is drawn here. Its spans set the size of the
                    ' drawn area.
                    If CelDat.RowPos = RowTdx And CelDat.ColPos = ColTdx Then
                        Dim ColWid As Double = 0
                        For ColOfs As Integer = 1 To CelDat.ColSpn
                            ' ColTdx + ColOfs - 2 turns a 1-based column plus a 1-based offset
                            ' into a 0-based index. For example, ColTdx 3 with ColSpn 2 sums
                            ' widths 2 and 3. Columns past the last one are skipped, as rows
                            ' are below.
                            If (ColTdx + ColOfs - 2) < TblDat.ColWid.Count Then
                                ColWid += TblDat.ColWid.Item(ColTdx + ColOfs - 2)
                            End If
                        Next
                        Dim RowHgt As Double = 0
                        For RowOfs As Integer = 1 To CelDat.RowSpn
                            If (RowTdx + RowOfs - 2) < TblDat.RowHgt.Count Then
                                RowHgt += TblDat.RowHgt.Item(RowTdx + RowOfs - 2)
                            End If
                        Next

                        ' When "FillData" is present and false, the cell's pattern is forced to
                        ' "NONE", so neither a solid nor a hatch is made for it.
                        If HasValidKey(StySet, "FillData") AndAlso Not CBool(StySet.Item("FillData")) Then CelDat.FilPat = "NONE"

                        If Not CelDat.FilPat.ToUpper = "NONE" Then

                            ' Corners in order: bottom-left, top-left, top-right, bottom-right.
                            ' The hatch boundary uses this order directly.
                            Dim FilLst As New List(Of Point3d)
                            FilLst.Add(New Point3d(ColStr, RowStr - RowHgt, 0.0))
                            FilLst.Add(New Point3d(ColStr, RowStr, 0.0))
                            FilLst.Add(New Point3d(ColStr + ColWid, RowStr, 0.0))
                            FilLst.Add(New Point3d(ColStr + ColWid, RowStr - RowHgt, 0.0))

                            If CelDat.FilPat.ToUpper = "SOLID" Then
                                ' 16777215 is what Value2Color turns into RGB 255,255,255, so
                                ' cells of that fill colour get no solid.
                                If Not CelDat.FilCol = 16777215 Then
                                    ' A Solid joins its third and fourth points crosswise, so
                                    ' bottom-right is passed before top-right to get a plain
                                    ' rectangle rather than a bow tie.
                                    Dim FilSld As New Solid(FilLst.Item(0), FilLst.Item(1), FilLst.Item(3), FilLst.Item(2))
                                    FilSld.SetDatabaseDefaults(ActDbs)
                                    FilSld.LayerId = ActDbs.LayerZero
                                    FilSld.Color = Value2Color(CelDat.FilCol)
                                    LclExt.AddExtents(FilSld.GeometricExtents)
                                    EntBoxLst.Add(FilSld)
                                End If
                            Else
                                Dim FilPat As String = ""
                                Dim FilSca As Double = 0.0
                                Dim FilDbl As Boolean = False
                                Dim FilAng As Double = 0.0

                                Select Case CelDat.FilPat.ToUpper
                                    ' All gray fills use the DOTS pattern. The scale rises from 15
                                    ' for DARKGRAY to 50 for GRAY0625, so lighter names get
                                    ' sparser dots.
                                    Case "DARKGRAY",
                                         "MEDIUMGRAY",
                                         "LIGHTGRAY",
                                         "GRAY125",
                                         "GRAY0625"
                                        FilPat = "DOTS"
                                        Select Case CelDat.FilPat.ToUpper
                                            Case "DARKGRAY" : FilSca = 15.0
                                            Case "MEDIUMGRAY" : FilSca = 20.0
                                            Case "LIGHTGRAY" : FilSca = 30.0
                                            Case "GRAY125" : FilSca = 40.0
                                            Case "GRAY0625" : FilSca = 50.0
                                        End Select
                                    ' The line fills share ANSI31 at scale 20 and differ only in
                                    ' angle: 135 degrees for horizontal, 45 for vertical, 90 for
                                    ' down and 0 for up. The DARK variants turn on double
                                    ' hatching.
                                    Case "DARKHORIZONTAL", "LIGHTHORIZONTAL"
                                        FilPat = "ANSI31"
                                        FilSca = 20.0
                                        FilAng = 135.0
                                        If CelDat.FilPat.ToUpper = "DARKHORIZONTAL" Then FilDbl = True
                                    Case "DARKVERTICAL", "LIGHTVERTICAL"
                                        FilPat = "ANSI31"
                                        FilSca = 20.0
                                        FilAng = 45.0
                                        If CelDat.FilPat.ToUpper = "DARKVERTICAL" Then FilDbl = True
                                    Case "DARKDOWN", "LIGHTDOWN"
                                        FilPat = "ANSI31"
                                        FilSca = 20.0
                                        FilAng = 90.0
                                        If CelDat.FilPat.ToUpper = "DARKDOWN" Then FilDbl = True
                                    Case "DARKUP", "LIGHTUP"
                                        FilPat = "ANSI31"
                                        FilSca = 20.0
                                        If CelDat.FilPat.ToUpper = "DARKUP" Then FilDbl = True
                                    ' Grid and trellis use ANSI37 at scale 20. DARKGRID is turned
                                    ' 90 degrees and doubled, LIGHTGRID is turned 45 degrees, and
                                    ' both trellis forms use 0 degrees.
                                    Case "DARKGRID", "LIGHTGRID"
                                        FilPat = "ANSI37"
                                        FilSca = 20.0
                                        If CelDat.FilPat.ToUpper = "DARKGRID" Then
                                            FilAng = 90.0
                                            FilDbl = True
                                        Else
                                            FilAng = 45.0
                                        End If
                                    Case "DARKTRELLIS", "LIGHTTRELLIS"
                                        FilPat = "ANSI37"
                                        FilSca = 20.0
                                        FilAng = 0.0
                                        If CelDat.FilPat.ToUpper = "DARKTRELLIS" Then FilDbl = True
                                End Select
                                ' Pattern names not in the Select, such as "SOLID" with a white
                                ' colour or any unlisted name, leave FilPat empty, so no hatch is
                                ' created.
                                If IsValid(FilPat) Then
                                    ' AddHatch is given the block record, so the hatch is in the
                                    ' block right away and ends up below the fills, borders and
                                    ' text that are appended later.
                                    Dim NewHat As Hatch = AddHatch(BlkRec, FilLst, FilPat, FilSca, Deg2Rad(FilAng), FilDbl, False)
                                    LclExt.AddExtents(NewHat.GeometricExtents)
                                    NewHat.PatternDouble = FilDbl
                                    ' PatternDouble is set after creation, so the hatch is
                                    ' evaluated again for the change to show.
                                    NewHat.EvaluateHatch(False)
                                End If
                            End If
                        End If
                        ' ---------------- Boxes ----------------

                        If HasValidKey(StySet, "CellBord") AndAlso Not CBool(StySet.Item("CellBord")) Then CelDat.BrdCol = Nothing

                        ' Each border entry becomes its own polyline; "A" gets a closed
                        ' four-vertex rectangle and the sides get two-vertex segments. A type not
                        ' listed produces a polyline with no vertices.
                        If Not CelDat.BrdCol Is Nothing Then
                            For Each BrdInf As ExcelXmlDriver.Border In CelDat.BrdCol
                                Dim BrdLin As New Polyline(IIf(BrdInf.BrdTyp = "A", 4, 2))
                                BrdLin.SetDatabaseDefaults(ActDbs)

                                Select Case BrdInf.BrdTyp
                                    Case "A"   ' All
                                        BrdLin.AddVertexAt(0, New Point2d(ColStr, RowStr - RowHgt), 0, 0, 0)
                                        BrdLin.AddVertexAt(1, New Point2d(ColStr, RowStr), 0, 0, 0)
                                        BrdLin.AddVertexAt(2, New Point2d(ColStr + ColWid, RowStr), 0, 0, 0)
                                        BrdLin.AddVertexAt(3, New Point2d(ColStr + ColWid, RowStr - RowHgt), 0, 0, 0)
                                        BrdLin.Closed = True
                                    Case "T"   ' Top
                                        BrdLin.AddVertexAt(0, New Point2d(ColStr, RowStr), 0, 0, 0)
                                        BrdLin.AddVertexAt(1, New Point2d(ColStr + ColWid, RowStr), 0, 0, 0)
                                    Case "B"   ' Bottom
                                        BrdLin.AddVertexAt(0, New Point2d(ColStr, RowStr - RowHgt), 0, 0, 0)
                                        BrdLin.AddVertexAt(1, New Point2d(ColStr + ColWid, RowStr - RowHgt), 0, 0, 0)
                                    Case "L"   ' Left
                                        BrdLin.AddVertexAt(0, New Point2d(ColStr, RowStr - RowHgt), 0, 0, 0)
                                        BrdLin.AddVertexAt(1, New Point2d(ColStr, RowStr), 0, 0, 0)
                                    Case "R"   ' Right
                                        BrdLin.AddVertexAt(0, New Point2d(ColStr + ColWid, RowStr - RowHgt), 0, 0, 0)
                                        BrdLin.AddVertexAt(1, New Point2d(ColStr + ColWid, RowStr), 0, 0, 0)
                                End Select

                                ' The widths come from the required keys "PolyThinFac",
                                ' "PolyMedFac" and "PolyThickFac". Dictionary.Item throws if the
                                ' matching key is absent, and weights other than 1 to 3 keep the
                                ' default width.
                                Select Case BrdInf.BrdWgt
                                    Case 1          ' Thin
                                        BrdLin.ConstantWidth = ToDouble(StySet.Item("PolyThinFac"))
                                    Case 2          ' Medium
                                        BrdLin.ConstantWidth = ToDouble(StySet.Item("PolyMedFac"))
                                    Case 3          ' Thick
                                        BrdLin.ConstantWidth = ToDouble(StySet.Item("PolyThickFac"))
                                End Select

                                ' Without "LineLayer", borders keep the layer set by
                                ' SetDatabaseDefaults.
                                If HasValidKey(StySet, "LineLayer") Then BrdLin.LayerId = LayerAdd(ActDbs, StySet.Item("LineLayer"), -1)
                                BrdLin.Color = Value2Color(BrdInf.BrdCol)
                                LclExt.AddExtents(BrdLin.GeometricExtents)
                                EntRecLst.Add(BrdLin)
                            Next
                        End If


                        ' ---------------- Text ----------------
                        If IsValid(CelDat.TxtStr) Then
                            ' TxtRotX is measured right from the cell's left edge and TxtRotY down
                            ' from its top edge, chosen to match the attachment point so the text
                            ' anchor sits on the matching cell edge or centre.
                            Dim TxtRotX As Double
                            Dim TxtRotY As Double

                            ' Example: MiddleCenter in a cell 2 wide and 0.5 high gives TxtRotX 1
                            ' and TxtRotY 0.25. With ColStr 4 and RowStr -1, the location becomes
                            ' (5, -1.25).
                            Select Case CelDat.TxtAli
                                Case AttachmentPoint.TopLeft
                                    TxtRotX = FntPad
                                    TxtRotY = FntPad
                                Case AttachmentPoint.TopCenter
                                    TxtRotX = ColWid * 0.5
                                    TxtRotY = FntPad
                                Case AttachmentPoint.TopRight
                                    TxtRotX = ColWid - FntPad
                                    TxtRotY = FntPad
                                Case AttachmentPoint.MiddleLeft
                                    TxtRotX = FntPad
                                    TxtRotY = RowHgt * 0.5
                                Case AttachmentPoint.MiddleCenter
                                    TxtRotX = ColWid * 0.5
                                    TxtRotY = RowHgt * 0.5
                                Case AttachmentPoint.MiddleRight
                                    TxtRotX = ColWid - FntPad
                                    TxtRotY = RowHgt * 0.5
                                Case AttachmentPoint.BottomLeft
                                    TxtRotX = FntPad
                                    TxtRotY = RowHgt - FntPad
                                Case AttachmentPoint.BottomCenter
                                    TxtRotX = ColWid * 0.5
                                    TxtRotY = RowHgt - FntPad
                                Case AttachmentPoint.BottomRight
                                    TxtRotX = ColWid - FntPad
                                    TxtRotY = RowHgt - FntPad
                            End Select
                            ' "FntPadPt" is read with Item, so it must be present. A positive pad
                            ' moves the anchor further inward on the sides it touches, and
                            ' MiddleCenter receives no pad.
                            Dim PadVal As Double = ToDouble(StySet.Item("FntPadPt"))
                            If PadVal > 0 Then
                                Select Case CelDat.TxtAli
                                    Case AttachmentPoint.TopLeft
                                        TxtRotY += PadVal
                                        TxtRotX += PadVal
                                    Case AttachmentPoint.TopCenter
                                        TxtRotY += PadVal
                                    Case AttachmentPoint.TopRight
                                        TxtRotY += PadVal
                                        TxtRotX -= PadVal
                                    Case AttachmentPoint.MiddleLeft
                                        TxtRotX += PadVal
                                    Case AttachmentPoint.MiddleRight
                                        TxtRotX -= PadVal
                                    Case AttachmentPoint.BottomLeft
                                        TxtRotY -= PadVal
                                        TxtRotX += PadVal
                                    Case AttachmentPoint.BottomCenter
                                        TxtRotY -= PadVal
                                    Case AttachmentPoint.BottomRight
                                        TxtRotY -= PadVal
                                        TxtRotX -= PadVal
                                End Select
                            End If
                            Dim NewTxt As New MText
                            NewTxt.SetDatabaseDefaults(ActDbs)
                            NewTxt.Location = New Point3d(ColStr + TxtRotX, RowStr - TxtRotY, 0.0)
                            NewTxt.Attachment = CelDat.TxtAli
                            ' FntSiz is scaled by TxtFac; for example, an 11 point cell with the
                            ' default 0.65 gives a height of 7.15.
                            NewTxt.TextHeight = CelDat.FntSiz * TxtFac
                            ' Only wrapped cells get a fixed width; others keep the default width,
                            ' so their text does not wrap.
                            If CelDat.TxtWrp Then NewTxt.Width = ColWid

                            ' Bold / Italic
                            Dim FntStg As String = ""
                            ' Builds an inline MText font code. For example, font Arial, bold and
                            ' not italic gives "\fArial|b1|i0;".
                            FntStg &= "\f" & CelDat.FntNam & "|b"
                            FntStg &= IIf(CelDat.FntBld, 1, 0) & "|i"
                            FntStg &= IIf(CelDat.FntIta, 1, 0) & ";"

                            ' With no override keys, the inline code is kept unless "FontProp" is
                            ' exactly "False", in which case text uses the MText's own style.
                            If FontCnt = 0 Then
                                ' No Font Override Is Active
                                If HasValidKey(StySet, "FontProp") AndAlso StySet.Item("FontProp") = "False" Then
                                    FntStg = ""
                                End If
                            Else
                                ' Picks the override matching the cell's bold and italic flags.
                                ' The inline code is dropped only when that style exists in
                                ' StyDic; otherwise the inline code stays, even when other
                                ' overrides exist.
                                If Not CelDat.FntBld AndAlso Not CelDat.FntIta Then
                                    If HasValidKey(StySet, "FntOvrNormal") Then
                                        If StyDic.ContainsKey(StySet.Item("FntOvrNormal")) Then
                                            NewTxt.TextStyleId = StyDic.Item(StySet.Item("FntOvrNormal"))
                                            FntStg = ""
                                        End If
                                    End If
                                Else
                                    If CelDat.FntBld AndAlso CelDat.FntIta Then
                                        If HasValidKey(StySet, "FntOvrBoldItalic") Then
                                            If StyDic.ContainsKey(StySet.Item("FntOvrBoldItalic")) Then
                                                NewTxt.TextStyleId = StyDic.Item(StySet.Item("FntOvrBoldItalic"))
                                                FntStg = ""
                                            End If
                                        End If
                                    Else
                                        If CelDat.FntBld Then
                                            If HasValidKey(StySet, "FntOvrBold") Then
                                                If StyDic.ContainsKey(StySet.Item("FntOvrBold")) Then
                                                    NewTxt.TextStyleId = StyDic.Item(StySet.Item("FntOvrBold"))
                                                    FntStg = ""
                                                End If
                                            End If
                                        ElseIf CelDat.FntIta Then
                                            If HasValidKey(StySet, "FntOvrItalic") Then
                                                If StyDic.ContainsKey(StySet.Item("FntOvrItalic")) Then
                                                    NewTxt.TextStyleId = StyDic.Item(StySet.Item("FntOvrItalic"))
                                                    FntStg = ""
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            NewTxt.Contents = FntStg & CelDat.TxtStr

                            ' Without "TextLayer", text goes on layer 0 rather than the database
                            ' default layer.
                            If HasValidKey(StySet, "TextLayer") Then
                                NewTxt.LayerId = LayerAdd(ActDbs, StySet.Item("TextLayer"), -1)
                            Else
                                NewTxt.LayerId = ActDbs.LayerZero
                            End If

                            NewTxt.Color = Value2Color(CelDat.FntCol)
                            ' Only fills, hatches, borders and cell text widen LclExt; images,
                            ' free text and shapes added later are not part of the background
                            ' size.
                            LclExt.AddExtents(NewTxt.GeometricExtents)

                            EntTxTLst.Add(NewTxt)
                        End If
                    End If
                Next
                ' The next column starts after this column's own width, not after the span, so a
                ' spanned cell does not shift the grid.
                ColStr += TblDat.ColWid.Item(ColTdx - 1)
            Next   ' Next Column
            ' The next row starts one row height lower, and ColStr restarts at 0 for that row.
            RowStr -= TblDat.RowHgt.Item(RowTdx - 1)
            ProgressBump(ActEdt)
        Next ' Next Row
        ProgressStop(ActEdt)
        ' ----------------------- Erase / Bump

        If EntBoxLst.Count > 0 Then
            ' Holds indices of boxes absorbed into another box; they are skipped in later
            ' comparisons and never appended.
            Dim ErsLst As New List(Of Integer)
            ' Erase / Bump
            If EntBoxLst.Count > 1 Then
                ' First merge pass. When two boxes of the same colour have corners 2 and 3 of one
                ' equal to corners 1 and 0 of the other, the first takes the second's corners 2
                ' and 3, so it reaches the second box's far edge. Corners are read again on every
                ' comparison, so a box that has grown can absorb more boxes in the same pass.
                For LasTdx As Integer = 0 To EntBoxLst.Count - 1
                    If Not ErsLst.Contains(LasTdx) Then
                        For TstTdx As Integer = 0 To EntBoxLst.Count - 1
                            If Not ErsLst.Contains(TstTdx) Then
                                If Not LasTdx.Equals(TstTdx) Then
                                    Dim LasBox As Solid = EntBoxLst.Item(LasTdx)
                                    Dim TstBox As Solid = EntBoxLst.Item(TstTdx)
                                    If LasBox.Color.Equals(TstBox.Color) Then
                                        Dim LasCor As List(Of Point3d) = GetCorners(LasBox)
                                        Dim TstCor As List(Of Point3d) = GetCorners(TstBox)
                                        If LasCor.Item(2).Equals(TstCor.Item(1)) Then
                                            If LasCor.Item(3).Equals(TstCor.Item(0)) Then
                                                ' Update First Element
                                                LasCor.Item(2) = TstCor.Item(2)
                                                LasCor.Item(3) = TstCor.Item(3)
                                                SetCorners(LasBox, LasCor)
                                                ' Flag 2nd For DB
                                                ErsLst.Add(TstTdx)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
                ' Second merge pass along the other edge: a match of corners 0 and 3 against
                ' corners 1 and 2 moves the first box's corners 0 and 3 to the second box's. Boxes
                ' absorbed in the first pass stay excluded.
                For LasTdx As Integer = 0 To EntBoxLst.Count - 1
                    If Not ErsLst.Contains(LasTdx) Then
                        For TstTdx As Integer = 0 To EntBoxLst.Count - 1
                            If Not ErsLst.Contains(TstTdx) Then
                                If Not LasTdx.Equals(TstTdx) Then
                                    Dim LasBox As Solid = EntBoxLst.Item(LasTdx)
                                    Dim TstBox As Solid = EntBoxLst.Item(TstTdx)
                                    If LasBox.Color.Equals(TstBox.Color) Then
                                        Dim LasCor As List(Of Point3d) = GetCorners(LasBox)
                                        Dim TstCor As List(Of Point3d) = GetCorners(TstBox)
                                        If LasCor.Item(0).Equals(TstCor.Item(1)) Then
                                            If LasCor.Item(3).Equals(TstCor.Item(2)) Then
                                                ' Update First Element
                                                LasCor.Item(0) = TstCor.Item(0)
                                                LasCor.Item(3) = TstCor.Item(3)
                                                SetCorners(LasBox, LasCor)
                                                ' Flag 2nd For DB
                                                ErsLst.Add(TstTdx)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            ' Remaining boxes are appended in list order and take "FillLayer" when it is set.
            ' Every box is disposed afterwards, including absorbed ones that never entered the
            ' database.
            For BoxTdx As Integer = 0 To EntBoxLst.Count - 1
                Dim TstBox As Solid = EntBoxLst.Item(BoxTdx)
                If Not ErsLst.Contains(BoxTdx) Then
                    If HasValidKey(StySet, "FillLayer") Then TstBox.LayerId = LayerAdd(ActDbs, StySet.Item("FillLayer"), -1)

                    BlkRec.AppendEntity(TstBox)
                    ActTrn.AddNewlyCreatedDBObject(TstBox, True)
                End If
                TstBox.Dispose()
            Next
        End If
        ' ----------------------- Erase / Bump
        If EntRecLst.Count > 0 Then

            ' Holds indices of border polylines that were merged into another or dropped as
            ' duplicates.
            Dim ErsLst As New List(Of Integer)
            If EntRecLst.Count > 1 Then
                ' Only two-vertex borders of equal width and colour are compared. Exact
                ' duplicates are dropped, and of two same-start overlaps on the same heading the
                ' kept one takes the longer end.
                ' Segments with the same direction that meet end to start become one: (0,0)-(1,0)
                ' and (1,0)-(2,0) give (0,0)-(2,0). Reversed segments differ in angle by pi and
                ' are not joined.
                For LasTdx As Integer = 0 To EntRecLst.Count - 1
                    If Not ErsLst.Contains(LasTdx) Then
                        For TstTdx As Integer = 0 To EntRecLst.Count - 1
                            If Not ErsLst.Contains(TstTdx) Then
                                If Not LasTdx.Equals(TstTdx) Then
                                    Dim LasPly As Polyline = EntRecLst.Item(LasTdx)
                                    Dim TstPly As Polyline = EntRecLst.Item(TstTdx)
                                    If LasPly.NumberOfVertices = 2 AndAlso TstPly.NumberOfVertices = 2 AndAlso
                               LasPly.ConstantWidth.Equals(TstPly.ConstantWidth) AndAlso
                               LasPly.Color.Equals(TstPly.Color) Then
                                        Dim LasSt2d As Point2d = LasPly.GetPoint2dAt(0)
                                        Dim LasEn2d As Point2d = LasPly.GetPoint2dAt(1)
                                        Dim TstSt2d As Point2d = TstPly.GetPoint2dAt(0)
                                        Dim TstEn2d As Point2d = TstPly.GetPoint2dAt(1)
                                        ' Poly ( St(Las) - En(Las) ) ( St(Tst) ) - ( En(Tst) )
                                        If LasSt2d.Equals(TstSt2d) AndAlso LasEn2d.Equals(TstEn2d) Then
                                            ' Duplicate Lines
                                            ErsLst.Add(TstTdx)
                                        Else
                                            Dim LasAng As Double = LasSt2d.GetVectorTo(LasEn2d).Angle
                                            Dim TstAng As Double = TstSt2d.GetVectorTo(TstEn2d).Angle
                                            ' Angles are compared exactly, so segments are joined
                                            ' only when their directions are bit-for-bit equal.
                                            If LasAng.Equals(TstAng) Then
                                                If LasEn2d.Equals(TstSt2d) Then
                                                    LasPly.SetPointAt(1, TstEn2d)
                                                    ErsLst.Add(TstTdx)
                                                ElseIf LasSt2d.Equals(TstEn2d) Then
                                                    ' The mirror of the end-to-start case: the first
                                                    ' segment (0,0)-(1,0) and the second (-1,0)-(0,0)
                                                    ' give (-1,0)-(1,0).
                                                    LasPly.SetPointAt(0, TstSt2d)
                                                    ErsLst.Add(TstTdx)
                                                ElseIf LasSt2d.Equals(TstSt2d) Then
                                                    ' Overlapping Lines
                                                    If LasSt2d.GetDistanceTo(TstEn2d) > LasSt2d.GetDistanceTo(LasEn2d) Then LasPly.SetPointAt(1, TstEn2d)
                                                    ' The second polyline is dropped whether or not it
                                                    ' was longer; the kept one has already taken the
                                                    ' longer end.
                                                    ErsLst.Add(TstTdx)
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
            ' Only polylines not listed in ErsLst are appended; all of them are disposed
            ' afterwards.
            For TstTdx As Integer = 0 To EntRecLst.Count - 1
                Dim TstPly As Polyline = EntRecLst.Item(TstTdx)
                If Not ErsLst.Contains(TstTdx) Then
                    BlkRec.AppendEntity(TstPly)
                    ActTrn.AddNewlyCreatedDBObject(TstPly, True)
                End If
                TstPly.Dispose()
            Next
        End If
        ' Cell text is appended after fills and borders, so it is drawn on top of them.
        For Each NewTxt As MText In EntTxTLst
            BlkRec.AppendEntity(NewTxt)
            ActTrn.AddNewlyCreatedDBObject(NewTxt, True)
            NewTxt.Dispose()
        Next

        ' ----------------------- Images
        If HasValidKey(StySet, "ProcImages") AndAlso StySet.Item("ProcImages") = "False" Then TblDat.ImgLst.Clear()
        ' When "ProcImages" is exactly "False", the image list is cleared, so no images are
        ' placed.
        If TblDat.ImgLst.Count > 0 Then
            For Each NewImg As ExcelXmlDriver.ImageData In TblDat.ImgLst
                Dim DefAdr As RasterImageDef = ImageLoad(ActDbs, NewImg.FilNam)
                Dim StrLoc As New Point3d(NewImg.InsHor, NewImg.InsVer, 0.0)
                ' Images use the positions and sizes stored in the table data rather than the cell
                ' grid.
                AddImage(BlkRec, DefAdr, StrLoc, NewImg.WidVal, NewImg.HgtVal)
            Next
        End If

        ' ----------------------- Text
        If HasValidKey(StySet, "ProcShapes") AndAlso StySet.Item("ProcShapes") = "False" Then
            TblDat.TxtLst.Clear()
            TblDat.VecLst.Clear()
        End If

        ' Free text boxes are placed top-left at their stored position, height and width. Each one
        ' is appended and registered before its Using block disposes it.
        If TblDat.TxtLst.Count > 0 Then
            For Each NewTxt As ExcelXmlDriver.TextData In TblDat.TxtLst
                Using NewMtx As New MText
                    NewMtx.SetDatabaseDefaults(ActDbs)
                    NewMtx.Contents = NewTxt.TxtStr
                    NewMtx.Location = New Point3d(NewTxt.InsHor, NewTxt.InsVer, 0.0)
                    NewMtx.Attachment = AttachmentPoint.TopLeft
                    NewMtx.TextHeight = NewTxt.HgtVal
                    NewMtx.Width = NewTxt.WidVal
                    EntTxTLst.Add(NewMtx)
                    BlkRec.AppendEntity(NewMtx)
                    ActTrn.AddNewlyCreatedDBObject(NewMtx, True)
                End Using
            Next
        End If
        ' Shape strings are handed to AddStrings, which adds them to this block.
        If TblDat.VecLst.Count > 0 Then
            AddStrings(BlkRec, TblDat.VecLst)
        End If


        ' The background is built from LclExt, the cell-geometry extents, and then moved below
        ' everything else in the block so it does not hide the table.
        If HasValidKey(StySet, "BkgdColor") Then
            Dim ColStr As String = StySet.Item("BkgdColor")
            Dim Vertices As List(Of Point3d) = Points3D(LclExt)

            Dim BkgdSld As Solid = AddSolid(BlkRec, Vertices)
            BkgdSld.Color = String2Color(ColStr)
            BlkRec.MoveToBottom(BkgdSld.ObjectId)
        End If
        ' The layout itself never reports failure here; errors surface as exceptions.
        Return True
    End Function
    ''' <summary>
    ''' Redraws every block reference in AppPrcLst according to AppMod and reports the elapsed time.
    ''' In "ActiveX" mode links are grouped by workbook so each file is opened once in the driver.
    ''' In "Direct" mode each reference is read straight from its .xlsx file. Each mode runs inside
    ''' a single transaction, which is committed at the end.
    ''' </summary>
    Public Sub UpdateCollection()
        If AppPrcLst.Count > 0 Then
            Dim ObjTim As Date = Now
            Select Case AppMod
                Case "ActiveX"
                    Dim AccRow As Boolean
                    ' Keys are uppercased file paths kept in sorted order, so paths that differ
                    ' only in case share one workbook open.
                    Dim LnkDic As New SortedDictionary(Of String, List(Of AppSupport.LinkDataType))
                    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                        ' Build Sort List
                        For Each ThsOid As ObjectId In AppPrcLst
                            ' The link's extended data is read into eight type-code and value
                            ' slots.
                            Dim InsDat(7) As Short, ValDat(7) As Object
                            Dim CurBlk As BlockReference = ThsOid.GetObject(OpenMode.ForRead)
                            If SupExtEntity.XdataGet(CurBlk, "DSTP_XL2CAD", InsDat, ValDat) Then
                                Dim LnkDat As AppSupport.LinkDataType = AppSupport.LinkDataEval(ValDat)
                                ' File Exists ?
                                If File.Exists(LnkDat.FilAct) Then
                                    LnkDat.InsOid = ThsOid
                                    If LnkDic.ContainsKey(LnkDat.FilAct.ToUpper) = False Then
                                        LnkDic.Add(LnkDat.FilAct.ToUpper, New List(Of AppSupport.LinkDataType)(New AppSupport.LinkDataType() {LnkDat}))
                                    Else
                                        LnkDic(LnkDat.FilAct.ToUpper).Add(LnkDat)
                                    End If
                                End If
                            End If
                        Next
                        ' AccRow stays True until a redraw succeeds, so True is reported as an
                        ' error for the current range.
                        AccRow = True
                        SupExtEditor.SetStatus(ActEdt, "Waiting for Excel Connection ... ")
                        SupGenSystem.DoEvents()
                        ' A -1 argument is passed to the driver's constructor. If Connected() is
                        ' False, nothing is redrawn and only the status line shows the failure.
                        Using XlsDrv As New ExcelComDriver(-1, False)
                            If XlsDrv.Connected() Then
                                SupExtEditor.SetStatus(ActEdt, "Waiting for Excel Connection ... Connected.")
                                SupGenSystem.DoEvents()
                                For Each XlsPth As KeyValuePair(Of String, List(Of AppSupport.LinkDataType)) In LnkDic
                                    If XlsDrv.FileOpen(XlsPth.Key) Then
                                        ActEdt.EchoString("DS> Processing File (" & XlsPth.Key & ") ...", True)
                                        For Each LnkDat As AppSupport.LinkDataType In XlsPth.Value
                                            ' Check For Style File
                                            If IsValid(FindStyleByName(LnkDat.StyNam, "XSF")) Then
                                                StySet = SettingsRead(FindStyleByName(LnkDat.StyNam, "XSF"))
                                            Else
                                                ActEdt.EchoString("DS> Style File [" & LnkDat.StyNam & "] Not Found, Using Previous Settings.", True)
                                            End If
                                            If XlsDrv.ShowRange(LnkDat.LnkNam) Then
                                                AccRow = True
                                                Dim InsObj As BlockReference = LnkDat.InsOid.GetObject(OpenMode.ForWrite)

                                                Dim BlkOid As ObjectId = InsObj.BlockTableRecord
                                                Dim BlkRec As BlockTableRecord = BlkOid.GetObject(OpenMode.ForWrite)

                                                Dim RasLst As New List(Of ObjectId)

                                                ' Raster definitions referenced by the block are
                                                ' unloaded before the redraw, and their ids are
                                                ' collected for the checks that follow.
                                                If SupExtEditor.HasImages(ActEdt) Then
                                                    For Each DbjOid As ObjectId In BlkRec
                                                        Dim CurEnt As Entity = DbjOid.GetObject(OpenMode.ForRead)
                                                        If TypeOf (CurEnt) Is RasterImage Then
                                                            Dim CurImg As RasterImage = CType(CurEnt, RasterImage)
                                                            BlkOid = CurImg.ImageDefId
                                                            Dim RasDef As RasterImageDef = BlkOid.GetObject(OpenMode.ForWrite)
                                                            SupExtObjectId.CheckAdd(RasLst, CurImg.ImageDefId)
                                                            RasDef.Unload(True)
                                                        End If
                                                    Next
                                                End If
                                                ActEdt.EchoString("DS> Processing Range (" & LnkDat.LnkNam & ") ...", False)
                                                ' The link's scale factor is passed as a single. An
                                                ' empty file name skips drawing, so AccRow stays
                                                ' True.
                                                Dim TmpFil As String = XlsDrv.RangeToFile(CSng(LnkDat.SclFac))
                                                If IsValid(TmpFil) Then
                                                    If DrawToBlock(TmpFil, BlkRec.ObjectId) Then
                                                        AccRow = False
                                                    End If
                                                End If
                                                If AccRow = False Then
                                                    If RasLst.Count > 0 Then
                                                        For Each RasOid As ObjectId In RasLst
                                                            Dim RasDef As RasterImageDef = RasOid.GetObject(OpenMode.ForWrite)
                                                            With RasDef
                                                                Dim Flg As Boolean = False
                                                                ' After a successful redraw, a definition that is
                                                                ' still referenced is reloaded, and one that no
                                                                ' entity uses any more is erased.
                                                                If .GetEntityCount(Flg) > 0 Then
                                                                    RasDef.Load()
                                                                Else
                                                                    RasDef.Erase()
                                                                End If
                                                            End With
                                                        Next
                                                    End If
                                                    Dim InsDat(7) As Short, ValDat(7) As Object
                                                    If SupExtEntity.XdataGet(InsObj, "DSTP_XL2CAD", InsDat, ValDat) Then
                                                        ' Slot 5 is rewritten as a string value (type code
                                                        ' 1000) holding the workbook's last-write time. This
                                                        ' only happens after a successful redraw in this
                                                        ' mode.
                                                        InsDat(5) = 1000
                                                        ValDat(5) = System.IO.File.GetLastWriteTime(LnkDat.FilAct).ToString
                                                        SupExtEntity.XdataSet(InsObj, InsDat, ValDat)
                                                    End If
                                                    ActEdt.EchoString("DS> Processing Range (" & LnkDat.LnkNam & ") ... Done.", True)
                                                Else
                                                    ActEdt.EchoString("DS> Processing Range (" & LnkDat.LnkNam & ") ... Error!", True)
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            Else
                                SupExtEditor.SetStatus(ActEdt, "Waiting for Excel Connection ... Failed !!!")
                                SupGenSystem.DoEvents()
                            End If
                        End Using
                        ' The single commit covers every redraw, extended-data update and image
                        ' change in this pass.
                        ActTrn.Commit()
                    End Using
                    SupExtEditor.SetStatus(ActEdt, "")
                Case "Direct"
                    Using ActTrn As Transaction = ActDbs().TransactionManager.StartTransaction()
                        For Each InsOid As ObjectId In AppPrcLst
                            Dim InsDat(7) As Short, ValDat(7) As Object
                            Dim InsObj As BlockReference = InsOid.GetObject(OpenMode.ForWrite)
                            Dim BlkOid As ObjectId = InsObj.BlockTableRecord
                            Dim BlkRec As BlockTableRecord = BlkOid.GetObject(OpenMode.ForWrite)

                            If SupExtEntity.XdataGet(InsObj, "DSTP_XL2CAD", InsDat, ValDat) Then
                                ' Only links whose slot 3 holds "0" are redrawn; others are
                                ' reported as locked.
                                If ValDat(3) = "0" Then
                                    If FindStyleByName(ValDat(6), "XSF") <> "" Then
                                        StySet = SettingsRead(FindStyleByName(ValDat(6), "XSF"))
                                    Else
                                        ActEdt.EchoString("DS> Style File [" & ValDat(6) & "] Not Found, Using Previous Settings.", True)
                                    End If
                                    Dim AccRow As Boolean = True

                                    Dim LnkDat As AppSupport.LinkDataType = AppSupport.LinkDataEval(ValDat)
                                    ActEdt.EchoString("DS> Processing (" & LnkDat.LnkNam & ") of (" & LnkDat.FilAct & ") ...", False)
                                    ' Only .XLSX files are drawn in this mode; any other extension
                                    ' leaves AccRow True and produces the error message.
                                    If Path.GetExtension(LnkDat.FilAct).ToUpper = ".XLSX" Then
                                        Dim RngDat As ExcelXmlDriver.TableData = ExcelXmlDriver.GetRangeCells(LnkDat.FilAct, LnkDat.LnkNam, SupExtEditor.DwgPath(ActEdt))
                                        If RngDat.ValRes Then
                                            If DrawToBlock(RngDat, BlkRec.ObjectId) = True Then
                                                AccRow = False
                                            End If
                                        End If
                                    End If
                                    ' The timestamp is written after the attempt whether or not it
                                    ' succeeded, so a failed link is treated as current on the
                                    ' next update.
                                    InsDat(5) = 1000
                                    ValDat(5) = System.IO.File.GetLastWriteTime(LnkDat.FilAct).ToString
                                    SupExtEntity.XdataSet(InsObj, InsDat, ValDat)
                                    If AccRow = False Then
                                        ActEdt.EchoString("DS> Processing (" & ValDat(4) & ") of (" & ValDat(2) & ") ... Done.", True)
                                    Else
                                        ActEdt.EchoString("DS> Processing (" & ValDat(4) & ") of (" & ValDat(2) & ") ... Error!", True)
                                    End If
                                Else
                                    ' Locked
                                    ActEdt.EchoString(vbLf & "DS> Object (" & ValDat(4) & ") Locked !!!", True)
                                End If
                            End If
                            ' These objects are disposed at the end of each iteration, after the
                            ' extended data has been written.
                            InsObj.Dispose()
                            BlkRec.Dispose()
                        Next
                        ActTrn.Commit()
                    End Using
            End Select
            ' Elapsed time is measured from ObjTim, which is set before the mode branch.
            ActEdt.EchoString("DS> XL2CAD Update Complete ... " & Now.Subtract(ObjTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        End If
    End Sub
    ''' <summary>
    ''' Selects XL2CAD block references, either by user pick or by selecting all when PrcAll is
    ''' True. It keeps the unlocked links whose workbook exists and is new enough, fills AppPrcLst,
    ''' and then calls UpdateCollection.
    ''' </summary>
    Public Sub UpdateDrawing(ByVal PrcAll As Boolean)
        Dim TypVal As New List(Of TypedValue)
        ' Filter on DXF code 0 (entity type INSERT) and code 1001 (extended data application
        ' name), so only linked block references can be selected.
        TypVal.Add(New TypedValue(0, "INSERT"))
        TypVal.Add(New TypedValue(1001, "DSTP_XL2CAD"))

        Dim SelFlt As New SelectionFilter(TypVal.ToArray)
        Dim InpRes As PromptSelectionResult = Nothing
        If Not PrcAll Then
            ' Update Only Selected Objects
            InpRes = ActEdt.GetSelection(SelFlt)
        Else
            ' Update All XL2CAD Objects
            InpRes = ActEdt.SelectAll(SelFlt)
        End If
        ' A cancelled or empty selection leaves Value as Nothing, and nothing is processed.
        If Not InpRes.Value Is Nothing Then
            If InpRes.Value.GetObjectIds.Length > 0 Then
                AppPrcLst.Clear()
                Dim InsDat(7) As Short, ValDat(7) As Object
                Dim TmpLst As New List(Of ObjectId)(InpRes.Value.GetObjectIds)
                ' DtaTim is a threshold in minutes taken from the registry, 0 when unset. A value
                ' of -1 processes every existing link regardless of its time.
                Dim DtaTim As Long = RegGetValue("XL2CAD", "Defaults", "DelTim", 0)   ' Default Is 0
                Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                    For Each ThsOid As ObjectId In TmpLst
                        Dim CurBlk As BlockReference = ThsOid.GetObject(OpenMode.ForWrite)
                        If SupExtEntity.XdataGet(CurBlk, "DSTP_XL2CAD", InsDat, ValDat) Then
                            Dim LnkDat As AppSupport.LinkDataType = AppSupport.LinkDataEval(ValDat)
                            ' Only links whose LnkOpt is "0" are considered; others are passed
                            ' over without a message.
                            If LnkDat.LnkOpt = "0" Then
                                ' Valid File Check Here
                                If File.Exists(LnkDat.FilAct) Then
                                    If DtaTim = -1 Then
                                        ' Delta = -1 : Always Process
                                        AppPrcLst.Add(ThsOid)
                                    Else
                                        Dim RefTim As Date
                                        Try
                                            RefTim = File.GetLastWriteTime(LnkDat.FilAct)
                                            ' DateDiff("n") counts minute boundaries crossed. With
                                            ' DtaTim 0, a file written one minute after OrgDat
                                            ' gives 1 and is processed, while one written within
                                            ' the same minute gives 0 and is skipped.
                                            If (DateDiff("n", LnkDat.OrgDat, RefTim) > DtaTim) = True Then
                                                AppPrcLst.Add(ThsOid)
                                            Else
                                                ActEdt.EchoString("DS> Link [" & LnkDat.LnkNam & "] Appears Unchanged, Skipped.", True)
                                            End If
                                        Catch ex As Exception
                                            ActEdt.EchoString("DS> *** System Settings Date Format (MM/DD -vs- DD/MM) Error ***", True)
                                        End Try
                                    End If
                                Else
                                    ActEdt.EchoString("DS> File [" & ValDat(2) & "] Not Found !!!", True)
                                End If
                            End If
                        End If
                    Next
                    ' The transaction only reads and checks links; it is committed before
                    ' UpdateCollection opens its own transaction.
                    ActTrn.Commit()
                End Using
                ' Update The List
                UpdateCollection()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Converts a stored colour value. 0 gives ACI 7, -257 gives ACI 0, -256 gives ACI 256, and
    ''' -255 to -1 give the matching ACI number, for example -3 gives ACI 3. Any other value is
    ''' treated as RGB with red in the low byte.
    ''' </summary>
    Private Function Value2Color(ByVal ColNum As Long) As Color
        Value2Color = New Color
        If ColNum = 0 Then
            Value2Color = Color.FromColorIndex(ColorMethod.ByAci, 7)
        ElseIf ColNum = -257 Then
            Value2Color = Color.FromColorIndex(ColorMethod.ByAci, 0)
        ElseIf ColNum = -256 Then
            Value2Color = Color.FromColorIndex(ColorMethod.ByAci, 256)
        ElseIf ColNum > -256 And ColNum < 0 Then
            Value2Color = Color.FromColorIndex(ColorMethod.ByAci, Math.Abs(ColNum))
        Else
            ColNum = Math.Abs(ColNum)
            ' Example: 65280 gives Red 0 (65280 mod 256); after dividing by 256 it is 255, so Grn
            ' is 255, and the next step gives Blu 0. Values below -257 are made positive first.
            Dim Red As Byte = ColNum Mod 256
            ColNum = ColNum \ 256
            Dim Grn As Byte = ColNum Mod 256
            ColNum = ColNum \ 256
            Dim Blu As Byte = ColNum Mod 256
            Value2Color = Color.FromRgb(Red, Grn, Blu)
        End If
    End Function
End Module
