' Reads a range of an Excel workbook into a TableData record. GetRangeCells first walks the range
' through ClosedXML and collects the visible row heights, the scaled column widths, and each
' cell's text, alignment, font, fill and borders. It also records the running offset of every
' visible row and column. It then reopens the same file as a zip package and follows the
' relationship parts from the sheet to its drawing. Pictures, shapes and connectors from that
' drawing become image files, ImageData, TextData and comma-separated vector strings, placed using
' those offsets. ExportTable writes a DataTable to a new workbook, and RangeString builds a
' "Sheet!A1:B2" address that GetRangeCells accepts.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Xml

Imports Ionic.Zip

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports ClosedXML
Imports ClosedXML.Excel

Imports Path = System.IO.Path

Module ExcelXmlDriver

    ''' <summary>
    ''' Factor applied to every worksheet column width before it is stored in ColWid and added to
    ''' the running column offset. A width of 10 is stored as 55.25.
    ''' </summary>
    Private Const WidFac As Single = 5.525
    ''' <summary>
    ''' Shared by every XML read. LoadXmlFile replaces its content on each call, so any node list
    ''' taken from it must be fully walked before the next part is loaded.
    ''' </summary>
    Private XmlDoc As New XmlDocument

    ''' <summary>
    ''' One drawn edge of a cell, as built by Borders. A cell with no edges yields no Border values
    ''' at all.
    ''' </summary>
    Public Structure Border
        ''' <summary>
        ''' Side of the cell: "T", "B", "L" or "R". The merge logic uses this as the key that keeps
        ''' one border per side.
        ''' </summary>
        Public BrdTyp As String
        ''' <summary>
        ''' Color from ColorRGB. A value of 0 covers black, white and any color that could not be
        ''' resolved.
        ''' </summary>
        Public BrdCol As Long

        Public BrdSty As String
        ''' <summary>
        ''' Line weight from BorderWeight: 1 for thin or hair, 2 for medium, 3 for thick, 0 for any
        ''' other style.
        ''' </summary>
        Public BrdWgt As Byte
    End Structure

    ''' <summary>
    ''' One output cell. A merged region becomes a single CellData placed at its first visible
    ''' member, with its spans taken from the merged range.
    ''' </summary>
    Public Structure CellData
        ''' <summary>
        ''' One-based position counted over visible cells only. Columns already consumed by a merge
        ''' still advance it, so a cell keeps its column position after a merged block.
        ''' </summary>
        Public ColPos As Integer
        ''' <summary>
        ''' Number of columns in the merged range, or 1 for an unmerged cell. It counts hidden
        ''' columns inside the merge too, because it comes straight from the range's ColumnCount.
        ''' </summary>
        Public ColSpn As Integer
        Public RowPos As Integer
        Public RowSpn As Integer

        Public FntNam As String
        Public FntSiz As Double
        Public FntCol As Long
        Public FntBld As Boolean
        Public FntIta As Boolean

        ''' <summary>
        ''' AttachmentPoint value chosen by Alignment from the cell's vertical and horizontal
        ''' alignment.
        ''' </summary>
        Public TxtAli As Integer
        ''' <summary>
        ''' Display text produced by Formatted. For numbers, this applies the built-in number format
        ''' of the cell.
        ''' </summary>
        Public TxtStr As String
        Public TxtWrp As Boolean
        ''' <summary>
        ''' Name of the fill pattern enum value, kept as text.
        ''' </summary>
        Public FilPat As String
        Public FilCol As Long

        ''' <summary>
        ''' Borders of the cell. For a merge, this also holds borders gathered from the other member
        ''' cells. It is Nothing when no member has a border.
        ''' </summary>
        Public BrdCol As List(Of Border)
    End Structure

    ''' <summary>
    ''' Everything GetRangeCells extracts from one range. Cell data and graphics share one
    ''' coordinate frame in points, with the origin at the range's top-left corner and Y negated
    ''' downward.
    ''' </summary>
    Public Structure TableData
        Public ShtNam As String

        ''' <summary>
        ''' Heights of the visible rows in range order, as reported by the worksheet row.
        ''' </summary>
        Public RowHgt As List(Of Double)
        ''' <summary>
        ''' Widths of the visible columns in range order, each multiplied by WidFac.
        ''' </summary>
        Public ColWid As List(Of Double)
        Public CelLst As List(Of CellData)

        Public ImgLst As List(Of ImageData)
        Public TxtLst As List(Of TextData)
        ''' <summary>
        ''' Strings whose first field is a two-letter code (PL, DO, SO, TL or LL), followed by a
        ''' color and coordinates rounded to two decimals.
        ''' </summary>
        Public VecLst As List(Of String)
        ''' <summary>
        ''' True only when the range address resolved and the cell pass finished. The drawing pass
        ''' runs only when it is True.
        ''' </summary>
        Public ValRes As Boolean
    End Structure

    ''' <summary>
    ''' A picture saved to disk. The insertion point is its lower-left corner in the shared frame.
    ''' </summary>
    Public Structure ImageData
        Public FilNam As String
        Public InsHor As Double
        Public InsVer As Double
        Public HgtVal As Double
        Public WidVal As Double
    End Structure

    ''' <summary>
    ''' Text taken from a non-preset shape or connector. The insertion point is the anchor's
    ''' from-corner, and the height is always the fixed TxtHgt of 1.
    ''' </summary>
    Public Structure TextData
        Public TxtStr As String
        Public InsHor As Double
        Public InsVer As Double
        Public HgtVal As Double
        Public WidVal As Double
    End Structure

    ''' <summary>
    ''' Accepts either a sheet-qualified address such as "Sheet1!A1:F20" or a workbook-level named
    ''' range. Any other string leaves ValRes False and returns empty lists. ImgPth is joined to
    ''' image names by plain concatenation, so it needs its trailing separator. The first pass fills
    ''' the cell data and the position maps. The second pass uses those maps to place graphics, so
    ''' both passes must run in this order.
    ''' </summary>
    Public Function GetRangeCells(FilNam As String, RngAre As String, ImgPth As String) As TableData
        Dim TblDat As New TableData
        TblDat.CelLst = New List(Of CellData)
        TblDat.ColWid = New List(Of Double)
        TblDat.RowHgt = New List(Of Double)

        TblDat.ImgLst = New List(Of ImageData)
        TblDat.TxtLst = New List(Of TextData)
        TblDat.VecLst = New List(Of String)

        ' Addresses of cells already emitted or swallowed by a merge. Later cells found here are
        ' skipped, but their column still counts.
        Dim ProFlg As New List(Of String)
        ' Maps a worksheet row number to the total height of the visible rows above it in the
        ' range. For rows 3 to 5 with heights 15, 20 and 15 and row 4 hidden, it holds {3: 0, 5:
        ' 15}. Hidden rows get no key, so drawings anchored on them are dropped.
        Dim RowPos As New Dictionary(Of Integer, Single)
        ' Same as RowPos for columns, but summed from widths already scaled by WidFac.
        Dim ColPos As New Dictionary(Of Integer, Single)

        Using CurWrk As New XLWorkbook(FilNam)
            Dim WrkNam As String = ""
            Dim CurRng As IXLRange = Nothing
            Dim CurSht As IXLWorksheet = Nothing

            ' Text before the "!" is taken as the sheet name. RangeFromFullAddress then resolves
            ' the whole address against that sheet.
            If RngAre.Contains("!") Then
                WrkNam = RngAre.Substring(0, RngAre.IndexOf("!"))
                CurSht = CurWrk.Worksheets.Worksheet(WrkNam)
                CurRng = CurWrk.RangeFromFullAddress(RngAre, CurSht)
            ElseIf CurWrk.NamedRanges.Contains(RngAre) Then
                CurRng = CurWrk.Range(RngAre)
                CurSht = CurRng.Worksheet
                WrkNam = CurSht.Name
            End If

            If IsNothing(CurRng) = False Then
                Dim RowRef As Single
                ' Hidden rows add neither a height nor an offset, which closes the gap they leave
                ' in the drawing.
                For Each CurRow As IXLRangeRow In CurRng.Rows
                    If CurRow.WorksheetRow.IsHidden = False Then
                        TblDat.RowHgt.Add(CurRow.WorksheetRow.Height)
                        RowPos.Add(CurRow.RowNumber, RowRef)
                        RowRef += CurRow.WorksheetRow.Height
                    End If
                Next
                Dim ColRef As Single
                For Each CurCol As IXLRangeColumn In CurRng.Columns
                    If CurCol.WorksheetColumn.IsHidden = False Then
                        ' The same scaled width is both stored and added to ColRef, so ColWid and
                        ' ColPos stay consistent.
                        TblDat.ColWid.Add(CurCol.WorksheetColumn.Width * WidFac)
                        ColPos.Add(CurCol.ColumnNumber, ColRef)
                        ColRef += CurCol.WorksheetColumn.Width * WidFac
                    End If
                Next

                ' RowCnt counts visible rows only, so the first visible row of the range is row 1
                ' whatever its worksheet number.
                Dim RowCnt As Integer = 1
                TblDat.ShtNam = CurSht.Name

                ' The progress total is the full row count including hidden rows. ProgressBump
                ' below runs once per row either way, so the bar still reaches its end.
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Cell Extraction:", CurRng.Rows.Count)
                For Each CurRow As IXLRangeRow In CurRng.Rows
                    If CurRow.WorksheetRow.IsHidden = False Then
                        Dim ColCnt As Integer = 1
                        For Each CurCel As IXLCell In CurRow.Cells
                            Dim CelAdr As String = Address(CurCel)
                            ' In a row where A1:B1 is merged and C1 follows, A1 is emitted with
                            ' ColPos 1 and ColSpn 2. B1 is found here and only moves ColCnt to 3,
                            ' so C1 gets ColPos 3.
                            If ProFlg.Contains(CelAdr) = False Then
                                ' Skip if column is hidden
                                If CurCel.WorksheetColumn.IsHidden = False Then
                                    Dim CelDat As New CellData

                                    ' RowPos and ColPos of the output are these one-based visible
                                    ' counters, not worksheet numbers.
                                    CelDat.RowPos = RowCnt
                                    CelDat.ColPos = ColCnt

                                    CelDat.TxtAli = Alignment(CurCel)
                                    CelDat.TxtStr = Formatted(CurCel)
                                    CelDat.TxtWrp = CurCel.Style.Alignment.WrapText

                                    ' Taken from the top-left cell first. For a merge, the loop
                                    ' below adds sides that this cell lacks.
                                    CelDat.BrdCol = Borders(CurCel)

                                    If CurCel.IsMerged Then
                                        ' Finds the merged range holding this address, so the
                                        ' emitted cell spans the whole block.
                                        Dim MrgRng As IXLRange = CurSht.MergedRanges.First(Function(x) x.Contains(CelAdr))

                                        CelDat.RowSpn = MrgRng.RowCount
                                        CelDat.ColSpn = MrgRng.ColumnCount
                                        ' Every member is flagged, including the current cell, so
                                        ' rows below a vertical merge skip their members instead
                                        ' of emitting them again.
                                        For Each MrgCel As IXLCell In MrgRng.Cells
                                            ProFlg.Add(Address(MrgCel))

                                            Dim BrdLst As List(Of Border) = Borders(MrgCel)
                                            If IsNothing(BrdLst) = False Then
                                                If IsNothing(CelDat.BrdCol) Then CelDat.BrdCol = New List(Of Border)
                                                For Each CurBrd As Border In BrdLst
                                                    ' Borders from other member cells are added to a
                                                    ' list created on first need, because Borders
                                                    ' returns Nothing for a cell with no borders. For
                                                    ' each side, the first border found wins.
                                                    If IsNothing(CelDat.BrdCol) = False Then
                                                        Dim DupFlg As Boolean = False
                                                        For Each DupBrd In CelDat.BrdCol
                                                            If DupBrd.BrdTyp = CurBrd.BrdTyp Then
                                                                DupFlg = True
                                                            End If
                                                        Next
                                                        If DupFlg = False Then
                                                            CelDat.BrdCol.Add(CurBrd)
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        Next
                                    Else
                                        ' An unmerged cell spans one row and one column and is
                                        ' flagged only by its own address.
                                        CelDat.RowSpn = 1
                                        CelDat.ColSpn = 1

                                        ProFlg.Add(CelAdr)
                                    End If

                                    CelDat.FilPat = CurCel.Style.Fill.PatternType.ToString
                                    ' The workbook is passed here, which lets theme colors
                                    ' resolve. Border colors are read without it, so a
                                    ' theme-colored border comes out as 0.
                                    CelDat.FilCol = ColorRGB(CurCel.Style.Fill.BackgroundColor, CurWrk)
                                    CelDat.FntNam = CurCel.Style.Font.FontName
                                    CelDat.FntSiz = CurCel.Style.Font.FontSize
                                    CelDat.FntCol = ColorRGB(CurCel.Style.Font.FontColor, CurWrk)

                                    CelDat.FntBld = CurCel.Style.Font.Bold
                                    CelDat.FntIta = CurCel.Style.Font.Italic

                                    TblDat.CelLst.Add(CelDat)
                                    ' Counts only emitted visible cells. The Else branch below
                                    ' counts cells already consumed by a merge.
                                    ColCnt += 1
                                End If

                            Else
                                ColCnt += 1
                            End If
                        Next

                        RowCnt += 1
                    End If
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                ' Set only when a range was found, so a bad address skips the drawing pass
                ' entirely.
                TblDat.ValRes = True
            End If
        End Using

        ' Second pass over the same file as an OOXML zip package, to reach drawings that the cell
        ' pass does not read.
        If TblDat.ValRes Then
            Dim CurIdx As String = ""
            Dim RetVal As String = ""

            Using Zip As ZipFile = ZipFile.Read(FilNam)
                Dim RelDat As New Dictionary(Of String, String)

                ' Relationship Id to target path for the workbook. Ids and targets are uppercased
                ' so the lookups below do not depend on case.
                LoadXmlFile(Zip, "xl/_rels/workbook.xml.rels")
                Dim Elems As XmlNodeList = XmlDoc.DocumentElement.GetElementsByTagName("Relationship")
                For Each curNod As XmlNode In Elems
                    ' Duplicate Ids would throw on Add, so the relationship part is expected to
                    ' hold unique Ids.
                    CurIdx = curNod.Attributes.Item("Id").InnerText.ToUpper
                    RetVal = curNod.Attributes.Item("Target").InnerText.ToUpper

                    RelDat.Add(CurIdx, RetVal)
                Next

                LoadXmlFile(Zip, "xl/workbook.xml")

                Dim ShtDat As New Dictionary(Of String, String)
                ' Builds a map from uppercased sheet name to uppercased relationship id. The r:id
                ' attribute is matched by its prefixed name.
                Elems = XmlDoc.DocumentElement.GetElementsByTagName("sheet")
                For Each curNod As XmlNode In Elems
                    For Each CurAtr As XmlAttribute In curNod.Attributes
                        Select Case CurAtr.Name
                            Case "name"
                                CurIdx = CurAtr.InnerText.ToUpper
                            Case "r:id"
                                RetVal = CurAtr.InnerText.ToUpper
                        End Select
                    Next

                    ' Each sheet element adds one entry. A repeated sheet name would make Add
                    ' throw.
                    ShtDat.Add(CurIdx, RetVal)
                Next

                Dim DrwDat As New Dictionary(Of String, String)

                ' The lookup chain is sheet name, then r:id, then relationship target. The sheet's
                ' own relationship part then names its drawing file. All keys were uppercased,
                ' which makes the sheet-name lookup case-insensitive.
                Dim ShtVal As String = Path.GetFileName(RelDat(ShtDat(TblDat.ShtNam.ToUpper)))
                ' For a sheet whose workbook target ends in "SHEET1.XML", the part looked up is
                ' "xl/worksheets/_rels/SHEET1.XML.rels".
                Dim ShtRel As String = "xl/worksheets/_rels/" & ShtVal & ".rels"

                Dim DrwFil As String = ""
                ' A sheet with no relationship part leaves DrwFil empty, so the check below fails
                ' and no graphics are read.
                If Zip.ContainsEntry(ShtRel) Then
                    LoadXmlFile(Zip, ShtRel)
                    Elems = XmlDoc.DocumentElement.GetElementsByTagName("Relationship")
                    For Each curNod As XmlNode In Elems
                        ' Only relationships whose Type ends in "/drawing" count. If several
                        ' match, the last one wins.
                        If curNod.Attributes.Item("Type").InnerText.EndsWith("/drawing") Then
                            DrwFil = "xl/drawings/" & Path.GetFileName(curNod.Attributes.Item("Target").InnerText)
                        End If
                    Next
                End If
                If Zip.ContainsEntry(DrwFil) Then
                    Dim RelFil As String = ""

                    For Each CurEnt As ZipEntry In Zip.Entries
                        ' The drawing's own relationship part is matched ignoring case, and its
                        ' stored name is kept for the load.
                        If String.Equals(CurEnt.FileName, "xl/drawings/_rels/" & Path.GetFileName(DrwFil) & ".rels", StringComparison.OrdinalIgnoreCase) Then
                            RelFil = CurEnt.FileName
                            Exit For
                        End If
                    Next

                    If SupExtStrings.IsValid(RelFil) Then
                        LoadXmlFile(Zip, RelFil)

                        Elems = XmlDoc.DocumentElement.GetElementsByTagName("Relationship")
                        For Each curNod As XmlNode In Elems
                            ' These Ids are kept in their original case because the r:embed values
                            ' of pictures are looked up against them exactly.
                            CurIdx = curNod.Attributes.Item("Id").InnerText
                            RetVal = curNod.Attributes.Item("Target").InnerText

                            DrwDat.Add(CurIdx, RetVal)
                        Next
                    End If

                    ' Loading the drawing replaces the relationship XML, which is no longer needed
                    ' since DrwDat holds its content.
                    LoadXmlFile(Zip, DrwFil)

                    ' Preset geometry names, in uppercase, that are turned into outline shapes.
                    ' Any other shape is treated as a line or text box.
                    Dim VecNams As New List(Of String)(
                    {"DIAMOND", "ELLIPSE",
                    "RTTRIANGLE", "TRIANGLE"})

                    ' Only two-cell anchors are read. Graphics anchored in other ways are not
                    ' collected.
                    Dim AncLst As XmlNodeList = XmlDoc.DocumentElement.GetElementsByTagName("xdr:twoCellAnchor")

                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Graphic Extraction:", AncLst.Count)
                    For Each curAnc As XmlNode In AncLst
                        ' Set only by a horizontal flip of this anchor's shape. It chooses which
                        ' right-triangle corners are used.
                        Dim FlpFlg As Boolean = False

                        Dim FroCol As Integer
                        Dim FroRow As Integer
                        Dim FroCofs As Integer
                        Dim FroRofs As Integer

                        Dim ToxCol As Integer
                        Dim ToxRow As Integer
                        Dim ToxCofs As Integer
                        Dim ToxRofs As Integer

                        ' The from and to children come before the graphic in an anchor, so their
                        ' offsets are ready when a picture or shape is handled. A Continue For
                        ' here moves on to the anchor's next child.
                        For idx As Integer = 0 To curAnc.ChildNodes.Count - 1
                            Dim CurNod As XmlNode = curAnc.ChildNodes(idx)
                            Select Case CurNod.Name
                                ' Anchor rows and columns are zero-based, hence the +1 to match
                                ' the worksheet numbers used as keys in RowPos and ColPos.
                                Case "xdr:from"
                                    FroCol = SupExtStrings.ToInteger(CurNod.Item("xdr:col").InnerText)
                                    FroRow = SupExtStrings.ToInteger(CurNod.Item("xdr:row").InnerText)

                                    If RowPos.ContainsKey(FroRow + 1) = False OrElse ColPos.ContainsKey(FroCol + 1) = False Then Continue For

                                    FroCofs = SupExtStrings.ToInteger(CurNod.Item("xdr:colOff").InnerText)
                                    FroRofs = SupExtStrings.ToInteger(CurNod.Item("xdr:rowOff").InnerText)
                                    ' Offsets are in EMU, at 12700 per point, so the cell's point
                                    ' offset is converted to EMU before adding. A colOff of 25400
                                    ' in a column starting at 55.25 points gives 727075 EMU, which
                                    ' is 57.25 points.
                                    FroCofs += (ColPos(FroCol + 1) * 12700)
                                    FroRofs += (RowPos(FroRow + 1) * 12700)
                                Case "xdr:to"
                                    ToxCol = SupExtStrings.ToInteger(CurNod.Item("xdr:col").InnerText)
                                    ToxRow = SupExtStrings.ToInteger(CurNod.Item("xdr:row").InnerText)

                                    If RowPos.ContainsKey(ToxRow + 1) = False OrElse ColPos.ContainsKey(ToxCol + 1) = False Then Continue For

                                    ToxCofs = SupExtStrings.ToInteger(CurNod.Item("xdr:colOff").InnerText)
                                    ToxRofs = SupExtStrings.ToInteger(CurNod.Item("xdr:rowOff").InnerText)
                                    ToxCofs += (ColPos(ToxCol + 1) * 12700)
                                    ToxRofs += (RowPos(ToxRow + 1) * 12700)
                                Case "xdr:pic"
                                    ' Both corners must fall on visible rows and columns inside
                                    ' the range. Otherwise the picture is skipped.
                                    If RowPos.ContainsKey(FroRow + 1) = False OrElse ColPos.ContainsKey(FroCol + 1) = False OrElse RowPos.ContainsKey(ToxRow + 1) = False OrElse ColPos.ContainsKey(ToxCol + 1) = False Then Continue For

                                    ' The picture's name becomes the image file name. Its r:embed
                                    ' id points to the media part through DrwDat.
                                    Dim GrfNam As String = CurNod.Item("xdr:nvPicPr").Item("xdr:cNvPr").Attributes("name").InnerText
                                    Dim EmbVal As String = CurNod.Item("xdr:blipFill").Item("a:blip").Attributes("r:embed").InnerText

                                    ' A target such as "../media/image1.png" becomes the entry
                                    ' "/xl/media/image1.png".
                                    Dim ZpnEnt As ZipEntry = Zip("/xl/" & DrwDat(EmbVal).Replace("../", ""))

                                    ' Characters not allowed in file names are replaced, and the
                                    ' extension of the packaged media is kept. For example,
                                    ' "Picture 1" with a PNG source becomes "Picture 1.png" under
                                    ' ImgPth.
                                    Dim ImgFil As String = ImgPth & FileNamePart(GrfNam) & Path.GetExtension(ZpnEnt.FileName)
                                    Dim ImgDat As Stream = New MemoryStream
                                    ZpnEnt.Extract(ImgDat)
                                    ' The stream is rewound after extraction so the Bitmap reads
                                    ' from its start.
                                    ImgDat.Seek(0, SeekOrigin.Begin)
                                    Dim ImgBmp As New Bitmap(ImgDat)
                                    ' A failed save skips this picture unless the file already
                                    ' exists, as an earlier copy may be locked and is then used.
                                    Try
                                        ImgBmp.Save(ImgFil)
                                    Catch ex As System.Exception
                                        If Not File.Exists(ImgFil) Then Continue For
                                    Finally
                                        ImgBmp.Dispose()
                                        ImgDat.Dispose()
                                    End Try

                                    Dim CurImg As New ImageData
                                    CurImg.FilNam = ImgFil
                                    ' Offsets are converted back to points and Y is negated. A
                                    ' picture whose top is 30 points down and which is 20 points
                                    ' tall gets InsVer -30, and then -50 after the height is
                                    ' subtracted below, which puts the insertion at its lower-left
                                    ' corner.
                                    CurImg.InsHor = (0 + ((FroCofs) / 12700))
                                    CurImg.InsVer = (0 - ((FroRofs) / 12700))
                                    CurImg.HgtVal = (ToxRofs - FroRofs) / 12700
                                    CurImg.WidVal = (ToxCofs - FroCofs) / 12700
                                    CurImg.InsVer -= CurImg.HgtVal

                                    TblDat.ImgLst.Add(CurImg)
                                ' Shapes and connectors share this path. Preset outlines in
                                ' VecNams become vector strings, and everything else becomes a
                                ' line, possibly with end symbols, or a text block.
                                Case "xdr:sp", "xdr:cxnSp"
                                    If RowPos.ContainsKey(FroRow + 1) = False OrElse ColPos.ContainsKey(FroCol + 1) = False OrElse RowPos.ContainsKey(ToxRow + 1) = False OrElse ColPos.ContainsKey(ToxCol + 1) = False Then Continue For

                                    Dim VecNam As String = ""
                                    Dim VecTyp As String = ""
                                    ' Stays "0" for preset shapes, because solidFill is read only
                                    ' in the line branch below.
                                    Dim VecCol As String = "0"

                                    Dim HedTyp As String = ""
                                    Dim HedLen As String = ""
                                    Dim HedWid As String = ""

                                    Dim TalTyp As String = ""
                                    Dim TalLen As String = ""
                                    Dim TalWid As String = ""

                                    Dim VecTxt As String = ""
                                    ' Fixed text height. It also sets how far a line end is pulled
                                    ' back for an arrow symbol (1.5 units).
                                    Dim TxtHgt As Double = 1

                                    Dim TxtLst As New List(Of String)

                                    Dim SpnPrp As XmlNode = CurNod.Item("xdr:spPr")
                                    Dim XfrPrp As XmlNode = SpnPrp.Item("a:xfrm")
                                    ' Flip attributes pass the from and to offsets to SwapWith
                                    ' before the points are built. A horizontal flip also sets
                                    ' FlpFlg.
                                    If XfrPrp.Attributes.Count > 0 Then
                                        For Each curAtr As XmlAttribute In XfrPrp.Attributes
                                            If curAtr.Name = "flipV" And curAtr.InnerText = "1" Then
                                                SupGenShared.SwapWith(FroRofs, ToxRofs)
                                            ElseIf curAtr.Name = "flipH" And curAtr.InnerText = "1" Then
                                                SupGenShared.SwapWith(FroCofs, ToxCofs)
                                                FlpFlg = True
                                            End If
                                        Next
                                    End If

                                    ' The "w" attribute is the line width in EMU. It is kept as
                                    ' text and divided by 12700 where it is written out.
                                    Dim LinPrp As XmlNode = SpnPrp.Item("a:ln")
                                    If LinPrp IsNot Nothing AndAlso LinPrp.Attributes.Count > 0 Then
                                        For Each curAtr As XmlAttribute In LinPrp.Attributes
                                            Select Case curAtr.Name
                                                Case "w"
                                                    VecTyp = curAtr.InnerText
                                            End Select
                                        Next
                                    End If

                                    ' Both points are in points, with Y negated like the picture
                                    ' coordinates.
                                    Dim FroPnt As New Autodesk.AutoCAD.Geometry.Point3d((0 + ((FroCofs) / 12700)), (0 - ((FroRofs) / 12700)), 0.0)
                                    Dim ToxPnt As New Autodesk.AutoCAD.Geometry.Point3d((0 + ((ToxCofs) / 12700)), (0 - ((ToxRofs) / 12700)), 0.0)

                                    Dim PrgXml As XmlNode = SpnPrp.Item("a:prstGeom")
                                    If PrgXml IsNot Nothing Then
                                        VecNam = PrgXml.Attributes("prst").InnerText
                                    End If

                                    ' Each a:p paragraph adds its full inner text to TxtLst. The
                                    ' text of the first run of the first paragraph is also kept as
                                    ' VecTxt for labels on preset shapes.
                                    Dim TxtXml As XmlNode = CurNod.Item("xdr:txBody")
                                    If TxtXml IsNot Nothing Then
                                        Dim TxtItm As XmlNode = TxtXml.Item("a:p")
                                        For Each curItm As XmlNode In TxtXml.ChildNodes
                                            Select Case curItm.Name
                                                Case "a:bodyPr"
                                                Case "a:r"
                                                Case "a:p"
                                                    For Each childItm As XmlNode In curItm.ChildNodes
                                                    Next
                                                    TxtLst.Add(curItm.InnerText)
                                            End Select
                                        Next
                                        If TxtItm.Item("a:r") IsNot Nothing Then
                                            VecTxt = TxtItm.Item("a:r").Item("a:t").InnerText
                                        End If
                                    End If

                                    ' Only names listed in VecNams reach here, compared in
                                    ' uppercase. The extents give a box from the two anchor
                                    ' points, whatever their order.
                                    If SupExtStrings.IsValid(VecNam) And VecNams.Contains(VecNam.ToUpper) Then
                                        Dim VecExt As New Extents3d
                                        VecExt.AddPoint(FroPnt)
                                        VecExt.AddPoint(ToxPnt)

                                        Select Case VecNam.ToUpper
                                            Case "DIAMOND"
                                                ' Written as code, color, width in points, the
                                                ' literal "T", then the four side midpoints of the
                                                ' box: top, right, bottom and left.
                                                Dim VecSub As String = "PL," & VecCol & ","
                                                VecSub &= SupExtStrings.ToInteger(VecTyp) / 12700 & ",T,"
                                                VecSub &= SupExtPoint3d.ToStringXY(New Point3d(VecExt.Center.X, VecExt.MaxPoint.Y, 0.0), "0.00") & ","
                                                VecSub &= SupExtPoint3d.ToStringXY(New Point3d(VecExt.MaxPoint.X, VecExt.Center.Y, 0.0), "0.00") & ","
                                                VecSub &= SupExtPoint3d.ToStringXY(New Point3d(VecExt.Center.X, VecExt.MinPoint.Y, 0.0), "0.00") & ","
                                                VecSub &= SupExtPoint3d.ToStringXY(New Point3d(VecExt.MinPoint.X, VecExt.Center.Y, 0.0), "0.00")

                                                TblDat.VecLst.Add(VecSub)
                                            Case "ELLIPSE"
                                                ' A string is emitted only when
                                                ' SupGenDouble.Variance of height and width is under
                                                ' 50. It holds the center and two fixed values.
                                                If SupGenDouble.Variance(VecExt.Height, VecExt.Width) < 50 Then
                                                    Dim VecSub As String = "DO," & VecCol & ","
                                                    VecSub &= SupExtPoint3d.ToStringXY(VecExt.Center, "0.00") & ","
                                                    VecSub &= "0.0,5.0"

                                                    TblDat.VecLst.Add(VecSub)
                                                End If
                                            ' Written as three corners of the box. The second
                                            ' corner is upper-right normally, or upper-left when
                                            ' the shape was flipped horizontally.
                                            Case "RTTRIANGLE"
                                                Dim VecSub As String = "SO," & VecCol & ","

                                                If FlpFlg = False Then
                                                    VecSub &= SupExtPoint3d.ToStringXY(VecExt.LowerLeft, "0.00") & ","
                                                    VecSub &= SupExtPoint3d.ToStringXY(VecExt.UpperRight, "0.00") & ","
                                                    VecSub &= SupExtPoint3d.ToStringXY(VecExt.LowerRight, "0.00") & ","
                                                Else
                                                    VecSub &= SupExtPoint3d.ToStringXY(VecExt.LowerLeft, "0.00") & ","
                                                    VecSub &= SupExtPoint3d.ToStringXY(VecExt.UpperLeft, "0.00") & ","
                                                    VecSub &= SupExtPoint3d.ToStringXY(VecExt.LowerRight, "0.00") & ","
                                                End If

                                                TblDat.VecLst.Add(VecSub)
                                            Case "TRIANGLE"
                                                ' Written as the top-center apex, then the
                                                ' lower-right and lower-left corners of the box.
                                                Dim VecSub As String = "PL," & VecCol & ","
                                                VecSub &= SupExtStrings.ToInteger(VecTyp) / 12700 & ",T,"
                                                VecSub &= SupExtPoint3d.ToStringXY(New Point3d(VecExt.Center.X, VecExt.MaxPoint.Y, 0.0), "0.00") & ","
                                                VecSub &= SupExtPoint3d.ToStringXY(New Point3d(VecExt.MaxPoint.X, VecExt.MinPoint.Y, 0.0), "0.00") & ","
                                                VecSub &= SupExtPoint3d.ToStringXY(New Point3d(VecExt.MinPoint.X, VecExt.MinPoint.Y, 0.0), "0.00")

                                                TblDat.VecLst.Add(VecSub)
                                        End Select

                                        ' A label for a preset shape is written as a TL string
                                        ' centered on the box, with a fixed 5, 10.0, 0.0 and 0.0
                                        ' before the point and the text.
                                        If SupExtStrings.IsValid(VecTxt) Then
                                            Dim TxtSty As String = "TL," & VecCol & ",5,"
                                            TxtSty &= "10.0,0.0,0.0,"
                                            TxtSty &= SupExtPoint3d.ToStringXY(VecExt.Center, "0.00") & ","
                                            TxtSty &= VecTxt
                                            TblDat.VecLst.Add(TxtSty)
                                        End If
                                    Else
                                        ' Non-preset shapes and connectors are drawn between the
                                        ' two anchor points. LneStr and LneEnd start there and may
                                        ' be pulled back for end symbols.
                                        Dim LneStr As Autodesk.AutoCAD.Geometry.Point3d = FroPnt
                                        Dim LneEnd As Autodesk.AutoCAD.Geometry.Point3d = ToxPnt

                                        If LinPrp IsNot Nothing AndAlso LinPrp.HasChildNodes Then
                                            For Each curItm As XmlNode In LinPrp.ChildNodes
                                                Select Case curItm.LocalName
                                                    Case "headEnd"
                                                        If curItm.Attributes.Count > 0 Then
                                                            For Each curAtr As XmlAttribute In curItm.Attributes
                                                                Select Case curAtr.LocalName
                                                                    Case "type"
                                                                        HedTyp = curAtr.InnerText.ToUpper
                                                                    Case "len"
                                                                        ' Only the first letter of len and w is kept, so
                                                                        ' "med" becomes "M" and "sm" becomes "S". SymbolGen
                                                                        ' sizes its symbol from this letter.
                                                                        HedLen = curAtr.InnerText.ToUpper.Substring(0, 1)
                                                                    Case "w"
                                                                        HedWid = curAtr.InnerText.ToUpper.Substring(0, 1)
                                                                End Select
                                                            Next
                                                        End If
                                                    Case "solidFill"
                                                        ' The first child's val attribute is a hex color,
                                                        ' which is reduced to the nearest AutoCAD color
                                                        ' index and stored as text.
                                                        VecCol = curItm.FirstChild.Attributes("val").InnerText
                                                        VecCol = SupExtColorAcd.ClosestACI(SupExtColorSys.Hex2Color(VecCol)).ToString
                                                    Case "tailEnd"
                                                        If curItm.Attributes.Count > 0 Then
                                                            For Each curAtr As XmlAttribute In curItm.Attributes
                                                                Select Case curAtr.LocalName
                                                                    Case "type"
                                                                        TalTyp = curAtr.InnerText.ToUpper
                                                                    Case "len"
                                                                        TalLen = curAtr.InnerText.ToUpper.Substring(0, 1)
                                                                    Case "w"
                                                                        TalWid = curAtr.InnerText.ToUpper.Substring(0, 1)
                                                                End Select
                                                            Next
                                                        End If
                                                End Select
                                            Next
                                        End If

                                        ' The start moves 1.5 units toward the end, and the symbol
                                        ' is built with its tip on the original start point and
                                        ' pointing back along the line.
                                        If SupExtStrings.IsValid(HedTyp) Then
                                            LneStr = SupGenMath.PntPolar(LneStr, SupGenMath.Azimuth(LneStr, LneEnd), TxtHgt * 1.5)

                                            TblDat.VecLst.Add(SymbolGen(HedTyp, HedLen, HedWid, VecCol, FroPnt, ToxPnt))
                                        End If

                                        ' The tail gets the same treatment at the other end, with
                                        ' the points swapped so its symbol points the other way.
                                        If SupExtStrings.IsValid(TalTyp) Then
                                            LneEnd = SupGenMath.PntPolar(LneEnd, SupGenMath.Azimuth(LneEnd, LneStr), TxtHgt * 1.5)
                                            TblDat.VecLst.Add(SymbolGen(TalTyp, TalLen, TalWid, VecCol, ToxPnt, FroPnt))
                                        End If

                                        ' A shape with text becomes only a TextData sized to the
                                        ' anchor's width. No line string is added in that case.
                                        If TxtLst.Count > 0 Then
                                            Dim CurTxt As New TextData

                                            CurTxt.InsHor = FroPnt.X
                                            CurTxt.InsVer = FroPnt.Y
                                            CurTxt.HgtVal = TxtHgt
                                            CurTxt.WidVal = Math.Abs(ToxPnt.X - FroPnt.X)
                                            ' Paragraphs are joined with "\P", the MText paragraph
                                            ' break.
                                            CurTxt.TxtStr = String.Join("\P", TxtLst.ToArray)

                                            TblDat.TxtLst.Add(CurTxt)
                                        Else
                                            ' A plain line is written as LL, color, start and end.
                                            ' The width in points is appended only when the line
                                            ' had a "w" attribute.
                                            Dim VecSub As String = "LL," & VecCol & ","
                                            VecSub &= SupExtPoint3d.ToStringXY(LneStr, "0.00") & ","
                                            VecSub &= SupExtPoint3d.ToStringXY(LneEnd, "0.00")
                                            If SupExtStrings.IsValid(VecTyp) Then
                                                VecSub &= ("," & SupExtStrings.ToInteger(VecTyp) / 12700)
                                            End If

                                            TblDat.VecLst.Add(VecSub)
                                        End If
                                    End If
                            End Select

                        Next

                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                    ' Clears the shared document after the drawing has been read.
                    XmlDoc.DocumentElement.RemoveAll()
                End If
            End Using
        End If

        ' On an unresolved range, all lists are empty and ValRes is False.
        Return TblDat
    End Function

    ''' <summary>
    ''' Builds a key such as "B12" from the column letters and row number. It is used both for
    ''' ProFlg and to find the merged range that holds a cell.
    ''' </summary>
    Private Function Address(CelObj As IXLCell) As String
        Return CelObj.Address.ColumnLetter & CelObj.Address.RowNumber
    End Function

    ''' <summary>
    ''' Replaces each character that is invalid in a file name with "_", so a picture named "A/B" is
    ''' saved as "A_B".
    ''' </summary>
    Private Function FileNamePart(NamStr As String) As String
        Dim InvChr As Char() = Path.GetInvalidFileNameChars()
        Return New String(NamStr.Select(Function(c) If(InvChr.Contains(c), "_"c, c)).ToArray())
    End Function

    ''' <summary>
    ''' Maps the cell alignment to an AutoCAD attachment point, defaulting to MiddleCenter. General
    ''' alignment follows the spreadsheet habit of placing numeric text on the right and other text
    ''' on the left. Horizontal values with no assignment (CenterContinuous, Distributed, Fill,
    ''' Justify) and vertical values other than bottom, center and top keep the default.
    ''' </summary>
    Private Function Alignment(CelObj As IXLCell) As Integer
        Dim TxtPos As Integer = AttachmentPoint.MiddleCenter

        If CelObj.Style.Alignment.Vertical = XLAlignmentVerticalValues.Bottom Then
            Select Case CelObj.Style.Alignment.Horizontal
                Case XLAlignmentHorizontalValues.Center
                    TxtPos = AttachmentPoint.BottomCenter
                Case XLAlignmentHorizontalValues.CenterContinuous
                Case XLAlignmentHorizontalValues.Distributed
                Case XLAlignmentHorizontalValues.Fill
                Case XLAlignmentHorizontalValues.General
                    TxtPos = IIf(IsNumeric(CelObj.Value.ToString), AttachmentPoint.BottomRight, AttachmentPoint.BottomLeft)
                Case XLAlignmentHorizontalValues.Justify
                Case XLAlignmentHorizontalValues.Left
                    TxtPos = AttachmentPoint.BottomLeft
                Case XLAlignmentHorizontalValues.Right
                    TxtPos = AttachmentPoint.BottomRight
            End Select
        ElseIf CelObj.Style.Alignment.Vertical = XLAlignmentVerticalValues.Center Then
            Select Case CelObj.Style.Alignment.Horizontal
                Case XLAlignmentHorizontalValues.Center
                    TxtPos = AttachmentPoint.MiddleCenter
                Case XLAlignmentHorizontalValues.CenterContinuous
                Case XLAlignmentHorizontalValues.Distributed
                Case XLAlignmentHorizontalValues.Fill
                Case XLAlignmentHorizontalValues.General
                    TxtPos = IIf(IsNumeric(CelObj.Value.ToString), AttachmentPoint.MiddleRight, AttachmentPoint.MiddleLeft)
                Case XLAlignmentHorizontalValues.Justify
                Case XLAlignmentHorizontalValues.Left
                    TxtPos = AttachmentPoint.MiddleLeft
                Case XLAlignmentHorizontalValues.Right
                    TxtPos = AttachmentPoint.MiddleRight
            End Select
        ElseIf CelObj.Style.Alignment.Vertical = XLAlignmentVerticalValues.Top Then
            Select Case CelObj.Style.Alignment.Horizontal
                Case XLAlignmentHorizontalValues.Center
                    TxtPos = AttachmentPoint.TopCenter
                Case XLAlignmentHorizontalValues.CenterContinuous
                Case XLAlignmentHorizontalValues.Distributed
                Case XLAlignmentHorizontalValues.Fill
                Case XLAlignmentHorizontalValues.General
                    TxtPos = IIf(IsNumeric(CelObj.Value.ToString), AttachmentPoint.TopRight, AttachmentPoint.TopLeft)
                Case XLAlignmentHorizontalValues.Justify
                Case XLAlignmentHorizontalValues.Left
                    TxtPos = AttachmentPoint.TopLeft
                Case XLAlignmentHorizontalValues.Right
                    TxtPos = AttachmentPoint.TopRight
            End Select
        End If

        Return TxtPos
    End Function

    ''' <summary>
    ''' Adds one Border for each side whose style is not None, in the order top, bottom, left,
    ''' right. Returns Nothing rather than an empty list when no side is drawn, which is why callers
    ''' test for Nothing.
    ''' </summary>
    Private Function Borders(CelObj As IXLCell) As List(Of Border)
        Dim BrdLst As New List(Of Border)

        If CelObj.Style.Border.TopBorder <> XLBorderStyleValues.None Then
            Dim CurBrd As New Border
            CurBrd.BrdTyp = "T"
            CurBrd.BrdWgt = BorderWeight(CelObj.Style.Border.TopBorder)
            ' No workbook is passed, so theme border colors resolve to 0.
            CurBrd.BrdCol = ColorRGB(CelObj.Style.Border.TopBorderColor)
            BrdLst.Add(CurBrd)
        End If
        If CelObj.Style.Border.BottomBorder <> XLBorderStyleValues.None Then
            Dim CurBrd As New Border
            CurBrd.BrdTyp = "B"
            CurBrd.BrdWgt = BorderWeight(CelObj.Style.Border.BottomBorder)
            CurBrd.BrdCol = ColorRGB(CelObj.Style.Border.BottomBorderColor)
            BrdLst.Add(CurBrd)
        End If
        If CelObj.Style.Border.LeftBorder <> XLBorderStyleValues.None Then
            Dim CurBrd As New Border
            CurBrd.BrdTyp = "L"
            CurBrd.BrdWgt = BorderWeight(CelObj.Style.Border.LeftBorder)
            CurBrd.BrdCol = ColorRGB(CelObj.Style.Border.LeftBorderColor)
            BrdLst.Add(CurBrd)
        End If
        If CelObj.Style.Border.RightBorder <> XLBorderStyleValues.None Then
            Dim CurBrd As New Border
            CurBrd.BrdTyp = "R"
            CurBrd.BrdWgt = BorderWeight(CelObj.Style.Border.RightBorder)
            CurBrd.BrdCol = ColorRGB(CelObj.Style.Border.RightBorderColor)
            BrdLst.Add(CurBrd)
        End If

        Return IIf(BrdLst.Count > 0, BrdLst, Nothing)
    End Function

    ''' <summary>
    ''' Collapses border styles to three weights. Dashed, dotted, double and other styles map to 0.
    ''' </summary>
    Private Function BorderWeight(BrdVal As XLBorderStyleValues) As Byte
        Dim RetVal As Byte

        Select Case BrdVal
            Case XLBorderStyleValues.Thin, XLBorderStyleValues.Hair
                RetVal = 1
            Case XLBorderStyleValues.Medium
                RetVal = 2
            Case XLBorderStyleValues.Thick
                RetVal = 3
            Case Else
                RetVal = 0
        End Select

        Return RetVal
    End Function

    ''' <summary>
    ''' Converts a one-based column number to letters in bijective base 26. For 28: remainder 1
    ''' gives "B", CurNum becomes (28-1)\26 = 1, remainder 0 gives "A", so the result is "AB". For
    ''' 26 it gives "Z", and zero or negative input gives an empty string.
    ''' </summary>
    Public Function ColumnLetter(ColNum As Integer) As String
        Dim RetVal As String = String.Empty
        Dim CurNum As Integer = ColNum

        Dim CurMod As Integer = 0
        Do While CurNum > 0
            ' Subtracting one first makes 26 map to "Z" instead of carrying into a second letter.
            CurMod = ((CurNum - 1) Mod 26)
            RetVal = Chr(65 + CurMod) & RetVal
            CurNum = (CurNum - CurMod) \ 26
        Loop

        Return RetVal
    End Function

    ''' <summary>
    ''' Resolves explicit, indexed and theme colors to one number through SupExtColorSys.ToRGBValue.
    ''' Theme colors need the workbook and have their tint applied. Any other case stays 0.
    ''' </summary>
    Private Function ColorRGB(ChkCol As XLColor, Optional WrkBok As XLWorkbook = Nothing) As Long
        Dim RetVal As Long = 0

        If ChkCol.ColorType = XLColorType.Color Then
            RetVal = SupExtColorSys.ToRGBValue(ChkCol.Color)
        ElseIf ChkCol.ColorType = XLColorType.Indexed Then
            Dim CurIdx As Integer = ChkCol.Indexed
            RetVal = SupExtColorSys.ToRGBValue(XLColor.FromIndex(CurIdx).Color)
        ElseIf ChkCol.ColorType = XLColorType.Theme AndAlso IsNothing(WrkBok) = False Then
            Dim ThmClr As System.Drawing.Color
            Dim ClrTnt As Double = ChkCol.ThemeTint
            Dim CurThm As XLThemeColor = ChkCol.ThemeColor

            If CurThm = XLThemeColor.Accent1 Then
                ThmClr = WrkBok.Theme.Accent1.Color
            ElseIf CurThm = XLThemeColor.Accent2 Then
                ThmClr = WrkBok.Theme.Accent2.Color
            ElseIf CurThm = XLThemeColor.Accent3 Then
                ThmClr = WrkBok.Theme.Accent3.Color
            ElseIf CurThm = XLThemeColor.Accent4 Then
                ThmClr = WrkBok.Theme.Accent4.Color
            ElseIf CurThm = XLThemeColor.Accent5 Then
                ThmClr = WrkBok.Theme.Accent5.Color
            ElseIf CurThm = XLThemeColor.Accent6 Then
                ThmClr = WrkBok.Theme.Accent6.Color
            ElseIf CurThm = XLThemeColor.Background1 Then
                ThmClr = WrkBok.Theme.Background1.Color
            ElseIf CurThm = XLThemeColor.Background2 Then
                ThmClr = WrkBok.Theme.Background2.Color
            ElseIf CurThm = XLThemeColor.FollowedHyperlink Then
                ThmClr = WrkBok.Theme.FollowedHyperlink.Color
            ElseIf CurThm = XLThemeColor.Hyperlink Then
                ThmClr = WrkBok.Theme.Hyperlink.Color
            ElseIf CurThm = XLThemeColor.Text1 Then
                ThmClr = WrkBok.Theme.Text1.Color
            ElseIf CurThm = XLThemeColor.Text2 Then
                ThmClr = WrkBok.Theme.Text2.Color
            End If

            RetVal = SupExtColorSys.ToRGBValue(SupExtColorSys.ApplyTint(ThmClr, ClrTnt))
        End If

        ' White is folded into 0, so white and unresolved colors give the same result to callers.
        If RetVal = 16777215 Then 'White
            RetVal = 0
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Starts from the cell value converted to text. Double values with a built-in number format id
    ''' in the table below are re-rendered with a matching .NET format string. For example, 0.25
    ''' with id 9 gives "25%". Other ids and non-numeric values keep the plain conversion. Any
    ''' exception leaves whatever text was assigned last.
    ''' </summary>
    Private Function Formatted(CelObj As IXLCell) As String
        Dim RetVal As String = ""

        Try
            RetVal = CelObj.Value

            If CelObj.Value.GetType Is GetType(Double) Then
                Dim TmpVal As Double = CelObj.Value
                Dim NumFmt As Integer = CelObj.Style.NumberFormat.NumberFormatId
                If NumFmt = 0 Then
                    RetVal = TmpVal.ToString
                ElseIf NumFmt = 1 Then
                    RetVal = TmpVal.ToString("0")
                ElseIf NumFmt = 2 Then
                    RetVal = TmpVal.ToString("0.00")
                ElseIf NumFmt = 3 Then
                    RetVal = TmpVal.ToString("#,##0")
                ElseIf NumFmt = 4 Then
                    ' Id 4 renders 1234.5 as "1,234.50" under a culture that groups with commas
                    ' and uses a period as the decimal point.
                    RetVal = TmpVal.ToString("#,##0.00")
                ElseIf NumFmt = 9 Then
                    RetVal = TmpVal.ToString("0%")
                ElseIf NumFmt = 10 Then
                    RetVal = TmpVal.ToString("0.00%")
                ElseIf NumFmt = 11 Then
                    RetVal = TmpVal.ToString("0.00E+00")
                ElseIf NumFmt = 12 Then
                    RetVal = TmpVal.ToString("# ?/?")
                ElseIf NumFmt = 13 Then
                    RetVal = TmpVal.ToString("# ??/??")
                ElseIf NumFmt = 14 Then
                    RetVal = TmpVal.ToString("d/m/yyyy")
                ElseIf NumFmt = 15 Then
                    RetVal = TmpVal.ToString("d-mmm-yy")
                ElseIf NumFmt = 16 Then
                    RetVal = TmpVal.ToString("d-mmm")
                ElseIf NumFmt = 17 Then
                    RetVal = TmpVal.ToString("mmm-yy")
                ElseIf NumFmt = 18 Then
                    RetVal = TmpVal.ToString("h:mm tt")
                ElseIf NumFmt = 19 Then
                    RetVal = TmpVal.ToString("h:mm:ss tt")
                ElseIf NumFmt = 20 Then
                    RetVal = TmpVal.ToString("H:mm")
                ElseIf NumFmt = 21 Then
                    RetVal = TmpVal.ToString("H:mm:ss")
                ElseIf NumFmt = 22 Then
                    RetVal = TmpVal.ToString("m/d/yyyy H:mm")
                ElseIf NumFmt = 37 Then
                    RetVal = TmpVal.ToString("#,##0 ;(#,##0)")
                ElseIf NumFmt = 38 Then
                    RetVal = TmpVal.ToString("#,##0 ;(#,##0)")
                ElseIf NumFmt = 39 Then
                    RetVal = TmpVal.ToString("#,##0.00;(#,##0.00)")
                ElseIf NumFmt = 40 Then
                    RetVal = TmpVal.ToString("#,##0.00;(#,##0.00)")
                ElseIf NumFmt = 45 Then
                    RetVal = TmpVal.ToString("mm:ss")
                ElseIf NumFmt = 46 Then
                    RetVal = TmpVal.ToString("[h]:mm:ss")
                ElseIf NumFmt = 47 Then
                    RetVal = TmpVal.ToString("mmss.0")
                ElseIf NumFmt = 48 Then
                    RetVal = TmpVal.ToString("##0.0E+0")
                ElseIf NumFmt = 49 Then
                    RetVal = TmpVal.ToString
                End If
            End If
        Catch ex As System.Exception

        End Try

        Return RetVal
    End Function

    ''' <summary>
    ''' Extracts one package part into memory, rewinds the stream, and loads it into the shared
    ''' XmlDoc, replacing the previous part. The resolver is cleared so the load does not fetch
    ''' external resources.
    ''' </summary>
    Private Sub LoadXmlFile(CurZip As ZipFile, SubFil As String)
        Dim ZipItm As ZipEntry = CurZip.Item(SubFil)
        Dim DatStr As Stream = New MemoryStream
        ZipItm.Extract(DatStr)
        DatStr.Seek(0, SeekOrigin.Begin)
        XmlDoc.XmlResolver = Nothing
        XmlDoc.Load(DatStr)
    End Sub

    ''' <summary>
    ''' Builds an SO outline for a line-end symbol whose tip is SymPnt, oriented back toward BakPnt.
    ''' A length letter of "M" gives size 5 and height 4, and any other letter gives 2.5 and 2. OVAL
    ''' and unlisted names return an empty string, which the caller still adds to the vector list.
    ''' </summary>
    Private Function SymbolGen(SymNam As String, SymLen As String, SymWid As String, SymCol As String, SymPnt As Autodesk.AutoCAD.Geometry.Point3d, BakPnt As Autodesk.AutoCAD.Geometry.Point3d) As String
        Dim RetVal As String = ""
        Dim SymSiz As Double = IIf(SymLen = "M", 5.0, 2.5)
        Dim SymHgt As Double = IIf(SymLen = "M", 4.0, 2.0)

        Select Case SymNam
            Case "DIAMOND"
                ' The diamond's side points sit one size back from the tip, and its far point sits
                ' two sizes back.
                Dim PtMdpX As Point3d = SupGenMath.PntPolar(SymPnt, SupGenMath.Azimuth(SymPnt, BakPnt), SymSiz)
                Dim PtIntX As Point3d = SupGenMath.PntPolar(SymPnt, SupGenMath.Azimuth(SymPnt, BakPnt), SymSiz * 2)

                Dim PntLef As Point3d = SupGenMath.PntPolar(PtMdpX, SupGenMath.Azimuth(BakPnt, SymPnt) + 270.0, SymHgt * 0.5)
                Dim PntRit As Point3d = SupGenMath.PntPolar(PtMdpX, SupGenMath.Azimuth(BakPnt, SymPnt) + 90.0, SymHgt * 0.5)

                RetVal = "SO," & SymCol & ","
                RetVal &= SupExtPoint3d.ToStringXY(SymPnt, "0.00") & ","
                RetVal &= SupExtPoint3d.ToStringXY(PntRit, "0.00") & ","
                RetVal &= SupExtPoint3d.ToStringXY(PntLef, "0.00") & ","
                RetVal &= SupExtPoint3d.ToStringXY(PtIntX, "0.00")
            Case "OVAL"
            Case "STEALTH"
                ' The stealth base sits one size back from the tip. Its fourth point moves 2 units
                ' forward from the base toward the tip, giving a notched back.
                Dim PtStlX As Point3d = SupGenMath.PntPolar(SymPnt, SupGenMath.Azimuth(SymPnt, BakPnt), SymSiz)
                Dim PntLef As Point3d = SupGenMath.PntPolar(PtStlX, SupGenMath.Azimuth(BakPnt, SymPnt) + 270.0, SymHgt * 0.5)
                Dim PntRit As Point3d = SupGenMath.PntPolar(PtStlX, SupGenMath.Azimuth(BakPnt, SymPnt) + 90.0, SymHgt * 0.5)
                Dim PntInt As Point3d = SupGenMath.PntPolar(PtStlX, SupGenMath.Azimuth(BakPnt, SymPnt), 2)

                RetVal = "SO," & SymCol & ","
                RetVal &= SupExtPoint3d.ToStringXY(SymPnt, "0.00") & ","
                RetVal &= SupExtPoint3d.ToStringXY(PntRit, "0.00") & ","
                RetVal &= SupExtPoint3d.ToStringXY(PntLef, "0.00") & ","
                RetVal &= SupExtPoint3d.ToStringXY(PntInt, "0.00")
            Case "TRIANGLE"
                ' The triangle uses the tip and two side points one size back, so its outline has
                ' three points.
                Dim PtTriX As Point3d = SupGenMath.PntPolar(SymPnt, SupGenMath.Azimuth(SymPnt, BakPnt), SymSiz)
                Dim PntLef As Point3d = SupGenMath.PntPolar(PtTriX, SupGenMath.Azimuth(BakPnt, SymPnt) + 270.0, SymHgt * 0.5)
                Dim PntRit As Point3d = SupGenMath.PntPolar(PtTriX, SupGenMath.Azimuth(BakPnt, SymPnt) + 90.0, SymHgt * 0.5)

                RetVal = "SO," & SymCol & ","
                RetVal &= SupExtPoint3d.ToStringXY(SymPnt, "0.00") & ","
                RetVal &= SupExtPoint3d.ToStringXY(PntRit, "0.00") & ","
                RetVal &= SupExtPoint3d.ToStringXY(PntLef, "0.00")
            Case Else
        End Select

        Return RetVal
    End Function

    ''' <summary>
    ''' Writes column names as a bold, centered header in row 1, and each DataRow from row 2 down in
    ''' column order. Columns are then sized to their content and the workbook is saved to XlsFil.
    ''' The result is True once SaveAs returns, and exceptions are not caught. With ShoRes set, the
    ''' saved file is opened through the shell.
    ''' </summary>
    Public Function ExportTable(DatTbl As DataTable, XlsFil As String, ShtNam As String, Optional ShoRes As Boolean = False) As Boolean
        Dim RetVal As Boolean
        'Inserting Data To Excel sheet
        Using CurWrk As Object = New XLWorkbook()
            Using CurSht As Object = CurWrk.Worksheets.Add(ShtNam)
                With CurSht
                    Dim ColCnt As Integer = 1
                    For Each CurCol As DataColumn In DatTbl.Columns
                        .Cell(1, ColCnt).Value = CurCol.ColumnName
                        .Cell(1, ColCnt).Style.Font.Bold = True
                        .cell(1, ColCnt).Style.Alignment.Horizontal = XLAlignmentHorizontalValues.Center
                        ColCnt += 1
                    Next

                    'From DataTable To Sheet
                    Dim RowCnt As Integer = 2
                    For Each CurRow As DataRow In DatTbl.Rows
                        For ItmIdx As Integer = 0 To DatTbl.Columns.Count - 1
                            .Cell(RowCnt, ItmIdx + 1).Value = CurRow.Item(ItmIdx)
                        Next
                        RowCnt += 1
                    Next

                    .Columns().AdjustToContents()
                End With
            End Using

            'Saving to the path
            CurWrk.SaveAs(XlsFil)
            RetVal = True
        End Using

        'Showing The Result With excel
        If ShoRes Then
            System.Diagnostics.Process.Start(XlsFil)
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Takes the smallest and largest row and column numbers over the cells the worksheet
    ''' enumerates. It returns them as a sheet-qualified address such as "Sheet1!A2:D10", the form
    ''' GetRangeCells splits on "!".
    ''' </summary>
    Public Function RangeString(WrkSht As IXLWorksheet) As String
        Dim MinRow As Integer = Integer.MaxValue
        Dim MaxRow As Integer = Integer.MinValue
        Dim MinCln As Integer = Integer.MaxValue
        Dim MaxCln As Integer = Integer.MinValue

        For Each CurCll As IXLCell In WrkSht.Cells
            MinRow = Math.Min(MinRow, CurCll.WorksheetRow.RowNumber)
            MaxRow = Math.Max(MaxRow, CurCll.WorksheetRow.RowNumber)
            MinCln = Math.Min(MinCln, CurCll.WorksheetColumn.ColumnNumber)
            MaxCln = Math.Max(MaxCln, CurCll.WorksheetColumn.ColumnNumber)
        Next

        Return (WrkSht.Name & "!" & ColumnLetter(MinCln) & MinRow.ToString & ":" & ColumnLetter(MaxCln) & MaxRow.ToString)
    End Function

End Module
