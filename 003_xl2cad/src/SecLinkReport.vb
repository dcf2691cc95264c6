' Builds an HTML report of the Excel links stored in the active drawing and opens it in the
' default viewer. Every layout record, model space and paper spaces alike, is scanned twice. The
' first pass looks for block references named XL2CAD_... that carry DSTP_XL2CAD xdata, and the
' second looks for single-line and multiline text that carries DSTP_XLIMPORT xdata. Each match
' gives one table row. A third section looks up the DSXLTOOL3EXP dictionary among the named
' objects, and the whole page is assembled in one StringBuilder, written to a fixed temp file and
' then launched.
Imports IntelliCAD.ApplicationServices.Core
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.IO
Imports System.Net
Imports System.Text


Public Module SecLinkReport

    Public Sub GenReport()
        
			' These three settings feed only the style attributes of the three tables written
			' below.
			Dim FontName As String = "Arial" 'Font Name
			Dim FontSize As Integer = 9 'Font Size in Points
			Dim Border As Boolean = True

			Dim htma As New StringBuilder
			htma.Append("<html><body style='font-family: Arial; font-size: 12'>")
			htma.Append("<title>XL2CAD Link List</title>")

			'/ Cache the current active Database as dwg
			Dim dwg As Teigha.DatabaseServices.Database = _
			IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
			'/ Start a transaction
			Using tr As Transaction = dwg.TransactionManager.StartTransaction()
			'Table Tags
			Dim blt As BlockTable = DirectCast(dwg.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

			htma.AppendLine("<p><b>" & "XL2CAD Tables" & "</b></p>")
			htma.AppendLine("<table style='font-family: " & FontName & "; font-size: " & FontSize.ToString & _
				"pt; border-collapse: collapse' border='" & IIf(Border, "1", "0") & _
				"' bordercolor='#000000' cellpadding='3' cellspacing='3'>")

            htma.AppendLine("<th>" & "Link Name" & "</th>")
            htma.AppendLine("<th>" & "File Path" & "</th>")
            htma.AppendLine("<th>" & "File Date" & "</th>")

            ' Both passes run in the same uncommitted transaction and open every block record and
            ' entity ForRead.
            For Each objId As ObjectId In blt
                Dim btr As BlockTableRecord = CType(tr.GetObject(objId, OpenMode.ForRead), BlockTableRecord)
                ' Only layout records are entered, so entities inside ordinary block definitions
                ' are not reported, and a link block nested inside another block is not found.
                If btr.IsLayout Then
                    For Each objId2 As ObjectId In btr
                        Dim ent As Entity = CType(tr.GetObject(objId2, OpenMode.ForRead), Entity)
                        If TypeOf ent Is BlockReference Then
							Dim blk As BlockReference = CType(ent,BlockReference)
							' A block reference carries no name of its own; the name comes from
							' opening the block definition it points at.
							Dim bref As String = CType(tr.GetObject(blk.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Name
							If bref.StartsWith("XL2CAD_") Then
								'Get Xdata
								Dim xda As ResultBuffer = ent.GetXDataForApplication("DSTP_XL2CAD")
								Dim ldt As New AppSupport.LinkDataType
								If xda IsNot Nothing Then
									'Will always start with DSTP_APPLICATION followed by the data
									Dim obj As Object ' Empty object
									Dim ctp As Integer = 0
									htma.AppendLine("<tr>")
									For Each rb As TypedValue In xda
										Dim typ As Integer = rb.TypeCode
										obj = rb.Value
										' Xdata is read by position, not by type code. Position 0
										' is the application name, 1 is skipped, 2 is the file
										' path, 3 is the link option, 4 is the link name and 5 is
										' the date, and later items are ignored. In a six-item
										' buffer, items 4, 2 and 5 fill the row's three cells in
										' that order.
										Select Case ctp
											Case 0
											Case 1
											Case 2
												ldt.FilAct = obj.ToString
											Case 3
												ldt.LnkOpt = obj.ToString
											Case 4
												ldt.LnkNam = obj.ToString
											Case 5
												ldt.OrgDat = obj.ToString
											Case Else
										End Select
										ctp += 1
									Next
									' Each value is HTML-encoded, so a path or name that contains
									' < or & cannot break the table markup.
									htma.AppendLine("<td>" & WebUtility.HtmlEncode(ldt.LnkNam) & "</td>")
									htma.AppendLine("<td>" & WebUtility.HtmlEncode(ldt.FilAct) & "</td>")
									htma.AppendLine("<td>" & WebUtility.HtmlEncode(ldt.OrgDat) & "</td>")
									htma.AppendLine("</tr>")
								End If
							End If
						End If
					Next
                End If
            Next

			htma.AppendLine("</table>")	

			htma.AppendLine("<p><b>" & "XL2CAD Annotation" & "</b></p>")
			htma.AppendLine("<table style='font-family: " & FontName & "; font-size: " & FontSize.ToString & _
				"pt; border-collapse: collapse' border='" & IIf(Border, "1", "0") & _
				"' bordercolor='#000000' cellpadding='3' cellspacing='3'>")

            htma.AppendLine("<th>" & "Link Name" & "</th>")
            htma.AppendLine("<th>" & "File Path" & "</th>")
            htma.AppendLine("<th>" & "File Date" & "</th>")

            For Each objId As ObjectId In blt
                Dim btr As BlockTableRecord = CType(tr.GetObject(objId, OpenMode.ForRead), BlockTableRecord)
                If btr.IsLayout Then
                    For Each objId2 As ObjectId In btr
                        Dim ent As Entity = CType(tr.GetObject(objId2, OpenMode.ForRead), Entity)
                        If TypeOf ent Is MText Or TypeOf ent Is DBText Then
                            'Get Xdata
							If ent.GetXDataForApplication("DSTP_XLIMPORT") IsNot Nothing Then
								' This reads only the DSTP_XLIMPORT group, so the positions below
								' count from that group's application name.
								Dim xda As ResultBuffer = ent.GetXDataForApplication("DSTP_XLIMPORT")
								Dim ldt As New AppSupport.LinkDataType
								If xda IsNot Nothing Then
									'Will always start with DSTP_APPLICATION followed by the data
									Dim obj As Object ' Empty object
									Dim ctp As Integer = 0
									htma.AppendLine("<tr>")
									For Each rb As TypedValue In xda
										Dim typ As Integer = rb.TypeCode
										obj = rb.Value
										' This uses the same positional layout as the block pass,
										' except that position 3 is stepped over and not stored.
										Select Case ctp
											Case 0
											Case 1
											Case 2
												ldt.FilAct = obj.ToString
											Case 3
											Case 4
												ldt.LnkNam = obj.ToString
											Case 5
												ldt.OrgDat = obj.ToString
											Case Else
										End Select
										ctp += 1
									Next
									htma.AppendLine("<td>" & WebUtility.HtmlEncode(ldt.LnkNam) & "</td>")
									htma.AppendLine("<td>" & WebUtility.HtmlEncode(ldt.FilAct) & "</td>")
									htma.AppendLine("<td>" & WebUtility.HtmlEncode(ldt.OrgDat) & "</td>")
									htma.AppendLine("</tr>")
								End If
							End If
                        End If
                    Next
                End If
            Next

			htma.AppendLine("</table>")	

			htma.AppendLine("<p><b>" & "XL2CAD Annotation" & "</b></p>")
			htma.AppendLine("<table style='font-family: " & FontName & "; font-size: " & FontSize.ToString & _
				"pt; border-collapse: collapse' border='" & IIf(Border, "1", "0") & _
				"' bordercolor='#000000' cellpadding='3' cellspacing='3'>")
	
			htma.AppendLine("<th>" & "Link Name" & "</th>")
			htma.AppendLine("<th>" & "File Path" & "</th>")
			htma.AppendLine("<th>" & "File Date" & "</th>")

			Dim namedObjectsDictionary As DBDictionary = _
				DirectCast(tr.GetObject(dwg.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
 
			' Contains is checked first because GetAt throws on a missing key.
			If namedObjectsDictionary.Contains("DSXLTOOL3EXP") Then
				Using expDict As DBDictionary = _
					DirectCast(tr.GetObject(namedObjectsDictionary.GetAt("DSXLTOOL3EXP"), OpenMode.ForRead), DBDictionary)

					For Each entry As DBDictionaryEntry In expDict
						Dim exp As ResultBuffer = DirectCast(tr.GetObject(expDict.GetAt(entry.Key), OpenMode.ForRead, False), Xrecord).Data
						For Each rb As TypedValue In exp
							Dim typ As Short = rb.TypeCode
							Dim subval As Object = rb.Value
						Next
					Next
				End Using
			End If

			htma.AppendLine("</table>")	

			End Using

			htma.Append("</font>")
			htma.Append("</body></html>")

			' Path.GetTempPath ends with a separator, so plain concatenation gives a valid path;
			' each run overwrites the same file.
			File.WriteAllText(Path.GetTempPath & "tempfile.htm", htma.ToString)

			' Process.Start on an .htm file opens it with whatever program the system associates
			' with that extension.
			Process.Start(Path.GetTempPath & "tempfile.htm")

    End Sub

End Module
