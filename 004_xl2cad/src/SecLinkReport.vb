' Builds an HTML report of the XL2CAD links found in the active drawing and opens it. It walks the
' entities that sit directly in each layout twice. The first pass looks for block references whose
' definition name starts with "XL2CAD_" and that carry DSTP_XL2CAD xdata. The second pass looks
' for text and mtext that carry DSTP_XLIMPORT xdata. Each match becomes one table row, filled from
' its xdata by position. A third table is then started, and the Xrecords under the DSXLTOOL3EXP
' named dictionary are read before the page is closed, saved to the temp folder and handed to the
' shell.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices

Public Module SecLinkReport
    Sub GenReport()

        'Configure the Font
        Dim WebFont As String = "Arial"
        Dim FontSize As Integer = 9
        ' fontBold does not change text weight here; it only chooses the table border attribute in
        ' each table header, "1" when True and "0" otherwise.
        Dim fontBold As Boolean = True

        'Create string builder and assign base variables
        Dim sblReport As New System.Text.StringBuilder()
        ' The body style is fixed, while each table takes its font from WebFont and FontSize.
        sblReport.Append("<html><body style='font-family: Arial; font-size: 12'>")
        sblReport.Append("<title>XL2CAD Link List</title>")

        'Open the Transaction
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' Every object in this transaction is opened ForRead and nothing is committed, so the
        ' drawing is left unchanged when the Using block disposes it.
        Using xtransact As Transaction = db.TransactionManager.StartTransaction()
            'Open the Block Table
            Dim AcBlkTbl As BlockTable = db.BlockTableId.GetObject(OpenMode.ForRead)

            'Create the Table
            'start off with the links
            sblReport.AppendLine("<p><b>XL2CAD Tables</b></p>")
            ' Gives a 9-point Arial table with border="1" under the current settings.
            sblReport.AppendLine("<table style='font-family: " & WebFont & "; font-size: " & FontSize.ToString & "pt; border-collapse: collapse' border='" & IIf(fontBold, "1", "0") & "' bordercolor='#000000' cellpadding='3' cellspacing='3'>")
            sblReport.AppendLine("<th>Link Name</th>")
            sblReport.AppendLine("<th>File Path</th>")
            sblReport.AppendLine("<th>File Date</th>")

            'Step through the layout objects
            For Each ObjId As ObjectId In AcBlkTbl
                Dim BlkTblRtr As BlockTableRecord = xtransact.GetObject(ObjId, OpenMode.ForRead)
                ' The IsLayout filter skips ordinary block definitions, so only entities placed
                ' directly in model space or a paper space layout are visited, not those nested
                ' inside blocks.
                If BlkTblRtr.IsLayout Then
                    'Step through the items within the layouts
                    For Each entId As ObjectId In BlkTblRtr
                        Dim ent As Entity = xtransact.GetObject(entId, OpenMode.ForRead)
                        'Is the current object a block refrence?
                        If TypeOf ent Is BlockReference Then
                            Dim blkRef As BlockReference = ent
                            'Get the block name
                            Dim blkRtr As BlockTableRecord = CType(xtransact.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                            'Is the name of the current block what we expect
                            If blkRtr.Name.StartsWith("XL2CAD_") Then
                                'Get the xdata...
                                Dim ResBfr As ResultBuffer = ent.GetXDataForApplication("DSTP_XL2CAD")

                                'If the the xdata contains info, then ..
                                If Not ResBfr Is Nothing Then
                                    'Setup Counters
                                    Dim junkCounter As Integer = 0
                                    ' A new LinkDataType for each reference keeps one link's
                                    ' values from carrying into the next row.
                                    Dim Blklyr As New LinkDataType

                                    sblReport.AppendLine("<tr>")

                                    'Enumerate the link xdata #2
                                    For Each ResBuf As TypedValue In ResBfr
                                        Dim DxfCode As Integer
                                        DxfCode = ResBuf.TypeCode
                                        Dim DxfVal As Object
                                        DxfVal = ResBuf.Value

                                        ' Values are chosen by their position in the buffer, not
                                        ' by type code, and position 0 is the registered
                                        ' application name. Positions 2, 3, 4 and 5 fill FilAct,
                                        ' LnkOpt, LnkNam and OrgDat, and all other positions are
                                        ' skipped. For example, a 6-item buffer fills all four,
                                        ' while a 4-item buffer leaves LnkNam and OrgDat unset.
                                        Select Case junkCounter
                                            Case 2
                                                Blklyr.FilAct = DxfVal.ToString
                                            Case 3
                                                Blklyr.LnkOpt = DxfVal.ToString
                                            Case 4
                                                Blklyr.LnkNam = DxfVal.ToString
                                            Case 5
                                                Blklyr.OrgDat = DxfVal.ToString
                                        End Select

                                        ' The counter advances on every item, including skipped
                                        ' ones, so the positions stay aligned with the buffer.
                                        junkCounter = junkCounter + 1

                                    Next

                                    ' The cells follow the header order of name, path and date.
                                    ' HtmlEncode keeps characters such as < or & in paths from
                                    ' breaking the markup.
                                    sblReport.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(Blklyr.LnkNam) & "</td>")
                                    sblReport.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(Blklyr.FilAct) & "</td>")
                                    sblReport.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(Blklyr.OrgDat) & "</td>")
                                    sblReport.AppendLine("</tr>")

                                End If

                            End If
                        End If
                    Next
                End If
            Next

            '...now add annotation
            sblReport.AppendLine("</table>")
            ' The second table lists imported text annotation, using the same three columns.
            sblReport.AppendLine("<p><b>XL2CAD Annotation</b></p>")
            sblReport.AppendLine("<table style='font-family: " & WebFont & "; font-size: " & FontSize.ToString & "pt; border-collapse: collapse' border='" & IIf(fontBold, "1", "0") & "' bordercolor='#000000' cellpadding='3' cellspacing='3'>")
            sblReport.AppendLine("<th>Link Name</th>")
            sblReport.AppendLine("<th>File Path</th>")
            sblReport.AppendLine("<th>File Date</th>")

            'Step through the layout objects
            For Each ObjId As ObjectId In AcBlkTbl
                Dim BlkTblRtr As BlockTableRecord = xtransact.GetObject(ObjId, OpenMode.ForRead)
                If BlkTblRtr.IsLayout = True Then

                    'Step through the items within the layouts
                    For Each entId As ObjectId In BlkTblRtr
                        Dim ent As Entity = xtransact.GetObject(entId, OpenMode.ForRead)
                        'Is the current object text or mtext?
                        If TypeOf ent Is MText Or TypeOf ent Is DBText Then

                            'Check the xdata
                            If Not ent.GetXDataForApplication("DSTP_XLIMPORT") Is Nothing Then
                                'If the the xdata contains info, then ..
                                Dim ResBfr As ResultBuffer = ent.GetXDataForApplication("DSTP_XLIMPORT")
                                If Not ResBfr Is Nothing Then
                                    'Setup Counters
                                    Dim junkCounter As Integer = 0
                                    Dim Blklyr As New LinkDataType

                                    sblReport.AppendLine("<tr>")

                                    'Enumerate the link xdata #2
                                    For Each ResBuf As TypedValue In ResBfr
                                        Dim DxfCode As Integer
                                        DxfCode = ResBuf.TypeCode
                                        Dim DxfVal As Object
                                        DxfVal = ResBuf.Value

                                        ' This uses the same positional layout as the block pass,
                                        ' except that position 3 is not read for annotation.
                                        Select Case junkCounter
                                            Case 2
                                                Blklyr.FilAct = DxfVal.ToString
                                            Case 4
                                                Blklyr.LnkNam = DxfVal.ToString
                                            Case 5
                                                Blklyr.OrgDat = DxfVal.ToString
                                        End Select

                                        junkCounter = junkCounter + 1
                                    Next

                                    sblReport.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(Blklyr.LnkNam) & "</td>")
                                    sblReport.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(Blklyr.FilAct) & "</td>")
                                    sblReport.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(Blklyr.OrgDat) & "</td>")
                                    sblReport.AppendLine("</tr>")

                                End If

                            End If

                        End If
                    Next
                End If
            Next

            '...finally add unknown annotation
            sblReport.AppendLine("</table>")
            sblReport.AppendLine("<p><b>XL2CAD Annotation</b></p>")
            ' The third table gets the same headers. Its rows would come from the dictionary read
            ' below.
            sblReport.AppendLine("<table style='font-family: " & WebFont & "; font-size: " & FontSize.ToString & "pt; border-collapse: collapse' border='" & IIf(fontBold, "1", "0") & "' bordercolor='#000000' cellpadding='3' cellspacing='3'>")
            sblReport.AppendLine("<th>Link Name</th>")
            sblReport.AppendLine("<th>File Path</th>")
            sblReport.AppendLine("<th>File Date</th>")

            ' The named objects dictionary is the root for application dictionaries. Contains is
            ' checked first, so GetAt only runs for an entry that exists.
            Dim NOD As DBDictionary = xtransact.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead)
            'Enumerate Access Data
            If NOD.Contains("DSXLTOOL3EXP") Then
                'Enumerate the Dictionary Items
                Using xtoolDic As DBDictionary = xtransact.GetObject(NOD.GetAt("DSXLTOOL3EXP"), OpenMode.ForRead)
                    For Each xtemp As DBDictionaryEntry In xtoolDic
                        ' Each entry is opened as an Xrecord, with erased objects excluded, and
                        ' its Data values are enumerated.
                        Dim xr As Xrecord = xtransact.GetObject(xtoolDic.GetAt(xtemp.Key), OpenMode.ForRead, False)
                        'Enumerate Contents
                        For Each rb As TypedValue In xr.Data
                            Dim DxfCode As Int16
                            DxfCode = rb.TypeCode
                            Dim DxfVal As Object
                            DxfVal = rb.Value
                        Next
                    Next
                End Using
            End If

            sblReport.AppendLine("</table>")

        End Using

        'Close everything
        sblReport.Append("</font>")
        ' The finished page is written to tempfile.htm in the temp folder, which overwrites the
        ' previous report, and then opened with the system's default handler for .htm files.
        sblReport.Append("</body></html>")

        'Save the report to a temporary file
        System.IO.File.WriteAllText(System.IO.Path.GetTempPath & "tempfile.htm", sblReport.ToString)

        'Open the report
        Process.Start(System.IO.Path.GetTempPath & "tempfile.htm")
    End Sub
End Module
