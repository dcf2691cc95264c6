Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Public Module SecAttrExpImp

    ''' <summary>
    ''' Pairs an insert with its insertion point so the list can be sorted by position.
    ''' </summary>
    Private Structure VecPnt
        Dim NodOid As ObjectId
        Dim NodPnt As Autodesk.AutoCAD.Geometry.Point3d
    End Structure

    ''' <summary>
    ''' Orders inserts top to bottom, then left to right: higher Y comes first, and on equal Y the
    ''' smaller X comes first. Points (0,10), (5,2) and (1,2) sort as (0,10), (1,2), (5,2). Z is
    ''' ignored, and only exactly equal X and Y tie.
    ''' </summary>
    Private Function CompNode(ByVal RecOne As VecPnt, ByVal RecTwo As VecPnt) As Integer
        If RecOne.NodPnt.X = RecTwo.NodPnt.X AndAlso RecOne.NodPnt.Y = RecTwo.NodPnt.Y Then
            Return 0
        ElseIf RecOne.NodPnt.Y > RecTwo.NodPnt.Y Then
            Return -1
        ElseIf RecOne.NodPnt.Y = RecTwo.NodPnt.Y AndAlso RecOne.NodPnt.X < RecTwo.NodPnt.X Then
            Return -1
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Exports the attributes of picked inserts of one block into the active sheet, one row per
    ''' insert and one column per tag. The filter admits only INSERT entities, so each pick casts to
    ''' BlockReference.
    ''' </summary>
    Public Sub Export()
        ' Set the AutoCAD line help file
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), msXL2CADExport)
        ' Get Registry Name
        Dim ImpRegName = "BlkAttExp"
        ' 1) Filter for specific type (only Block Inserts) in ModelSpace
        Dim lType As New List(Of TypedValue)
        ' Add Blocks To The Filter
        lType.Add(New TypedValue(DxfCode.Start, "INSERT"))
        ' Notify
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Select Blocks w/Attributes ...", True)
        ' Make a SelectionFilter
        Dim lFilt = New SelectionFilter(lType.ToArray())
        ' Get Block Inserts From User
        Dim lBlock = SupExtEditor.ActEdt.GetSelection(lFilt)
        ' 4) If OK Process The Pick
        If lBlock.Status = PromptStatus.OK Then
            ' Ask For Header Row
            Dim lHdrPro = New PromptKeywordOptions(vbCrLf & "DS> Include Header Row:")
            ' Yes No
            lHdrPro.Keywords.Add("Yes")
            ' The answer saved by the previous run is the default, and every accepted answer is
            ' saved for the next run.
            lHdrPro.Keywords.Add("No")
            ' Set The Default
            lHdrPro.Keywords.Default = CStr( _
                SupExtRegistry.RegGetValue("XL2CAD", ImpRegName, "HdrRow", "Yes"))
            ' Allow User To Go None
            lHdrPro.AllowNone = True
            ' Get The User Input
            Dim lHdrRes = SupExtEditor.ActEdt.GetKeywords(lHdrPro)
            ' Process If OK Or Keyword
            If lHdrRes.Status = PromptStatus.OK Or lHdrRes.Status = PromptStatus.Keyword Then
                ' Save New Value
                SupExtRegistry.RegPutValue("XL2CAD", ImpRegName, "HdrRow", lHdrRes.StringResult)
                ' Block Name
                Dim lBlkNam = ""
                ' Turns True once any insert's name differs from the first insert's name. The
                ' export then runs only when every pick shares one block name.
                Dim lBlkOnl = False
                ' Make A List
                Dim lList = New List(Of VecPnt)
                ' Start A Transaction
                Using lTrans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    ' Collect The Inserts
                    For Each lItem In lBlock.Value.GetObjectIds()
                        ' Get The Block Reference
                        Dim lBrfDbo = DirectCast(lItem.GetObject(OpenMode.ForRead), BlockReference)
                        ' Set The Name
                        lBlkNam = IIf(lBlkNam = "", lBrfDbo.Name, lBlkNam)
                        ' Process Only If Matching Block Name
                        lBlkOnl = IIf(lBrfDbo.Name = lBlkNam, lBlkOnl, True)
                        ' Make A Record
                        Dim lVecPnt = New VecPnt()
                        ' Add It's Name
                        lVecPnt.NodOid = lBrfDbo.ObjectId
                        ' Set The Point
                        lVecPnt.NodPnt = lBrfDbo.Position
                        ' Store It
                        lList.Add(lVecPnt)
                    Next lItem
                    ' Commit Changes
                    lTrans.Commit()
                End Using ' Transaction
                ' Sanity Check
                If lBlkOnl = False Then
                    ' Attach To Running EXCEL
                    Dim lApp As Object
                    Try
                        lApp = GetObject(, "Excel.Application")
                    Catch lEx As System.Exception
                        MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation, "XL2CAD Block Export")
                        Return
                    End Try
                    ' Get The ActiveSheet
                    Dim lSht = lApp.ActiveSheet
                    ' Get The Selection
                    Dim lSel = lApp.Selection
                    ' Get The Calculation Mode
                    Dim lCal = lApp.Calculation
                    ' Any exception inside lands in the Catch, for example a sheet name Excel
                    ' rejects. Cells written before the failure stay in the sheet.
                    Try
                        ' Set The Name Of The Sheet To The Block Name
                        lSht.Name = lBlkNam
                        ' The selection's top-left cell anchors the header and data rows.
                        Dim lRow = CInt(lSel.Row)
                        Dim lCol = CInt(lSel.Column)
                        ' Hide UI
                        lApp.Calculation = -4135
                        lApp.ScreenUpdating = False
                        ' Blocks user input while values are written through ActiveCell, since
                        ' each write first moves the active cell.
                        lApp.Interactive = False
                        lApp.DisplayAlerts = False
                        ' Sort By The Picks
                        lList.Sort(AddressOf CompNode)
                        ' Start A Transaction
                        Using lTrans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                            ' Iterate Block Defs For Name
                            Dim lId = SupExtDatabase.ActDbs.BlockTableId
                            ' Get Block Definition
                            lId = CType(lId.GetObject(OpenMode.ForRead), BlockTable).Item(lBlkNam)
                            ' Use Rec Data
                            Dim lLis As List(Of String) = SupExtBlockRec.TagList( _
                                CType(lId.GetObject(OpenMode.ForRead), BlockTableRecord))
                            ' Row offset for the data rows. With the selection at row 5 and a
                            ' header, the tags go on row 5 and the first insert on row 6. Without
                            ' a header, the first insert goes on row 5.
                            Dim lInc = 0
                            ' Header cells hold the definition's tags in TagList order. Each data
                            ' row uses the same column for each tag, so a tag an insert lacks
                            ' leaves that cell empty and without a comment.
                            If lHdrRes.StringResult = "Yes" Then
                                ' Iterate Attributes
                                For lIdx = 0 To lLis.Count() - 1
                                    ' Get The Handle Cell
                                    lApp.Cells(lRow + 0, lCol + lIdx).Activate()
                                    ' Turn OFF Automatic Alignment
                                    lApp.ActiveCell.HorizontalAlignment = -4108
                                    ' Place The Tag
                                    lApp.ActiveCell.Value = lLis(lIdx)
                                Next
                                ' Set Offset
                                lInc = 1
                            End If
                            ' Iterate All Selected Inserts
                            For lIdx = 0 To lList.Count() - 1
                                ' Get The List Item
                                Dim lVecPnt = lList(lIdx)
                                ' Get The List Of Attributes
                                Dim lTagTxt = SupExtBlockRef.GetAttributes( _
                                        DirectCast(lVecPnt.NodOid.GetObject(OpenMode.ForRead), BlockReference))
                                ' Iterate Each Attribute For This Insert
                                For lPosIdx = 0 To lLis.Count() - 1
                                    ' Make Sure Its In The List
                                    If lTagTxt.ContainsKey(lLis(lPosIdx)) = True Then
                                        ' Get The Handle Cell
                                        lApp.Cells(lRow + lIdx + lInc, lCol + lPosIdx).Activate()
                                        ' Place The Value
                                        lApp.ActiveCell.Value = lTagTxt(lLis(lPosIdx))
                                        ' Place A Note With The HandleID, replacing one left by an
                                        ' earlier export
                                        If lApp.ActiveCell.Comment IsNot Nothing Then lApp.ActiveCell.Comment.Delete()
                                        lApp.ActiveCell.AddComment( _
                                            SupExtObjectId.HandleString(lVecPnt.NodOid) & _
                                            "¦" & lLis(lPosIdx))
                                    End If
                                Next lPosIdx
                            Next lIdx
                            ' Commit Changes
                            lTrans.Commit()
                        End Using ' Transaction
                        ' Every used column is widened before the row AutoFit, so rows are sized
                        ' against wide columns. The column AutoFit afterwards narrows them to
                        ' their contents.
                        For lIdx As Integer = 1 To CInt(lSht.UsedRange.Columns.Count())
                            lSht.UsedRange.Columns(lIdx).ColumnWidth = 100
                        Next
                        ' This replaces the user's selection, and the column AutoFit below acts on
                        ' it.
                        lApp.ActiveSheet.UsedRange.Select()
                        lApp.ActiveSheet.UsedRange.Rows.AutoFit()
                        lApp.Selection.Columns.AutoFit()
                    Catch lEx As System.Exception
                        ' Returning from the Catch still runs the Finally, so Excel's settings are
                        ' restored.
                        MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation, "XL2CAD Block Export")
                        Return
                    Finally
                        ' Show UI
                        lApp.DisplayAlerts = True
                        lApp.Interactive = True
                        ' Calculation returns to the mode Excel had before.
                        lApp.Calculation = lCal
                        lApp.ScreenUpdating = True
                        ' Release COM Objects
                        lSel = Nothing
                        lSht = Nothing
                        lApp = Nothing
                    End Try
                Else
                    MsgBox("Select inserts of only one block type!", MsgBoxStyle.Exclamation)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Highlights the insert named by the handle in the active cell's comment. A cell without a
    ''' comment throws and ends in the "not ready" message.
    ''' </summary>
    Public Sub Highlight()
        ' Prime Exception Catch
        Try
            ' Attach To Running EXCEL
            Dim lApp = GetObject(, "Excel.Application")
            ' Get Comment
            Dim lCell = CStr(lApp.ActiveCell.Comment.Text)
            ' Sanity Check
            If lCell.Length > 0 AndAlso lCell.Contains("¦") = True Then
                ' Split Handle / Tag
                Dim lArr = lCell.Split("¦"c)
                ' Get ObjectID
                Dim lId = SupExtObjectId.ObjMix2Oid(lArr(0))
                ' Sanity Check
                If lId.IsValid = True Then
                    ' Start A Transaction
                    Using lTrans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                        ' Get The Block Reference
                        Dim lBrfDbo = DirectCast(lId.GetObject(OpenMode.ForWrite), BlockReference)
                        ' Small Object (Via Compare) Highlight
                        lBrfDbo.Highlight()
                        ' Notify
                        Dim lMsg = "Object (" & lArr(0) & ") Highlighted ... Press Any Key"
                        ' Pause
                        Dim lPro = New PromptStringOptions(vbCrLf & lMsg)
                        ' Waits for any input so the highlight stays visible. The answer, even a
                        ' cancel, is ignored and Unhighlight still runs.
                        SupExtEditor.ActEdt.GetString(lPro)
                        ' Small Object (Via Compare) UnHighlight
                        lBrfDbo.Unhighlight()
                        ' Commit Changes
                        lTrans.Commit()
                    End Using ' Transaction
                End If
            End If
        Catch lEx As System.Exception
            MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation, "XL2CAD Block Highlight")
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Writes the selected cells back to the inserts named in their comments. Only cells whose
    ''' comment holds ¦ are taken.
    ''' </summary>
    Public Sub Recall()
        ' Prime Exception Catch
        Try
            ' Create A List
            Dim lList = New List(Of String)()
            ' Attach To Running EXCEL
            Dim lApp = GetObject(, "Excel.Application")
            Dim lSht = lApp.ActiveSheet
            Dim lSel = lApp.Selection
            Dim lRowCnt = CInt(lSel.Rows.Count())
            Dim lColCnt = CInt(lSel.Columns.Count())
            ' Start Counter
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Retrieving Data", lRowCnt * lColCnt)
            ' Collect Values
            For lRow = 0 To lRowCnt - 1
                ' Extract Each Column Value
                For lCol = 0 To lColCnt - 1
                    ' Get Cell Values
                    Dim lCel = lSel(lRow + 1, lCol + 1)
                    ' Text is the displayed string, so the cell's formatted text, not its raw
                    ' value, is what reaches the attribute.
                    Dim lVal = CStr(lCel.Text)
                    If lCel.Comment Is Nothing = False Then
                        Dim lCom = CStr(lCel.Comment.Text())
                        If lCom.Length > 0 AndAlso lCom.Contains("¦") = True Then
                            ' Each entry becomes handle¦tag¦value from Export's handle¦tag
                            ' comment, so the split below always yields at least three parts.
                            lList.Add(lCom & "¦" & lVal)
                        End If
                    End If
                    ' Bump The Progress Bar
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                Next lCol
            Next lRow
            ' Stop Counter
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
            ' Release COM Object
            lSel = Nothing
            ' Sanity Check
            If lList.Count() > 0 Then
                ' Start Counter
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Updating Inserts", lList.Count)
                ' Each entry runs in its own transaction, so entries already committed stay in the
                ' drawing if a later one throws into the Catch.
                For Each lLin In lList
                    Dim lArr = lLin.Split(New Char() {"¦"c}, 3)
                    Dim lTag = lArr(1)
                    Dim lVal = lArr(2)
                    ' A handle that does not resolve in this drawing is skipped without a message.
                    Dim lId = SupExtObjectId.ObjMix2Oid(lArr(0))
                    ' Sanity Check
                    If lId.IsValid = True Then
                        ' Start A Transaction
                        Using lTrans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                            Dim lBrfDbo = DirectCast(lId.GetObject(OpenMode.ForWrite), BlockReference)
                            Dim lAttDic = SupExtBlockRef.GetAttributes(lBrfDbo)
                            ' A tag the insert does not carry is skipped. Otherwise the whole
                            ' attribute set is written back with that one value changed.
                            If lAttDic.ContainsKey(lTag) = True Then
                                lAttDic(lTag) = lVal
                                SupExtBlockRef.SetAttributes(lBrfDbo, lAttDic)
                            End If
                            ' Commit Changes
                            lTrans.Commit()
                        End Using ' Transaction
                    End If
                    ' Bump The Progress Bar
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                Next lLin
                ' Stop Counter
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
            Else
                ' No selected cell carried a comment holding ¦.
                MsgBox("Nothing to Process", MsgBoxStyle.Exclamation, "XL2CAD Block Import")
            End If
        Catch lEx As System.Exception
            MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation, "XL2CAD Block Import")
            Return
        End Try
    End Sub
End Module
