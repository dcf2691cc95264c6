' Builds an HTML report of the spreadsheet links recorded in the active drawing and opens it.
' Within one read transaction it walks the entities owned directly by every layout twice. The
' first pass finds block references to blocks named with the XL2CAD_ prefix that carry DSTP_XL2CAD
' xdata. The second finds text and multiline text that carry DSTP_XLIMPORT xdata. Each match adds
' one row holding link name, file path and file date, taken from fixed xdata positions. It then
' walks the xrecords under DSXLTOOL3EXP in the named objects dictionary before closing a third
' table, and writes the markup to a fixed temp file, which it starts.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Colors
Imports Teigha.Runtime
Imports Teigha.Geometry

Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Public Module SecLinkReport
    Sub GenReport()
        ' These three settings style the font and borders of every report table; a True border
        ' setting becomes border='1'.
        Dim strTextBoxFamily As String = "Arial"
        Dim intTextBoxSize As Integer = 9
        Dim boolTextBoxBorder As Boolean = True
        Dim myHtml As StringBuilder = New StringBuilder()
        myHtml.Append("<html><body style='font-family: Arial; font-size: 12'>")
        myHtml.Append("<title>XL2CAD Link List</title>")
        Dim oDoc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim oDbs As Database = oDoc.Database

        Using xlTrans As Transaction = oDbs.TransactionManager.StartTransaction()
            Dim xlBlkTbl As BlockTable = oDbs.BlockTableId.GetObject(OpenMode.ForRead)
            myHtml.AppendLine("<p><b>XL2CAD Tables</b></p>")
            myHtml.AppendLine("<table style='font-family: " + strTextBoxFamily + "; font-size: " + intTextBoxSize.ToString + "pt; border-collapse: collapse' border='" & IIf(boolTextBoxBorder, "1", "0") & "' bordercolor='#000000' cellpadding='3' cellspacing='3'>")
            myHtml.AppendLine("<th>Link Name</th>")
            myHtml.AppendLine("<th>File Path</th>")
            myHtml.AppendLine("<th>File Date</th>")
            For Each xlBlkId As ObjectId In xlBlkTbl
                Dim xlBlkDef As BlockTableRecord = xlTrans.GetObject(xlBlkId, OpenMode.ForRead)
                ' Only layout blocks are scanned, so references nested inside other block
                ' definitions are not listed.
                If xlBlkDef.IsLayout Then
                    For Each xlObjId As ObjectId In xlBlkDef
                        Dim xlEnt As Entity = xlTrans.GetObject(xlObjId, OpenMode.ForRead)
                        If TypeOf (xlEnt) Is BlockReference Then
                            Dim xlBlock As BlockReference = xlEnt
                            ' The reference's definition is opened to test its name, since the
                            ' XL2CAD_ prefix belongs to the block definition rather than to the
                            ' reference.
                            Dim xlDataBlock As BlockTableRecord = xlTrans.GetObject(xlBlock.BlockTableRecord, OpenMode.ForRead)
                            If xlDataBlock.Name.StartsWith("XL2CAD_") Then
                                ' Blocks with the prefix but no DSTP_XL2CAD xdata get no row.
                                Dim myBuff As ResultBuffer = xlEnt.GetXDataForApplication("DSTP_XL2CAD")
                                If Not myBuff Is Nothing Then
                                    Dim myCount As Integer = 0
                                    Dim myData As LinkDataType = Nothing
                                    myHtml.AppendLine("<tr>")
                                    ' Fields are picked by position in the buffer, counting 0 from
                                    ' its first value: positions 2 to 5 are copied, and 0, 1 and
                                    ' anything past 5 are passed over. The type code is not
                                    ' consulted, so the order of the xdata alone decides which
                                    ' field gets a value.
                                    For Each tv As TypedValue In myBuff
                                        Dim typ As Int16 = tv.TypeCode
                                        Dim val As Object = tv.Value
                                        Select Case myCount
                                            Case 2
                                                myData.FilAct = val.ToString()
                                            Case 3
                                                myData.LnkOpt = val.ToString()
                                            Case 4
                                                myData.LnkNam = val.ToString()
                                            Case 5
                                                myData.OrgDat = val.ToString()
                                        End Select
                                        myCount += 1
                                    Next
                                    ' Values are HTML-encoded so characters such as < or & in a
                                    ' name or path do not break the markup; cells always go out as
                                    ' name, path, date, whatever the xdata order.
                                    myHtml.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(myData.LnkNam) & "</td>")
                                    myHtml.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(myData.FilAct) & "</td>")
                                    myHtml.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(myData.OrgDat) & "</td>")
                                    myHtml.AppendLine("</tr>")
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            myHtml.AppendLine("</table>")
            myHtml.AppendLine("<p><b>XL2CAD Annotation</b></p>")
            myHtml.AppendLine("<table style='font-family: " + strTextBoxFamily + "; font-size: " + intTextBoxSize.ToString + "pt; border-collapse: collapse' border='" & IIf(boolTextBoxBorder, "1", "0") & "' bordercolor='#000000' cellpadding='3' cellspacing='3'>")
            myHtml.AppendLine("<th>Link Name</th>")
            myHtml.AppendLine("<th>File Path</th>")
            myHtml.AppendLine("<th>File Date</th>")
            ' This second pass repeats the layout walk; entity type decides which of the two
            ' tables a match can appear in.
            For Each xlBlkId As ObjectId In xlBlkTbl
                Dim xlBlkDef As BlockTableRecord = xlTrans.GetObject(xlBlkId, OpenMode.ForRead)
                If xlBlkDef.IsLayout Then
                    For Each xlObjId As ObjectId In xlBlkDef
                        Dim xlEnt As Entity = xlTrans.GetObject(xlObjId, OpenMode.ForRead)
                        ' Either text kind qualifies.
                        If TypeOf (xlEnt) Is MText Or TypeOf (xlEnt) Is DBText Then
                            ' DSTP_XLIMPORT xdata marks text as imported. The row is then read
                            ' from that application's xdata only.
                            If Not xlEnt.GetXDataForApplication("DSTP_XLIMPORT") Is Nothing Then
                                Dim myBuff As ResultBuffer = xlEnt.GetXDataForApplication("DSTP_XLIMPORT")
                                If Not myBuff Is Nothing Then
                                    Dim myCount As Integer = 0
                                    Dim myData As LinkDataType = Nothing
                                    myHtml.AppendLine("<tr>")
                                    ' Positions count from the start of the DSTP_XLIMPORT xdata.
                                    For Each tv As TypedValue In myBuff
                                        Dim typ As Int16 = tv.TypeCode
                                        Dim val As Object = tv.Value
                                        ' Unlike the block section, position 3 is not copied here.
                                        Select Case myCount
                                            Case 2
                                                myData.FilAct = val.ToString()
                                            Case 4
                                                myData.LnkNam = val.ToString()
                                            Case 5
                                                myData.OrgDat = val.ToString()
                                        End Select
                                        myCount += 1
                                    Next
                                    myHtml.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(myData.LnkNam) & "</td>")
                                    myHtml.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(myData.FilAct) & "</td>")
                                    myHtml.AppendLine("<td>" & System.Net.WebUtility.HtmlEncode(myData.OrgDat) & "</td>")
                                    myHtml.AppendLine("</tr>")
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            myHtml.AppendLine("</table>")
            myHtml.AppendLine("<p><b>XL2CAD Annotation</b></p>")
            myHtml.AppendLine("<table style='font-family: " + strTextBoxFamily + "; font-size: " + intTextBoxSize.ToString + "pt; border-collapse: collapse' border='" & IIf(boolTextBoxBorder, "1", "0") & "' bordercolor='#000000' cellpadding='3' cellspacing='3'>")
            myHtml.AppendLine("<th>Link Name</th>")
            myHtml.AppendLine("<th>File Path</th>")
            myHtml.AppendLine("<th>File Date</th>")
            ' The DSXLTOOL3EXP entry is checked with Contains before GetAt, so a drawing without
            ' it still gets the third table closed, with no rows.
            Dim xlNOD As DBDictionary = xlTrans.GetObject(oDbs.NamedObjectsDictionaryId, OpenMode.ForRead)
            If xlNOD.Contains("DSXLTOOL3EXP") Then
                Using xlSubDict As DBDictionary = xlTrans.GetObject(xlNOD.GetAt("DSXLTOOL3EXP"), OpenMode.ForRead)
                    For Each xlSubEntry As DBDictionaryEntry In xlSubDict
                        ' Each entry is reopened by its key to get its xrecord, and erased objects
                        ' are not opened.
                        Dim xlXRecord As Xrecord = xlTrans.GetObject(xlSubDict.GetAt(xlSubEntry.Key), OpenMode.ForRead, False)
                        For Each myTv As TypedValue In xlXRecord.Data
                            Dim typ As Int16 = myTv.TypeCode
                            Dim val As Object = myTv.Value
                            If typ = 301 Then
                            End If
                        Next
                    Next
                End Using
            End If
            myHtml.AppendLine("</table>")
        End Using
        myHtml.Append("</font>")
        myHtml.Append("</body></html>")
        ' Path.GetTempPath ends with a directory separator, so plain concatenation yields a valid
        ' path; the same file name is overwritten on every run.
        File.WriteAllText(Path.GetTempPath + "tempfile.htm", myHtml.ToString)
        ' The report is shown by starting the .htm file itself, leaving the choice of viewer to
        ' the system's file association.
        Process.Start(Path.GetTempPath + "tempfile.htm")
    End Sub
End Module
