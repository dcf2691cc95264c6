' Builds an HTML report of the Excel links recorded in the active drawing, writes it to a temp
' file and opens it. Within one transaction, it walks the entities of every layout block record
' twice. The first pass looks for references to blocks whose name starts with XL2CAD_ and reads
' their DSTP_XL2CAD xdata. The second pass looks for MText and DBText carrying DSTP_XLIMPORT
' xdata. Each match's xdata is read by position into a LinkDataType and emitted as a table row of
' link name, file path and date. A third table section then opens the DSXLTOOL3EXP entry of the
' named objects dictionary when that entry exists.
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

Public Module SecLinkReport

    Public Sub GenReport()
        ' Report to Temp File
        ' Font Face and Size

        Dim ReportFontFace As String = "Arial"
        Dim ReportFontSize As Integer = 9
        ' When this is True, each table gets border='1', and when it is False they get border='0';
        ' as set here, tables are always bordered.
        Dim frmStatusSchedule As Boolean = True

        Dim sbHTML As New System.Text.StringBuilder()
        sbHTML.Append("<html><body style='font-family: Arial; font-size: 12'>")
        sbHTML.Append("<title>XL2CAD Link List</title>")

        ' Set Initial Values
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

        ' One variable is shared by both passes, but it is replaced with a New LinkDataType for
        ' each matched entity, so no field carries over from an earlier row.
        Dim lnkData As LinkDataType

        Using tr As Transaction = db.TransactionManager.StartTransaction()

            Dim bt As BlockTable = db.BlockTableId.GetObject(OpenMode.ForRead)
            ' Updated for linked Blocks (Names without number)
            sbHTML.AppendLine("<p><b>XL2CAD Tables</b></p>")
            sbHTML.AppendLine("<table style='font-family: " & ReportFontFace _
                & "; font-size: " & ReportFontSize.ToString _
                & "pt; border-collapse: collapse' border='" & IIf(frmStatusSchedule, "1", "0") _
                & "' bordercolor='#000000' cellpadding='3' cellspacing='3'>")
            sbHTML.AppendLine("<th>Link Name</th>")
            sbHTML.AppendLine("<th>File Path</th>")
            sbHTML.AppendLine("<th>File Date</th>")

            ' Only layout block records (model and paper space) are scanned, so entities nested
            ' inside other block definitions are not reached.
            For Each btrId As ObjectId In bt
                Dim btr As BlockTableRecord = tr.GetObject(btrId, OpenMode.ForRead)
                If btr.IsLayout Then
                    For Each objId As ObjectId In btr
                        Dim obj As Entity = tr.GetObject(objId, OpenMode.ForRead)
                        If TypeOf obj Is BlockReference Then
                            Dim blk As BlockReference = obj
                            ' The reference only holds the id of its definition, which has to be
                            ' opened to test the block name.
                            Dim btr2 As BlockTableRecord = tr.GetObject(blk.BlockTableRecord, OpenMode.ForRead)
                            ' StartsWith here is case-sensitive, so a block named xl2cad_ in lower
                            ' case is skipped.
                            If btr2.Name.StartsWith("XL2CAD_") = True Then

                                ' This returns Nothing when the entity has no xdata under this
                                ' application name, and such references produce no row.
                                Dim db2 As ResultBuffer = obj.GetXDataForApplication("DSTP_XL2CAD")
                                If db2 IsNot Nothing Then
                                    ' Read the stuff just for output for now
                                    Dim iDb2 As Integer = 0
                                    lnkData = New LinkDataType
                                    sbHTML.AppendLine("<tr>")
                                    ' Values are taken by position in the buffer, counting from 0
                                    ' at the application name. Positions 2 to 5 hold file path,
                                    ' link option, link name and date, and positions 0 and 1 are
                                    ' ignored. If the buffer is shorter, the missing fields keep
                                    ' what New LinkDataType gave them.
                                    For Each rb As TypedValue In db2
                                        ' Use the switch structure here
                                        Dim iType As Short = rb.TypeCode
                                        Dim vData As Object = rb.Value
                                        Select Case iDb2
                                            Case 2
                                                lnkData.FilAct = vData.ToString
                                            Case 3
                                                lnkData.LnkOpt = vData.ToString
                                            Case 4
                                                lnkData.LnkNam = vData.ToString
                                            Case 5
                                                lnkData.OrgDat = vData.ToString
                                        End Select
                                        iDb2 += 1
                                    Next
                                    ' Names, paths and dates are HTML-encoded so that characters
                                    ' such as < or & in a file path cannot break the table markup.
                                    sbHTML.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(lnkData.LnkNam) & "</td>")
                                    sbHTML.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(lnkData.FilAct) & "</td>")
                                    sbHTML.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(lnkData.OrgDat) & "</td>")
                                    sbHTML.AppendLine("</tr>")
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            sbHTML.AppendLine("</table>")

            ' Updated for linked Annotation (Multiple Names)
            sbHTML.AppendLine("<p><b>XL2CAD Annotation</b></p>")
            sbHTML.AppendLine("<table style='font-family: " & ReportFontFace _
                & "; font-size: " & ReportFontSize.ToString _
                & "pt; border-collapse: collapse' border='" & IIf(frmStatusSchedule, "1", "0") _
                & "' bordercolor='#000000' cellpadding='3' cellspacing='3'>")
            sbHTML.AppendLine("<th>Link Name</th>")
            sbHTML.AppendLine("<th>File Path</th>")
            sbHTML.AppendLine("<th>File Date</th>")

            For Each btrId As ObjectId In bt
                Dim btr As BlockTableRecord = tr.GetObject(btrId, OpenMode.ForRead)
                If btr.IsLayout Then
                    For Each objId As ObjectId In btr
                        Dim obj As Entity = tr.GetObject(objId, OpenMode.ForRead)
                        ' Both single-line and multi-line text are accepted, because linked
                        ' annotation can be either kind.
                        If TypeOf obj Is MText Or TypeOf obj Is DBText Then
                            If obj.GetXDataForApplication("DSTP_XLIMPORT") IsNot Nothing Then
                                ' This buffer holds only the DSTP_XLIMPORT xdata, so the positions
                                ' below count from its application name, which is the first entry.
                                Dim db2 As ResultBuffer = obj.GetXDataForApplication("DSTP_XLIMPORT")
                                If db2 IsNot Nothing Then
                                    ' Read the stuff just for output for now
                                    Dim iDb2 As Integer = 0
                                    lnkData = New LinkDataType
                                    sbHTML.AppendLine("<tr>")
                                    For Each rb As TypedValue In db2
                                        ' Use the switch structure here
                                        Dim iType As Short = rb.TypeCode
                                        Dim vData As Object = rb.Value
                                        ' The same positions as for blocks are used, except that
                                        ' position 3 is not read for annotation, so LnkOpt stays
                                        ' unset.
                                        Select Case iDb2
                                            Case 2
                                                lnkData.FilAct = vData.ToString
                                            Case 4
                                                lnkData.LnkNam = vData.ToString
                                            Case 5
                                                lnkData.OrgDat = vData.ToString
                                        End Select
                                        iDb2 += 1
                                    Next
                                    sbHTML.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(lnkData.LnkNam) & "</td>")
                                    sbHTML.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(lnkData.FilAct) & "</td>")
                                    sbHTML.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(lnkData.OrgDat) & "</td>")
                                    sbHTML.AppendLine("</tr>")
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            sbHTML.AppendLine("</table>")


            sbHTML.AppendLine("<p><b>XL2CAD Annotation</b></p>")
            sbHTML.AppendLine("<table style='font-family: " & ReportFontFace _
                & "; font-size: " & ReportFontSize.ToString _
                & "pt; border-collapse: collapse' border='" & IIf(frmStatusSchedule, "1", "0") _
                & "' bordercolor='#000000' cellpadding='3' cellspacing='3'>")
            sbHTML.AppendLine("<th>Link Name</th>")
            sbHTML.AppendLine("<th>File Path</th>")
            sbHTML.AppendLine("<th>File Date</th>")
            ' Obsolete Link Read
            Dim nod As DBDictionary = tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead)
            ' GetAt is only reached once Contains has confirmed the key, so drawings without this
            ' dictionary skip the section and leave an empty table.
            If nod.Contains("DSXLTOOL3EXP") = True Then
                Using dbo As DBDictionary = tr.GetObject(nod.GetAt("DSXLTOOL3EXP"), OpenMode.ForRead)
                    For Each de As DBDictionaryEntry In dbo

                        ' Each dictionary entry is opened by its key as an Xrecord, which fails if
                        ' an entry there is some other object type.
                        Dim xr As Xrecord = tr.GetObject(dbo.GetAt(de.Key), OpenMode.ForRead, False)
                        For Each rb As TypedValue In xr.Data
                            Dim iType As Short = rb.TypeCode
                            Dim vData As Object = rb.Value
                            If iType = 301 Then
                            End If
                        Next
                    Next
                End Using
            End If
            sbHTML.AppendLine("</table>")
        End Using

        sbHTML.Append("</font>")
        sbHTML.Append("</body></html>")
        ' GetTempPath ends with a separator, so plain concatenation gives a full path, and the
        ' same file name is overwritten on every run.
        File.WriteAllText(Path.GetTempPath & "tempfile.htm", sbHTML.ToString)

        ' Starting a process on the file path hands it to the shell, which opens the report in the
        ' viewer associated with .htm files.
        Process.Start(Path.GetTempPath & "tempfile.htm")

    End Sub

End Module
