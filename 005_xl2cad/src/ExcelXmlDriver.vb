Imports System.IO
Imports System.Windows.Forms

Imports ClosedXML.Excel

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Imports GlobalDB.GlobalDatabase

Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports Ionic.Zip

Imports SupportExtensions

Module ExcelXmlDriver

	''' <summary>
	''' Result of one range read. ValRes is True only when the range resolved and its cells were
	''' read; otherwise every list is empty and ShtNam is unset.
	''' </summary>
	Structure TableData
		Dim ShtNam As String
		Dim RowHgt As List(Of Double)
		Dim ColWid As List(Of Double)
		Dim CelLst As List(Of CellData)
		Dim ImgLst As List(Of ImageData)
		Dim TxtLst As List(Of TextData)
		Dim VecLst As List(Of String)
		Dim ValRes As Boolean
	End Structure

	''' <summary>
	''' RowPos and ColPos are one-based and count visible rows and columns only. The spans come from
	''' the merged range and count every row and column in it.
	''' </summary>
	Structure CellData
		'' cell dimensions
		Dim ColPos As Integer
		Dim ColSpn As Integer
		Dim RowPos As Integer
		Dim RowSpn As Integer

		'' formatting
		Dim FntNam As String
		Dim FntSiz As Double
		''' <summary>
		''' Colours are packed RGB values. Both white and unresolved colours come through as 0.
		''' </summary>
		Dim FntCol As Long
		Dim FntBld As Boolean
		Dim FntIta As Boolean

		'' alignment
		Dim TxtAli As Integer
		Dim TxtStr As String
		Dim TxtWrp As Boolean

		'' background
		Dim FilPat As String
		Dim FilCol As Long

		'' borders
		Dim BrdCol As List(Of Border)
	End Structure

	''' <summary>
	''' BrdTyp is "T", "B", "L" or "R", and BrdWgt runs from 0 to 3. BrdSty is never filled in by
	''' this module.
	''' </summary>
	Structure Border
		Dim BrdTyp As String
		Dim BrdCol As Long
		Dim BrdSty As String
		Dim BrdWgt As Byte
	End Structure

	''' <summary>
	''' Values are in points with Y negated. The insertion point is the lower-left corner of the
	''' picture.
	''' </summary>
	Structure ImageData
		Dim FilNam As String
		Dim InsHor As Double
		Dim InsVer As Double
		Dim HgtVal As Double
		Dim WidVal As Double
	End Structure

	Structure TextData
		Dim TxtStr As String
		Dim InsHor As Double
		Dim InsVer As Double
		Dim HgtVal As Double
		Dim WidVal As Double
	End Structure

	''' <summary>
	''' Column widths are multiplied by this factor before being stored and used as horizontal
	''' offsets, for example a width of 10 becomes 55.25, while row heights are used unscaled.
	''' </summary>
	Const WidFac As Single = 5.525

	Dim XmlDoc As New Xml.XmlDocument

	''' <summary>
	''' RngAre must be either "Sheet!A1:D10" or a workbook-defined name. Anything else returns
	''' ValRes False with empty lists.
	''' </summary>
	Function GetRangeCells(FilNam As String,
						   RngAre As String,
						   ImgPth As String) As TableData

		Dim RetVal As New TableData With {
				.CelLst = New List(Of CellData),
				.ColWid = New List(Of Double),
				.RowHgt = New List(Of Double),
				.ImgLst = New List(Of ImageData),
				.TxtLst = New List(Of TextData),
				.VecLst = New List(Of String)
			}

		'' create running list of merged cells
		Dim CelMer As New List(Of String)

		'' create list for keeping track of vertical coordinates
		Dim RowVrt As New Dictionary(Of Integer, Single)

		'' create list for keeping track of horizontal coordinates
		Dim ColHrz As New Dictionary(Of Integer, Single)

		'' running offsets
		Dim YOfs As Single
		Dim XOfs As Single

		'' anchor coordinates
		Dim ColFrm As Integer
		Dim CofFrm As Integer
		Dim RowFrm As Integer
		Dim RofFrm As Integer
		Dim ColTo As Integer
		Dim CofTo As Integer
		Dim RowTo As Integer
		Dim RofTo As Integer

		'' open workbook with xml library
		Using XlsWrk As XLWorkbook = New XLWorkbook(FilNam)

			'' create working object
			Dim WrkRng As IXLRange = Nothing

			'' assume no defined worksheet
			Dim ShtNam As String = ""

			'' check for sheet definition
			Dim WrkSht As IXLWorksheet = Nothing

			'' check if defined as sheet!range
			If RngAre.Contains("!") Then

				'' get sheet name
				ShtNam = RngAre.Substring(0, RngAre.IndexOf("!"))

				'' select sheet object
				WrkSht = XlsWrk.Worksheets.Worksheet(ShtNam)

				'' select range object
				WrkRng = XlsWrk.RangeFromFullAddress(RngAre, WrkSht)

			Else

				'' assume single sheet
				If XlsWrk.NamedRanges.Contains(RngAre) Then

					'' get specified range
					WrkRng = XlsWrk.Range(RngAre)

					'' get sheet object
					WrkSht = WrkRng.Worksheet

					'' store sheet name
					ShtNam = WrkSht.Name

				End If

			End If

			'' check for valid range object
			If WrkRng IsNot Nothing Then

				'' build vertical list
				For Each RowObj As IXLRangeRow In WrkRng.Rows()

					'' check not hidden
					If Not RowObj.WorksheetRow.IsHidden Then

						'' append to list
						RetVal.RowHgt.Add(RowObj.WorksheetRow.Height)

						'' add to list
						RowVrt.Add(RowObj.RowNumber, YOfs)

						'' increment vertical offset
						YOfs += RowObj.WorksheetRow.Height

					End If

				Next

				'' build horizontal list
				For Each ColObj As IXLRangeColumn In WrkRng.Columns()

					'' check not hidden
					If Not ColObj.WorksheetColumn.IsHidden Then

						'' append to list
						RetVal.ColWid.Add(ColObj.WorksheetColumn.Width * WidFac)

						'' add to list
						ColHrz.Add(ColObj.ColumnNumber, XOfs)

						'' increment horizontal offset
						XOfs += (ColObj.WorksheetColumn.Width * WidFac)

					End If

				Next

				'' initialize row position
				Dim RowPos As Integer = 1

				'' set sheet name
				RetVal.ShtNam = WrkSht.Name

				'' initialize progress meter
				SupExtEditor.ProgressInit(SupExtEditor.ActEdt,
										  "Cell Extraction:",
										  WrkRng.Rows.Count)

				'' cycle around rows
				For Each RowObj As IXLRangeRow In WrkRng.Rows()

					'' check worksheet visibility
					If Not RowObj.WorksheetRow.IsHidden Then

						'' initialize col position
						Dim ColPos As Integer = 1

						' ColPos also advances for cells already covered by an earlier merge,
						' including merges begun in a previous row, so later cells keep their grid
						' slot. Hidden columns do not advance it.
						For Each CelObj As IXLCell In RowObj.Cells()

							'' create reference string
							Dim CelRef As String = Address(CelObj:=CelObj)

							'' check if already processed
							If Not CelMer.Contains(item:=CelRef) Then

								'' check column visibility
								If Not CelObj.WorksheetColumn.IsHidden Then

									'' create table data
									Dim NewCel As New CellData With {
										.RowPos = RowPos,
										.ColPos = ColPos,
										.TxtAli = Alignment(CelObj),
										.TxtStr = Formatted(CelObj),
										.TxtWrp = CelObj.Style.Alignment.WrapText,
										.BrdCol = Borders(CelObj)
									}

									'' check for merge
									If CelObj.IsMerged Then

										'' get merged range
										Dim MrgRng As IXLRange = WrkSht.MergedRanges.First(Function(x) x.Contains(CelRef))

										'' set row height
										NewCel.RowSpn = MrgRng.RowCount

										'' set column width
										NewCel.ColSpn = MrgRng.ColumnCount

										'' cycle around merged cells
										For Each MrgCel As IXLCell In MrgRng.Cells

											'' get reference
											Dim MrgRef As String = Address(CelObj:=MrgCel)

											'' add to master list
											CelMer.Add(item:=MrgRef)

											'' check for borders
											Dim MrgBrd As List(Of Border) = Borders(MrgCel)

											'' check if any found
											If MrgBrd IsNot Nothing Then

												'' create master list on first need
												If NewCel.BrdCol Is Nothing Then NewCel.BrdCol = New List(Of Border)

												'' cycle around
												For Each CurBrd As Border In MrgBrd

													'' check master list for border
													If NewCel.BrdCol IsNot Nothing Then

														'' check for last item
														Dim HasBrd As Boolean = False

														'' check for border already added
														For Each NewBrd As Border In NewCel.BrdCol

															'' check for matching type
															If NewBrd.BrdTyp = CurBrd.BrdTyp Then

																' A side already on the first cell keeps its own
																' style. Member cells only add the missing sides,
																' such as a bottom border stored on the merge's
																' bottom row. The master list is created on first
																' need, since Borders returns Nothing when the first
																' cell has none.
																HasBrd = True

															End If

														Next

														If Not HasBrd Then NewCel.BrdCol.Add(item:=CurBrd)

													End If

												Next

											End If

										Next

									Else

										'' single cell values
										NewCel.RowSpn = 1
										' Unmerged cells are recorded too, so a cell is never
										' emitted twice.
										NewCel.ColSpn = 1

										'' add to list of processed
										CelMer.Add(item:=CelRef)

									End If

									'' get fill pattern
									NewCel.FilPat = CelObj.Style.Fill.PatternType.ToString

									'' get fill color
									NewCel.FilCol = ColorRGB(ChkCol:=CelObj.Style.Fill.BackgroundColor, WrkBok:=XlsWrk)

									'' get font name
									NewCel.FntNam = CelObj.Style.Font.FontName

									'' get font size
									NewCel.FntSiz = CelObj.Style.Font.FontSize

									'' get font color
									NewCel.FntCol = ColorRGB(ChkCol:=CelObj.Style.Font.FontColor, WrkBok:=XlsWrk)

									'' get bold
									NewCel.FntBld = CelObj.Style.Font.Bold

									'' get italic
									NewCel.FntIta = CelObj.Style.Font.Italic

									'' add cell to list
									RetVal.CelLst.Add(item:=NewCel)

									'' increment column position
									ColPos += 1

								End If

							Else

								'' increment column position
								ColPos += 1

							End If

						Next

						'' increment row position
						RowPos += 1

					End If

					'' update progress meter
					SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

				Next

				'' stop progress meter
				SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

				'' set flag
				RetVal.ValRes = True

			End If

		End Using

		'' check for valid data
		If RetVal.ValRes Then

			Dim RelIdx As String = ""
			Dim XmlLst As Xml.XmlNodeList
			Dim RelTrg As String = ""

			'' open zip file
			Using ArcFil As ZipFile = ZipFile.Read(FilNam)

				'' create entry dictionary
				Dim ShtIdx As New Dictionary(Of String, String)

				' XmlDoc is one shared document and each load replaces it. Each node list must
				' therefore be fully read before the next load. The three lookups chain: sheet
				' name to relationship id, id to sheet target, and the sheet's own relationship
				' part to the drawing file name.
				LoadXmlFile(CurZip:=ArcFil, SubFil:="xl/_rels/workbook.xml.rels")

				'' get list of sheet relationships
				XmlLst = XmlDoc.DocumentElement.GetElementsByTagName("Relationship")

				'' cycle round nodes
				For Each FndNod As Xml.XmlNode In XmlLst

					'' get attributes
					RelIdx = FndNod.Attributes("Id").InnerText.ToUpper
					' Ids and targets are upper-cased here so they match the upper-cased r:id
					' values read from workbook.xml.
					RelTrg = FndNod.Attributes("Target").InnerText.ToUpper()

					'' add to dictionary
					ShtIdx.Add(key:=RelIdx, value:=RelTrg)

				Next

				'' open workbook
				LoadXmlFile(CurZip:=ArcFil, SubFil:="xl/workbook.xml")

				'' create workbook dictionary
				Dim WrkBok As New Dictionary(Of String, String)

				'' get list of matching nodes
				XmlLst = XmlDoc.DocumentElement.GetElementsByTagName("sheet", "*")

				'' interrogate nodes
				For Each FndNod As Xml.XmlNode In XmlLst

					'' cycle attributes
					For Each TstAtt As Xml.XmlAttribute In FndNod.Attributes

						'' select by name
						Select Case TstAtt.Name

							' RelIdx and RelTrg are reused with other meanings here: RelIdx holds
							' the upper-cased sheet name and RelTrg the relationship id. A
							' repeated sheet name would make Add throw.
							Case "name"

								'' get sheet name
								RelIdx = TstAtt.InnerText.ToUpper

							Case "r:id"

								'' get relationship index
								RelTrg = TstAtt.InnerText.ToUpper

						End Select

					Next

					'' save to dictionary
					WrkBok.Add(key:=RelIdx, value:=RelTrg)

				Next

				'' get sheet file name
				Dim ShtFil As String = Path.GetFileName(ShtIdx(key:=WrkBok(key:=RetVal.ShtNam.ToUpper)))

				'' create sheet relationship name
				Dim ShtRel As String = "xl/worksheets/_rels/" & ShtFil & ".rels"

				'' assume no drawing
				Dim DrwPth As String = ""

				'' check for sheet relationships
				If ArcFil.ContainsEntry(ShtRel) Then

					'' open sheet relationship file
					LoadXmlFile(CurZip:=ArcFil, SubFil:=ShtRel)

					'' get list of matching nodes
					XmlLst = XmlDoc.DocumentElement.GetElementsByTagName("Relationship")

					'' cycle round nodes
					For Each FndNod As Xml.XmlNode In XmlLst

						'' check for drawing type
						If FndNod.Attributes("Type").InnerText.EndsWith("/drawing") Then

							'' create drawing name
							DrwPth = "xl/drawings/" & Path.GetFileName(FndNod.Attributes("Target").InnerText)

						End If

					Next

				End If

				'' check for file existence
				If ArcFil.ContainsEntry(DrwPth) Then

					'' create entry dictionary
					Dim EntIdx As New Dictionary(Of String, String)

					'' define rels path
					Dim RelPth As String = ""

					' Only the relationship entry named after this drawing is used, matched without
					' regard to case.
					For Each TstEnt As ZipEntry In ArcFil.Entries

						'' check for match
						If String.Equals(TstEnt.FileName, "xl/drawings/_rels/" & Path.GetFileName(DrwPth) & ".rels", StringComparison.OrdinalIgnoreCase) Then

							'' get file name
							RelPth = TstEnt.FileName

							Exit For

						End If

					Next

					'' check relationship file name
					If SupExtStrings.IsValid(RelPth) Then

						'' open relationship file
						LoadXmlFile(CurZip:=ArcFil, SubFil:=RelPth)

						'' get list of matching nodes
						XmlLst = XmlDoc.DocumentElement.GetElementsByTagName("Relationship")

						'' cycle round nodes
						For Each FndNod As Xml.XmlNode In XmlLst

							'' get attributes
							RelIdx = FndNod.Attributes("Id").InnerText
							' These ids keep their case because they are matched directly against
							' r:embed values.
							RelTrg = FndNod.Attributes("Target").InnerText

							'' add to dictionary
							EntIdx.Add(key:=RelIdx, value:=RelTrg)

						Next

					End If

					'' open file from zip
					LoadXmlFile(CurZip:=ArcFil, SubFil:=DrwPth)

					'' create shape type list
					Dim ShpTyp As New List(Of String) From {"DIAMOND", "ELLIPSE", "RTTRIANGLE", "TRIANGLE"}

					'' get correct node lists
					Dim XmlTyp As String = "xdr:twoCellAnchor"

					'' get list of matching nodes
					XmlLst = XmlDoc.DocumentElement.GetElementsByTagName(XmlTyp)

					'' initialize progress meter
					SupExtEditor.ProgressInit(SupExtEditor.ActEdt,
											  "Graphic Extraction:",
											  XmlLst.Count)

					'' interrogate nodes
					For Each FndNod As Xml.XmlNode In XmlLst

						'' initialize state variables
						Dim FlpVrt As Boolean = False
						' Flip flags are reset for every anchor. The from and to offsets are
						' module-scope locals, so they carry over between anchors unless
						' refreshed.
						Dim FlpHrz As Boolean = False

						'' cycle nodes
						For N As Integer = 0 To FndNod.ChildNodes.Count - 1

							'' get node selection
							Dim ChlNod As Xml.XmlNode = FndNod.ChildNodes(N)

							'' check node type
							Select Case ChlNod.Name

								Case "xdr:from"

									'' get column
									ColFrm = SupExtStrings.ToInteger(ChlNod("xdr:col").InnerText)

									'' get row
									RowFrm = SupExtStrings.ToInteger(ChlNod("xdr:row").InnerText)

									'' check coordinates
									If RowVrt.ContainsKey(RowFrm + 1) AndAlso ColHrz.ContainsKey(ColFrm + 1) Then

										'' get column offset
										CofFrm = SupExtStrings.ToInteger(ChlNod("xdr:colOff").InnerText)

										'' get row offset
										RofFrm = SupExtStrings.ToInteger(ChlNod("xdr:rowOff").InnerText)

										'' adjust offset values
										' Drawing offsets are in EMU, at 12700 per point, so
										' the running point offset of the anchor cell is
										' scaled up and added. The result is measured from the
										' range's top-left corner rather than from the cell.
										CofFrm += (ColHrz(ColFrm + 1) * 12700)
										RofFrm += (RowVrt(RowFrm + 1) * 12700)

									End If

								' Same conversion as the from anchor: the zero-based anchor is
								' mapped to one-based keys, and the point offset is scaled to EMU
								' and added.
								Case "xdr:to"

									'' get column
									ColTo = SupExtStrings.ToInteger(ChlNod("xdr:col").InnerText)

									'' get row
									RowTo = SupExtStrings.ToInteger(ChlNod("xdr:row").InnerText)

									'' check coordinates
									If RowVrt.ContainsKey(RowTo + 1) AndAlso ColHrz.ContainsKey(ColTo + 1) Then

										'' get column offset
										CofTo = SupExtStrings.ToInteger(ChlNod("xdr:colOff").InnerText)

										'' get row offset
										RofTo = SupExtStrings.ToInteger(ChlNod("xdr:rowOff").InnerText)

										'' adjust offset values
										CofTo += (ColHrz(ColTo + 1) * 12700)
										RofTo += (RowVrt(RowTo + 1) * 12700)

									End If

								' The picture's embed id is resolved through the drawing
								' relationships. For example, a target "../media/image1.png"
								' becomes the zip entry "/xl/media/image1.png". ImgPth is joined
								' without a separator, so it must already end with one.
								Case "xdr:pic"

									'' check validity
									If RowVrt.ContainsKey(RowFrm + 1) AndAlso ColHrz.ContainsKey(ColFrm + 1) Then


										'' check validity
										If RowVrt.ContainsKey(RowTo + 1) AndAlso ColHrz.ContainsKey(ColTo + 1) Then

											'' get nv properties
											Dim PicPrp As Xml.XmlNode = ChlNod("xdr:nvPicPr")

											'' get properties
											Dim NonPrp As Xml.XmlNode = PicPrp("xdr:cNvPr")

											'' get picture name
											Dim PicNam As String = NonPrp.Attributes("name").InnerText

											'' get blip fill
											Dim BliFil As Xml.XmlNode = ChlNod("xdr:blipFill")

											'' get blip object
											Dim Blip As Xml.XmlNode = BliFil("a:blip")

											'' get embedded reference
											Dim RalIdx As String = Blip.Attributes("r:embed").InnerText

											'' lookup by index
											Dim ImgFil As ZipEntry = ArcFil(FileName:="/xl/" & EntIdx(key:=RalIdx).Replace("../", ""))

											'' create new path
											Dim ImgTmp As String = ImgPth & LeafName(PicNam) & Path.GetExtension(ImgFil.FileName)

											'' create memory stream
											Dim MemStr As MemoryStream = New MemoryStream()

											'' extract to into memory stream
											ImgFil.Extract(MemStr)

											'' reset stream position
											MemStr.Seek(0, SeekOrigin.Begin)

											'' create bitmap in memory
											Dim MemBmp As Bitmap = New Bitmap(MemStr)

											' A failed save skips this picture unless the file
											' already exists, as an earlier copy may be locked and
											' is then used. Dividing by 12700 turns EMU into points,
											' and Y is negated because rows grow downward. For
											' example, a top of 254000 and a bottom of 635000 give
											' InsVer -20 and height 30. After subtracting the height,
											' InsVer becomes -50, so the insertion point is the
											' lower-left corner.
											Try

												'' save bitmap object to temp directory
												MemBmp.Save(ImgTmp)

											Catch ex As System.Exception

												'' skip picture when no file exists
												If Not File.Exists(ImgTmp) Then Continue For

											Finally

												'' release bitmap and stream
												MemBmp.Dispose()
												MemStr.Dispose()

											End Try

											'' create data structure
											Dim NewPic As New ImageData With {
												.FilNam = ImgTmp,
												.InsHor = 0 + (CofFrm / 12700),
												.InsVer = 0 - (RofFrm / 12700),
												.HgtVal = (RofTo - RofFrm) / 12700,
												.WidVal = (CofTo - CofFrm) / 12700
											}

											'' adjust for excel/autocad differences
											NewPic.InsVer -= NewPic.HgtVal

											'' append to list
											RetVal.ImgLst.Add(item:=NewPic)

										End If

									End If

								' Shapes and connectors are only processed when both anchors fall
								' on visible cells of the range. Only the four preset types in
								' ShpTyp are drawn as shapes; every other geometry goes down the
								' connector path.
								Case "xdr:sp", "xdr:cxnSp"

									'' check validity
									If RowVrt.ContainsKey(RowFrm + 1) AndAlso ColHrz.ContainsKey(ColFrm + 1) AndAlso RowVrt.ContainsKey(RowTo + 1) AndAlso ColHrz.ContainsKey(ColTo + 1) Then

										'' shape type and line weight
										Dim ShpGeo As String = ""
										Dim LneWgt As String = ""
										' Colour index "0" stays in place for preset shapes,
										' because solidFill is only read in the connector branch.
										Dim ShpCol As String = "0"

										'' arrow variables
										Dim LneSty As String = ""
										Dim HedLen As String = ""
										Dim HedWid As String = ""
										Dim TalSty As String = ""
										Dim TalLen As String = ""
										Dim TalWid As String = ""

										'' text variables
										Dim TxtLin As String = ""
										' Text taken from a connector body always gets this fixed
										' height.
										Dim TxtHgt As Double = 1.0
										Dim TxtStr As New List(Of String)

										'' get shape properties
										Dim ShpPrp As Xml.XmlNode = ChlNod("xdr:spPr")

										'' get transform properties
										Dim TrnPrp As Xml.XmlNode = ShpPrp("a:xfrm")

										'' check for transform properties
										If TrnPrp.Attributes.Count > 0 Then

											'' cycle attributes
											For Each AttTrn As Xml.XmlAttribute In TrnPrp.Attributes

												'' check for vertical flip
												If AttTrn.Name = "flipV" And AttTrn.InnerText = "1" Then

													' A flip swaps the stored from and to offsets, so
													' the start and end points, and therefore the arrow
													' direction, follow the flipped geometry.
													SupGenShared.SwapWith(RofFrm, RofTo)

													FlpVrt = True

													'' check for horizontal flip
												ElseIf AttTrn.Name = "flipH" And AttTrn.InnerText = "1" Then

													SupGenShared.SwapWith(CofFrm, CofTo)

													FlpHrz = True

												End If

											Next

										End If

										'' get line properties
										Dim LneTyp As Xml.XmlNode = ShpPrp("a:ln")

										'' check for line properties
										If LneTyp IsNot Nothing AndAlso LneTyp.Attributes.Count > 0 Then

											'' cycle round attributes
											For Each AttLne As Xml.XmlAttribute In LneTyp.Attributes

												'' get weight
												If AttLne.Name = "w" Then

													'' get value
													LneWgt = AttLne.InnerText

												End If

											Next

										End If

										'' get shape points
										Dim SngFrm As New Point3d(0 + (CofFrm / 12700), 0 - (RofFrm / 12700), 0)

										'' get shape points
										Dim SngTo As New Point3d(0 + (CofTo / 12700), 0 - (RofTo / 12700), 0)

										'' get shape type
										Dim PrsGem As Xml.XmlNode = ShpPrp("a:prstGeom")

										'' check if defined
										If PrsGem IsNot Nothing Then

											'' get type name
											ShpGeo = PrsGem.Attributes("prst").InnerText

										End If

										'' get text
										Dim TxtPrp As Xml.XmlNode = ChlNod("xdr:txBody")

										'' get text property
										If TxtPrp IsNot Nothing Then

											'' get paragraph
											Dim TxtPar As Xml.XmlNode = TxtPrp("a:p")

											'' interrogate nodes
											For Each NodPar As Xml.XmlNode In TxtPrp

												'' check type
												Select Case NodPar.Name

													' TxtStr collects the text of each a:p paragraph
													' of the text body. TxtLin separately takes the
													' text of the first paragraph's first run.
													Case "a:bodyPr"

														'' ignore

													Case "a:r"

														'' ignore

													Case "a:p"

														'' interrogate nodes
														For Each NodTxt As Xml.XmlNode In NodPar

														Next

														'' get node text
														TxtStr.Add(NodPar.InnerText)

												End Select

											Next

											'' get run properties
											Dim RunPrp As Xml.XmlNode = TxtPar("a:r")

											'' check for run properties
											If RunPrp IsNot Nothing Then

												'' get text property
												Dim RunTxt As Xml.XmlNode = RunPrp("a:t")

												'' check for text property
												If RunTxt IsNot Nothing Then

													'' get text
													TxtLin = RunTxt.InnerText

												End If

											End If

										End If

										'' check shape found
										If SupExtStrings.IsValid(ShpGeo) And ShpTyp.Contains(ShpGeo.ToUpper) Then

											'' create shape bounds
											Dim MyzExt As Extents3d = New Extents3d
											' Extents normalise the two corners, so the shape
											' outlines below do not depend on flip order. Only the
											' right triangle checks FlpHrz.
											MyzExt.AddPoint(SngFrm)
											MyzExt.AddPoint(SngTo)

											'' check shape type
											Select Case ShpGeo.ToUpper

												' Entry layout is "PL,colour,width,T" followed by
												' x,y pairs. The width is the line weight converted
												' from EMU, and the diamond's points run top, right,
												' bottom, left.
												Case "DIAMOND"

													'' create polyline
													Dim MyzPlr As String = "PL," & ShpCol & ","

													'' add width
													MyzPlr &= SupExtStrings.ToInteger(LneWgt) / 12700 & ",T,"

													'' add shape
													MyzPlr &= SupExtPoint3d.ToStringXY(New Point3d(SupExtExtents3d.Center(MyzExt).X,
																								   MyzExt.MaxPoint.Y,
																								   0),
																					   "0.00") & ","

													'' add shape
													MyzPlr &= SupExtPoint3d.ToStringXY(New Point3d(MyzExt.MaxPoint.X,
																								   SupExtExtents3d.Center(MyzExt).Y,
																								   0),
																					   "0.00") & ","

													'' add shape
													MyzPlr &= SupExtPoint3d.ToStringXY(New Point3d(SupExtExtents3d.Center(MyzExt).X,
																								   MyzExt.MinPoint.Y,
																								   0),
																					   "0.00") & ","

													'' add shape
													MyzPlr &= SupExtPoint3d.ToStringXY(New Point3d(MyzExt.MinPoint.X,
																								   SupExtExtents3d.Center(MyzExt).Y,
																								   0),
																					   "0.00")

													'' add to list
													RetVal.VecLst.Add(item:=MyzPlr)

												' An ellipse is emitted only when the Variance test
												' on height against width is under 50. The donut
												' radii are fixed at 0.0 and 5.0 whatever the
												' shape's size.
												Case "ELLIPSE"

													'' check aspect
													If SupGenDouble.Variance(SupExtExtents3d.Height(MyzExt),
																			 SupExtExtents3d.Width(MyzExt)) < 50 Then

														'' create donut
														Dim MyzDon As String = "DO,"

														'' add color
														MyzDon &= ShpCol & ","

														'' add center
														MyzDon &= SupExtPoint3d.ToStringXY(SupExtExtents3d.Center(MyzExt),
																						   "0.00") & ","

														'' add radii
														MyzDon &= "0.0,5.0"

														'' add entry
														RetVal.VecLst.Add(item:=MyzDon)

													End If

												' Without a horizontal flip the right angle is at
												' the lower right; with it, the right angle is at
												' the lower left.
												Case "RTTRIANGLE"

													'' create solid
													Dim MyzSol As String = "SO,"

													'' add color
													MyzSol &= ShpCol & ","

													'' test for flip
													If Not FlpHrz Then

														'' add lower left
														MyzSol &= SupExtPoint3d.ToStringXY(SupExtExtents3d.LowerLeft(MyzExt),
																						   "0.00") & ","

														'' add upper right
														MyzSol &= SupExtPoint3d.ToStringXY(SupExtExtents3d.UpperRight(MyzExt),
																						   "0.00") & ","

														'' add lower right
														MyzSol &= SupExtPoint3d.ToStringXY(SupExtExtents3d.LowerRight(MyzExt),
																						   "0.00") & ","

													Else

														'' add lower left
														MyzSol &= SupExtPoint3d.ToStringXY(SupExtExtents3d.LowerLeft(MyzExt),
																						   "0.00") & ","

														'' add upper left
														MyzSol &= SupExtPoint3d.ToStringXY(SupExtExtents3d.UpperLeft(MyzExt),
																						   "0.00") & ","

														'' add lower right
														MyzSol &= SupExtPoint3d.ToStringXY(SupExtExtents3d.LowerRight(MyzExt),
																						   "0.00") & ","

													End If

													'' append to list
													RetVal.VecLst.Add(item:=MyzSol)

												' The triangle is the top centre, the lower right
												' and the lower left, joined as a polyline.
												Case "TRIANGLE"

													'' create polyline
													Dim MyzPlr As String = "PL," & ShpCol & ","

													'' add width
													MyzPlr &= SupExtStrings.ToInteger(LneWgt) / 12700 & ",T,"

													'' add shape
													MyzPlr &= SupExtPoint3d.ToStringXY(New Point3d(SupExtExtents3d.Center(MyzExt).X,
																								   MyzExt.MaxPoint.Y,
																								   0),
																					   "0.00") & ","

													'' add shape
													MyzPlr &= SupExtPoint3d.ToStringXY(New Point3d(MyzExt.MaxPoint.X,
																								   MyzExt.MinPoint.Y,
																								   0),
																					   "0.00") & ","

													'' add shape
													MyzPlr &= SupExtPoint3d.ToStringXY(New Point3d(MyzExt.MinPoint.X,
																								   MyzExt.MinPoint.Y,
																								   0),
																					   "0.00")

													'' add to list
													RetVal.VecLst.Add(item:=MyzPlr)

											End Select

											'' check for text
											If SupExtStrings.IsValid(TxtLin) Then

												'' create text entry
												Dim MyzTxt As String = "TL," & ShpCol & ","

												'' add height
												MyzTxt &= "5,"

												'' add height/width
												MyzTxt &= "10.0,0.0,0.0,"

												'' add position
												MyzTxt &= SupExtPoint3d.ToStringXY(SupExtExtents3d.Center(MyzExt),
																				   "0.00") & ","

												'' add content
												MyzTxt &= TxtLin

												'' publish text
												RetVal.VecLst.Add(item:=MyzTxt)

											End If

										Else

											'' presume connector line
											If LneTyp IsNot Nothing AndAlso LneTyp.HasChildNodes Then

												'' interrogate nodes
												For Each ChlLne As Xml.XmlNode In LneTyp.ChildNodes

													'' interrogate remaining children
													Select Case ChlLne.LocalName

														' Arrow head attributes are read by local name, so
														' any namespace prefix works.
														Case "headEnd"

															'' get attributes
															If ChlLne.Attributes.Count > 0 Then

																'' interrogate arrow specific attributes
																For Each ArwAtt As Xml.XmlAttribute In ChlLne.Attributes

																	'' select by name
																	Select Case ArwAtt.LocalName

																		Case "type"

																			'' get type
																			LneSty = ArwAtt.InnerText.ToUpper

																		' Only the first letter is kept, for example "med"
																		' becomes "M" and "sm" becomes "S". SymbolGen gives
																		' the larger size only to "M".
																		Case "len"

																			'' get length
																			HedLen = ArwAtt.InnerText.ToUpper.Substring(0, 1)

																		Case "w"

																			'' get width
																			HedWid = ArwAtt.InnerText.ToUpper.Substring(0, 1)

																	End Select

																Next

															End If

														Case "solidFill"

															'' get color
															ShpCol = ChlLne.FirstChild.Attributes("val").InnerText
															' The hex sRGB value is mapped to the closest
															' indexed colour. That index then replaces "0" for
															' the arrowheads and the leader line.
															ShpCol = SupExtColorAcd.ClosestACI(SupExtColorSys.Hex2Color(ShpCol)).ToString

														Case "tailEnd"

															'' check for attributes
															If ChlLne.Attributes.Count > 0 Then

																'' interrogate arrow specific attributes
																For Each ArwAtt As Xml.XmlAttribute In ChlLne.Attributes

																	'' select by name
																	Select Case ArwAtt.LocalName

																		Case "type"

																			'' get type
																			TalSty = ArwAtt.InnerText.ToUpper

																		Case "len"

																			'' get length
																			TalLen = ArwAtt.InnerText.ToUpper.Substring(0, 1)

																		Case "w"

																			'' get width
																			TalWid = ArwAtt.InnerText.ToUpper.Substring(0, 1)

																	End Select

																Next

															End If

													End Select

												Next

											End If

											'' create working values
											Dim HedFrm As Point3d = SngFrm
											' When an end has an arrowhead, that end of the line
											' is pulled 1.5 units toward the other end. The
											' arrowhead itself is still drawn at the original
											' point. The tail end is measured toward the possibly
											' already shortened head.
											Dim TalTxt As Point3d = SngTo

											'' check for start arrow type
											If SupExtStrings.IsValid(LneSty) Then

												'' add a segment to build polygon
												HedFrm = SupGenMath.PntPolar(HedFrm, SupGenMath.Azimuth(HedFrm, TalTxt), 1.5, Double.MinValue)

												'' create symbol
												RetVal.VecLst.Add(item:=SymbolGen(SymNam:=LneSty, SymLen:=HedLen, SymWid:=HedWid, SymCol:=ShpCol, SymPnt:=SngFrm, BakPnt:=SngTo))

											End If

											'' check for end arrow type
											If SupExtStrings.IsValid(TalSty) Then

												'' add a segment to build polygon
												TalTxt = SupGenMath.PntPolar(TalTxt, SupGenMath.Azimuth(TalTxt, HedFrm), 1.5, Double.MinValue)

												'' create symbol
												RetVal.VecLst.Add(item:=SymbolGen(SymNam:=TalSty, SymLen:=TalLen, SymWid:=TalWid, SymCol:=ShpCol, SymPnt:=SngTo, BakPnt:=SngFrm))

											End If

											' A connector that carries text becomes a text entry
											' spanning its width. Paragraphs are joined with the
											' MText paragraph break "\P", and no leader is drawn.
											If TxtStr.Count > 0 Then

												'' create new text entry
												Dim NewTxt As New TextData With {
													.InsHor = SngFrm.X,
													.InsVer = SngFrm.Y,
													.HgtVal = TxtHgt,
													.WidVal = Math.Abs(SngTo.X - SngFrm.X),
													.TxtStr = String.Join("\P", TxtStr.ToArray)
												}

												'' append to list
												RetVal.TxtLst.Add(item:=NewTxt)

											Else

												'' create leader entry
												Dim MyzLdr As String = "LL," & ShpCol & ","

												'' add start point
												MyzLdr &= SupExtPoint3d.ToStringXY(HedFrm, "0.00") & ","

												'' add end point
												MyzLdr &= SupExtPoint3d.ToStringXY(TalTxt, "0.00")

												'' add width
												If SupExtStrings.IsValid(LneWgt) Then

													'' set scale
													MyzLdr &= "," & SupExtStrings.ToInteger(LneWgt) / 12700

												End If

												'' save polyline
												RetVal.VecLst.Add(item:=MyzLdr)

											End If

										End If

									End If

							End Select

						Next

						'' increment progress meter
						SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

					Next

					'' stop progress meter
					SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

					'' empty doc
					XmlDoc.DocumentElement.RemoveAll()

				End If

			End Using

		End If

		'' return result
		Return RetVal

	End Function

	''' <summary>
	''' Keeps only the text after the last slash or backslash, for example "Pictures\Logo" becomes
	''' "Logo". With no separator the index is -1, so the whole name is kept.
	''' </summary>
	Private Function LeafName(PicNam As String) As String

		'' keep only the final name segment
		Return PicNam.Substring(PicNam.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)

	End Function

	''' <summary>
	''' The address has no sheet and no "$" signs, for example "B12". It is only unique within one
	''' sheet.
	''' </summary>
	Private Function Address(CelObj As IXLCell) As String

		'' create cell reference
		Address = CelObj.Address.ColumnLetter & CelObj.Address.RowNumber

	End Function

	''' <summary>
	''' MiddleCenter is used when the vertical or horizontal setting is not one of the cases below,
	''' for example Justify. With General alignment, numeric text goes right and other text goes
	''' left.
	''' </summary>
	Private Function Alignment(CelObj As IXLCell) As Integer

		'' set default
		Alignment = AttachmentPoint.MiddleCenter

		'' check vertical alignment
		If CelObj.Style.Alignment.Vertical = XLAlignmentVerticalValues.Bottom Then

			'' check horizontal property
			Select Case CelObj.Style.Alignment.Horizontal

				Case XLAlignmentHorizontalValues.Left

					Alignment = AttachmentPoint.BottomLeft

				Case XLAlignmentHorizontalValues.Center

					Alignment = AttachmentPoint.BottomCenter

				Case XLAlignmentHorizontalValues.Right

					Alignment = AttachmentPoint.BottomRight

				Case XLAlignmentHorizontalValues.General

					'' check for numeric
					Alignment = IIf(IsNumeric(CelObj.Value.ToString), AttachmentPoint.BottomRight, AttachmentPoint.BottomLeft)

			End Select

		ElseIf CelObj.Style.Alignment.Vertical = XLAlignmentVerticalValues.Center Then

			'' check horizontal property
			Select Case CelObj.Style.Alignment.Horizontal

				Case XLAlignmentHorizontalValues.Left

					Alignment = AttachmentPoint.MiddleLeft

				Case XLAlignmentHorizontalValues.Center

					Alignment = AttachmentPoint.MiddleCenter

				Case XLAlignmentHorizontalValues.Right

					Alignment = AttachmentPoint.MiddleRight

				Case XLAlignmentHorizontalValues.General

					'' check for numeric
					Alignment = IIf(IsNumeric(CelObj.Value.ToString), AttachmentPoint.MiddleRight, AttachmentPoint.MiddleLeft)

			End Select

		ElseIf CelObj.Style.Alignment.Vertical = XLAlignmentVerticalValues.Top Then

			'' check horizontal property
			Select Case CelObj.Style.Alignment.Horizontal

				Case XLAlignmentHorizontalValues.Left

					Alignment = AttachmentPoint.TopLeft

				Case XLAlignmentHorizontalValues.Center

					Alignment = AttachmentPoint.TopCenter

				Case XLAlignmentHorizontalValues.Right

					Alignment = AttachmentPoint.TopRight

				Case XLAlignmentHorizontalValues.General

					'' check for numeric
					Alignment = IIf(IsNumeric(CelObj.Value.ToString), AttachmentPoint.TopRight, AttachmentPoint.TopLeft)

			End Select

		End If

	End Function

	''' <summary>
	''' Returns Nothing rather than an empty list when no side has a border, so callers must test
	''' for Nothing. No workbook is passed, so theme border colours come out as 0.
	''' </summary>
	Private Function Borders(CelObj As IXLCell) As List(Of Border)

		'' create storage object
		Borders = New List(Of Border)

		'' check at least one border assigned
		If CelObj.Style.Border.TopBorder <> XLBorderStyleValues.None Then

			'' create object
			Dim RetVal As New Border With
				{
					.BrdTyp = "T",
					.BrdWgt = BorderWeight(CelObj.Style.Border.TopBorder),
					.BrdCol = ColorRGB(ChkCol:=CelObj.Style.Border.TopBorderColor, WrkBok:=Nothing)
				}

			'' append to list
			Borders.Add(item:=RetVal)

		End If

		'' check at least one border assigned
		If CelObj.Style.Border.BottomBorder <> XLBorderStyleValues.None Then

			'' create object
			Dim RetVal As New Border With
				{
					.BrdTyp = "B",
					.BrdWgt = BorderWeight(CelObj.Style.Border.BottomBorder),
					.BrdCol = ColorRGB(ChkCol:=CelObj.Style.Border.BottomBorderColor, WrkBok:=Nothing)
				}

			'' append to list
			Borders.Add(item:=RetVal)

		End If

		'' check at least one border assigned
		If CelObj.Style.Border.LeftBorder <> XLBorderStyleValues.None Then

			'' create object
			Dim RetVal As New Border With
				{
					.BrdTyp = "L",
					.BrdWgt = BorderWeight(CelObj.Style.Border.LeftBorder),
					.BrdCol = ColorRGB(ChkCol:=CelObj.Style.Border.LeftBorderColor, WrkBok:=Nothing)
				}

			'' append to list
			Borders.Add(item:=RetVal)

		End If

		'' check at least one border assigned
		If CelObj.Style.Border.RightBorder <> XLBorderStyleValues.None Then

			'' create object
			Dim RetVal As New Border With
				{
					.BrdTyp = "R",
					.BrdWgt = BorderWeight(CelObj.Style.Border.RightBorder),
					.BrdCol = ColorRGB(ChkCol:=CelObj.Style.Border.RightBorderColor, WrkBok:=Nothing)
				}

			'' append to list
			Borders.Add(item:=RetVal)

		End If

		'' check for empty list
		Borders = IIf((Borders.Count > 0), Borders, Nothing)

	End Function

	''' <summary>
	''' Any style other than hair, thin, medium or thick, such as dashed or double, gives weight 0.
	''' </summary>
	Private Function BorderWeight(BrdVal As XLBorderStyleValues) As Byte

		'' evaluate value
		Select Case BrdVal

			Case XLBorderStyleValues.Hair, XLBorderStyleValues.Thin

				'' thin
				Return 1

			Case XLBorderStyleValues.Medium

				'' medium
				Return 2

			Case XLBorderStyleValues.Thick

				'' thick
				Return 3

			Case Else

				'' default
				Return 0

		End Select

	End Function

	''' <summary>
	''' Example: 28 gives (27 Mod 26) = 1, which is "B", then (28 - 1) \ 26 = 1, which is "A", so
	''' the result is "AB". Zero or a negative number returns an empty string.
	''' </summary>
	Function ColumnLetter(ColNum As Integer) As String

		'' implementation of microsoft's own formula
		Dim tNum As Integer : tNum = ColNum
		Dim tVal As Integer : tVal = 0

		'' initialize value
		ColumnLetter = String.Empty

		'' check for valid number
		While (tNum > 0)

			'' get remainder
			tVal = (tNum - 1) Mod 26

			'' add remainder as character
			ColumnLetter = Chr(65 + tVal).ToString & ColumnLetter

			'' integer divide
			tNum = (tNum - tVal) \ 26

		End While

	End Function

	''' <summary>
	''' Theme colours are resolved only when a workbook is supplied; otherwise they stay 0. White
	''' (16777215) is also returned as 0.
	''' </summary>
	Private Function ColorRGB(ChkCol As XLColor, WrkBok As XLWorkbook) As Long

		'' assume null case
		ColorRGB = 0

		'' create color object
		Dim WrkCol As Color

		'' check for direct color
		If ChkCol.ColorType = XLColorType.Color Then

			'' return value
			ColorRGB = SupExtColorSys.ToRGBValue(ChkCol.Color)

			'' check for indexed color
		ElseIf ChkCol.ColorType = XLColorType.Indexed Then

			'' return matched color number
			ColorRGB = SupExtColorSys.ToRGBValue(XLColor.FromIndex(ChkCol.Indexed).Color)

			'' check for theme color and valid workbook
		ElseIf ChkCol.ColorType = XLColorType.Theme AndAlso WrkBok IsNot Nothing Then

			' There is no Catch here, so an exception from the theme lookup reaches the caller.
			Try

				'' get other values
				Dim ColThe As Double = ChkCol.ThemeTint
				Dim ColSel As XLThemeColor = ChkCol.ThemeColor

				'' select base color
				Select Case ColSel

					Case XLThemeColor.Accent1

						WrkCol = WrkBok.Theme.Accent1.Color

					Case XLThemeColor.Accent2

						WrkCol = WrkBok.Theme.Accent2.Color

					Case XLThemeColor.Accent3

						WrkCol = WrkBok.Theme.Accent3.Color

					Case XLThemeColor.Accent4

						WrkCol = WrkBok.Theme.Accent4.Color

					Case XLThemeColor.Accent5

						WrkCol = WrkBok.Theme.Accent5.Color

					Case XLThemeColor.Accent6

						WrkCol = WrkBok.Theme.Accent6.Color

					Case XLThemeColor.Background1

						WrkCol = WrkBok.Theme.Background1.Color

					Case XLThemeColor.Background2

						WrkCol = WrkBok.Theme.Background2.Color

					Case XLThemeColor.FollowedHyperlink

						WrkCol = WrkBok.Theme.FollowedHyperlink.Color

					Case XLThemeColor.Hyperlink

						WrkCol = WrkBok.Theme.Hyperlink.Color

					Case XLThemeColor.Text1

						WrkCol = WrkBok.Theme.Text1.Color

					Case XLThemeColor.Text2

						WrkCol = WrkBok.Theme.Text2.Color

				End Select

				'' return value
				ColorRGB = SupExtColorSys.ToRGBValue(SupExtColorSys.ApplyTint(WrkCol, ColThe))

			Finally

				'' do nothing

			End Try

		End If

		'' protect against white
		If ColorRGB = 16777215 Then ColorRGB = 0

	End Function

	''' <summary>
	''' Only Double values with one of the listed built-in format ids are reformatted. Other ids and
	''' other value types keep the raw value text, and any exception leaves whatever had been set so
	''' far.
	''' </summary>
	Private Function Formatted(CelObj As IXLCell) As String

		'' set default value
		Formatted = ""

		Try

			'' set formatted
			Formatted = CelObj.Value

			'' check if double
			If CelObj.Value.GetType Is GetType(Double) Then

				'' get value
				Dim DblTmp As Double = CType(CelObj.Value, Double)

				'' assess output format
				Select Case CelObj.Style.NumberFormat.NumberFormatId

					Case 0

						'' General =  No specific format
						Formatted = DblTmp.ToString
						Return Formatted

					Case 1

						'0 =  0
						Formatted = DblTmp.ToString("0")
						Return Formatted

					Case 2

						'0.00 =  0.00
						Formatted = DblTmp.ToString("0.00")
						Return Formatted

					Case 3

						'#,##0 =  #,##0
						Formatted = DblTmp.ToString("#,##0")
						Return Formatted

					Case 4

						'#,##0.00 =  #,##0.00
						Formatted = DblTmp.ToString("#,##0.00")
						Return Formatted

					Case 9

						'0% =  0%
						Formatted = DblTmp.ToString("0%")
						Return Formatted

					Case 10

						'0.00% =  0.00%
						Formatted = DblTmp.ToString("0.00%")
						Return Formatted

					Case 11

						'0.00E+00  =  0.00E+00
						Formatted = DblTmp.ToString("0.00E+00")
						Return Formatted

					Case 12

						'# ?/? =  # ?/?
						Formatted = DblTmp.ToString("# ?/?")
						Return Formatted

					Case 13

						'# ??/?? =  # ??/??
						Formatted = DblTmp.ToString("# ??/??")
						Return Formatted

					Case 14

						'd/m/yyyy =  dd/mm/yyyy
						Formatted = DblTmp.ToString("d/m/yyyy")
						Return Formatted

					Case 15

						'd-mmm-yy =  dd/mmm/yy
						Formatted = DblTmp.ToString("d-mmm-yy")
						Return Formatted

					Case 16

						'd-mmm =	dd-mmm
						Formatted = DblTmp.ToString("d-mmm")
						Return Formatted

					Case 17

						'mmm-yy =  mmm-yy
						Formatted = DblTmp.ToString("mmm-yy")
						Return Formatted

					Case 18

						'h:mm tt =  hh:mm AM/PM
						Formatted = DblTmp.ToString("h:mm tt")
						Return Formatted

					Case 19

						'h:mm:ss tt =  hh:mm:ss AM/PM
						Formatted = DblTmp.ToString("h:mm:ss tt")
						Return Formatted

					Case 20

						'H:mm =  hh:mm
						Formatted = DblTmp.ToString("H:mm")
						Return Formatted

					Case 21

						'H:mm:ss =  hh:mm:ss
						Formatted = DblTmp.ToString("H:mm:ss")
						Return Formatted

					Case 22

						'm/d/yyyy H:mm =	 m/d/yyyy hh:mm
						Formatted = DblTmp.ToString("m/d/yyyy H:mm")
						Return Formatted

					Case 37

						'#,##0 ;(#,##0) =  #,##0 ;(#,##0)
						Formatted = DblTmp.ToString("#,##0 ;(#,##0)")
						Return Formatted

					Case 38

						'#,##0 ;[Red](#,##0) =  #,##0 ;(#,##0)
						Formatted = DblTmp.ToString("#,##0 ;(#,##0)")
						Return Formatted

					Case 39

						'#,##0.00;(#,##0.00) =  #,##0.00;(#,##0.00)
						Formatted = DblTmp.ToString("#,##0.00;(#,##0.00)")
						Return Formatted

					Case 40

						'#,##0.00;[Red](#,##0.00)  =  #,##0.00;(#,##0.00)
						Formatted = DblTmp.ToString("#,##0.00;(#,##0.00)")
						Return Formatted

					Case 45

						'mm:ss
						Formatted = DblTmp.ToString("mm:ss")
						Return Formatted

					Case 46

						'[h]:mm:ss
						Formatted = DblTmp.ToString("[h]:mm:ss")
						Return Formatted

					Case 47

						'mmss.0
						Formatted = DblTmp.ToString("mmss.0")
						Return Formatted

					Case 48

						'##0.0E+0
						Formatted = DblTmp.ToString("##0.0E+0")
						Return Formatted

					' There is no Return here, but control still reaches the end with this value
					' set.
					Case 49

						'@ =  No specific format
						Formatted = DblTmp.ToString()

				End Select

			End If

		Catch ex As System.Exception

		End Try

	End Function

	''' <summary>
	''' Replaces the contents of the shared XmlDoc. The named entry must exist in the archive. With
	''' no resolver, external entities and DTDs are not fetched while loading.
	''' </summary>
	Private Sub LoadXmlFile(CurZip As ZipFile, SubFil As String)

		'' get zip entry
		Dim ZipEnt As ZipEntry = CurZip.Item(fileName:=SubFil)

		'' create memory stream
		Dim SrcStr As Stream = New MemoryStream()

		'' extract to into memory stream
		ZipEnt.Extract(SrcStr)

		'' reset stream position
		SrcStr.Seek(0, SeekOrigin.Begin)

		'' do not resolve external entities
		XmlDoc.XmlResolver = Nothing

		'' load document
		XmlDoc.Load(SrcStr)

	End Sub

	''' <summary>
	''' Builds an arrowhead at SymPnt pointing away from BakPnt. Length "M" gives a base of 5.0 and
	''' a height of 4.0; anything else gives 2.5 and 2.0. "OVAL" and unknown names return an empty
	''' string, which the caller still adds to the vector list.
	''' </summary>
	Private Function SymbolGen(SymNam As String, SymLen As String, SymWid As String, SymCol As String, SymPnt As Point3d, BakPnt As Point3d) As String

		'' create return variable
		SymbolGen = ""

		'' create scale
		Dim SymBse As Double = IIf(SymLen = "M", 5.0, 2.5)
		Dim SymHgt As Double = IIf(SymLen = "M", 4.0, 2.0)

		'' branch by type
		Select Case SymNam

			Case "DIAMOND"

				'' create working object
				Dim MysPt1 As Point3d = SupGenMath.PntPolar(SymPnt, SupGenMath.Azimuth(SymPnt, BakPnt), SymBse, Double.MinValue)
				' The diamond's far tip is two base lengths back along the line. Its side points
				' sit half the height either side at one base length.
				Dim MysPt2 As Point3d = SupGenMath.PntPolar(SymPnt, SupGenMath.Azimuth(SymPnt, BakPnt), (SymBse * 2), Double.MinValue)
				Dim MysPt3 As Point3d = SupGenMath.PntPolar(MysPt1, SupGenMath.Azimuth(BakPnt, SymPnt) + 270, (SymHgt * 0.5), Double.MinValue)
				Dim MysPt4 As Point3d = SupGenMath.PntPolar(MysPt1, SupGenMath.Azimuth(BakPnt, SymPnt) + 90, (SymHgt * 0.5), Double.MinValue)

				'' build solid string
				SymbolGen = "SO," & SymCol & ","

				'' add first point
				SymbolGen &= SupExtPoint3d.ToStringXY(SymPnt, "0.00") & ","

				'' add second point
				SymbolGen &= SupExtPoint3d.ToStringXY(MysPt4, "0.00") & ","

				'' add third point
				SymbolGen &= SupExtPoint3d.ToStringXY(MysPt3, "0.00") & ","

				'' add fourth point
				SymbolGen &= SupExtPoint3d.ToStringXY(MysPt2, "0.00")

				Exit Select

			Case "OVAL"

				Exit Select

			Case "STEALTH"

				'' get shaft center
				Dim ArwBse As Point3d = SupGenMath.PntPolar(SymPnt, SupGenMath.Azimuth(SymPnt, BakPnt), SymBse, Double.MinValue)

				'' create shaft corners
				Dim MysPt1 As Point3d = SupGenMath.PntPolar(ArwBse, SupGenMath.Azimuth(BakPnt, SymPnt) + 270, (SymHgt * 0.5), Double.MinValue)
				Dim MysPt2 As Point3d = SupGenMath.PntPolar(ArwBse, SupGenMath.Azimuth(BakPnt, SymPnt) + 90, (SymHgt * 0.5), Double.MinValue)
				' This point is moved 2 units back toward the tip, which gives the stealth head
				' its notch.
				Dim MysPt3 As Point3d = SupGenMath.PntPolar(ArwBse, SupGenMath.Azimuth(BakPnt, SymPnt), 2, Double.MinValue)

				'' build solid string
				SymbolGen = "SO," & SymCol & ","

				'' add first point
				SymbolGen &= SupExtPoint3d.ToStringXY(SymPnt, "0.00") & ","

				'' add second point
				SymbolGen &= SupExtPoint3d.ToStringXY(MysPt2, "0.00") & ","

				'' add third point
				SymbolGen &= SupExtPoint3d.ToStringXY(MysPt1, "0.00") & ","

				'' add fourth point
				SymbolGen &= SupExtPoint3d.ToStringXY(MysPt3, "0.00")

				Exit Select

			Case "TRIANGLE"

				'' get shaft center
				Dim ArwBse As Point3d = SupGenMath.PntPolar(SymPnt, SupGenMath.Azimuth(SymPnt, BakPnt), SymBse, Double.MinValue)

				'' create shaft corners
				Dim MysPt1 As Point3d = SupGenMath.PntPolar(ArwBse, SupGenMath.Azimuth(BakPnt, SymPnt) + 270, (SymHgt * 0.5), Double.MinValue)
				Dim MysPt2 As Point3d = SupGenMath.PntPolar(ArwBse, SupGenMath.Azimuth(BakPnt, SymPnt) + 90, (SymHgt * 0.5), Double.MinValue)

				'' build solid string
				SymbolGen = "SO," & SymCol & ","

				'' add first point
				SymbolGen &= SupExtPoint3d.ToStringXY(SymPnt, "0.00") & ","

				'' add second point
				SymbolGen &= SupExtPoint3d.ToStringXY(MysPt2, "0.00") & ","

				'' add third point
				SymbolGen &= SupExtPoint3d.ToStringXY(MysPt1, "0.00")

				Exit Select

		End Select

	End Function

	''' <summary>
	''' Headers go on row 1 and data from row 2. RowCtr is used as the column index here. ShoRes
	''' opens the saved file with its associated application.
	''' </summary>
	Function ExportTable(DatTbl As DataTable,
						 XlsFil As String,
						 ShtNam As String,
						 Optional ShoRes As Boolean = False) As Boolean

		'' create workbook object
		Using WrkXls As Object = New XLWorkbook

			'' add worksheet
			Dim WrkSht As Object = WrkXls.Worksheets.Add(ShtNam)

				'' initialize counters
				Dim RowCtr As Integer
				Dim CelCtr As Integer

				'' create headers
				RowCtr = 1

				'' cycle columns
				For Each ColHed As DataColumn In DatTbl.Columns

					'' add header
					WrkSht.Cell(1, RowCtr).Value = ColHed.ColumnName
					WrkSht.Cell(1, RowCtr).Style.Font.Bold = True
					WrkSht.Cell(1, RowCtr).Style.Alignment.Horizontal = XLAlignmentHorizontalValues.Center

					'' increment
					RowCtr += 1

				Next

				'' initialize
				CelCtr = 2

				'' step through table
				For Each NewRow As DataRow In DatTbl.Rows

					'' step through columns
					For RowCtr = 0 To (DatTbl.Columns.Count - 1)

						'' copy value
						WrkSht.Cell(CelCtr, (RowCtr + 1)).Value = NewRow(RowCtr)

					Next

					CelCtr += 1

				Next

				'' adjust columns
				WrkSht.Columns.AdjustToContents()

			'' save and dispose of workbook
			WrkXls.SaveAs(XlsFil)

			'' set result
			ExportTable = True

		End Using

		'' check for show
		If ShoRes Then

			Process.Start(XlsFil)

		End If

	End Function

	''' <summary>
	''' Scans every cell returned by Cells() for the bounds and produces text like "Sheet1!B2:F20".
	''' This is the sheet!range form that GetRangeCells accepts.
	''' </summary>
	Function RangeString(WrkSht As IXLWorksheet) As String

		'' create locals
		Dim MinRow As Integer = Integer.MaxValue
		Dim MaxRow As Integer = Integer.MinValue
		Dim MinCol As Integer = Integer.MaxValue
		Dim MaxCol As Integer = Integer.MinValue

		For Each WrkCel As IXLCell In WrkSht.Cells()

			'' update bounds
			MinRow = Math.Min(MinRow, WrkCel.WorksheetRow.RowNumber)
			MaxRow = Math.Max(MaxRow, WrkCel.WorksheetRow.RowNumber)
			MinCol = Math.Min(MinCol, WrkCel.WorksheetColumn.ColumnNumber)
			MaxCol = Math.Max(MaxCol, WrkCel.WorksheetColumn.ColumnNumber)

		Next

		'' create range string
		RangeString = WrkSht.Name & "!"
		RangeString &= ColumnLetter(MinCol)
		RangeString &= MinRow.ToString & ":"
		RangeString &= ColumnLetter(MaxCol)
		RangeString &= MaxRow.ToString

	End Function

End Module
