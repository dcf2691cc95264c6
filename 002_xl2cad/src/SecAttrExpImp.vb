' Moves block attribute values between AutoCAD and the running Excel instance, in both directions.
' Export writes one row per selected insert of a single block, one column per tag, and tags each
' cell with a comment of the insert's handle and tag joined by "¦". Highlight and Recall read
' those comments back. Highlight finds the insert behind the active cell, and Recall writes edited
' cell text into the matching attributes. Export must therefore run first, and the comment format
' it writes is the contract the other two depend on.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Public Module SecAttrExpImp

    ''' <summary>
    ''' Pairs an insert's ObjectId with its insertion point so that the list can be sorted by
    ''' position and still reach each insert.
    ''' </summary>
    Private Structure VecPnt
        Dim NodOid As ObjectId
        Dim NodPnt As Point3d
    End Structure

    ''' <summary>
    ''' Sort comparer for reading order: rows top to bottom (larger Y first), then left to right
    ''' within a row, with Z ignored. For example, (5,10) against (2,8) gives -1 because 10 &gt; 8,
    ''' so (5,10) comes first; (1,8) against (4,8) gives -1, and (4,8) against (1,8) falls through
    ''' to 1.
    ''' </summary>
    Private Function CompNode(ByVal RecOne As VecPnt, ByVal RecTwo As VecPnt) As Integer
        If RecOne.NodPnt.X = RecTwo.NodPnt.X AndAlso RecOne.NodPnt.Y = RecTwo.NodPnt.Y Then
            Return 0
        ElseIf RecOne.NodPnt.Y > RecTwo.NodPnt.Y Then
            Return -1
        ElseIf RecOne.NodPnt.Y = RecTwo.NodPnt.Y AndAlso RecOne.NodPnt.X < RecTwo.NodPnt.X Then
            Return -1
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Builds the sheet at Excel's current selection: an optional header row of tags, then one row
    ''' per insert in CompNode order.
    ''' </summary>
    Public Sub Export()
        SetCommandHelp(ActEdt, "")
        Dim AppNam = "BlkAttExp"
        Dim FltLst As New List(Of TypedValue)
        ' The filter limits the selection to block references, so each id cast to BlockReference
        ' below is an insert.
        FltLst.Add(New TypedValue(DxfCode.Start, "INSERT"))
        EchoString(ActEdt, "DS> Select Blocks w/Attributes ...", True)
        Dim FltSel = New SelectionFilter(FltLst.ToArray)
        Dim SelRes = ActEdt.GetSelection(FltSel)
        If SelRes.Status = PromptStatus.OK Then
            Dim PmtKey As New PromptKeywordOptions(vbCrLf + "DS> Include Header Row:")
            PmtKey.Keywords.Add("Yes")
            PmtKey.Keywords.Add("No")
            ' The header choice is remembered under the XL2CAD key, and the last answer becomes
            ' the default for the next run.
            PmtKey.Keywords.Default = RegGetValue("XL2CAD", AppNam, "HdrRow", "Yes")
            PmtKey.AllowNone = True
            Dim PmtKeyRes = ActEdt.GetKeywords(PmtKey)
            If PmtKeyRes.Status = PromptStatus.OK Or PmtKeyRes.Status = PromptStatus.None Then
                RegPutValue("XL2CAD", AppNam, "HdrRow", PmtKeyRes.StringResult)
                Dim BlkNam As String = ""
                Dim BlkVar As Boolean = False
                Dim BlkLst As New List(Of VecPnt)
                Using BlkTrs = ActDbs.TransactionManager.StartTransaction
                    For Each BlkId As ObjectId In SelRes.Value.GetObjectIds
                        Dim BlkRef As BlockReference = BlkId.GetObject(OpenMode.ForRead)
                        ' The first insert's name becomes the expected name. Any later insert with
                        ' another name sets BlkVar, and no export happens then: names A, A, B give
                        ' BlkVar = True.
                        BlkNam = IIf(BlkNam = "", BlkRef.Name, BlkNam)
                        BlkVar = IIf(BlkRef.Name = BlkNam, BlkVar, True)
                        Dim LstNod As VecPnt = New VecPnt
                        LstNod.NodOid = BlkRef.ObjectId
                        LstNod.NodPnt = BlkRef.Position
                        BlkLst.Add(LstNod)
                    Next
                    BlkTrs.Commit() ', not needed because we don't save down nothing change
                End Using
                ' Getting Excel only after the drawing is read means a missing Excel leaves
                ' nothing half written.
                If Not BlkVar Then
                    Dim XL As Object
                    Try
                        XL = GetObject(, "Excel.Application")
                    Catch Ex As Exception
                        MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation, "XL2CAD Block Export")
                        Return
                    End Try
                    Dim XLS = XL.ActiveSheet
                    Dim XLC = XL.Selection
                    Dim XLM = XL.Calculation
                    Dim IniRow As Integer
                    Dim IniCol As Integer
                    Try
                        ' The sheet is renamed to the block name, and the top-left cell of the
                        ' current selection anchors all output.
                        XLS.Name = BlkNam
                        IniRow = XLC.Row
                        IniCol = XLC.Column
                        ' Recalculation, redraw, input and alerts are switched off while cells are
                        ' written one by one. The Finally block always turns them back on, even
                        ' after a failure, with calculation in the mode Excel had before.
                        XL.Calculation = -4135 'xlCalculationManual
                        XL.ScreenUpdating = False
                        XL.Interactive = False
                        XL.DisplayAlerts = False
                        BlkLst.Sort(AddressOf CompNode)
                        Using BlkTrs = ActDbs.TransactionManager.StartTransaction
                            Dim BlkId As ObjectId = ActDbs.BlockTableId
                            Dim BlkTbl As BlockTable = BlkId.GetObject(OpenMode.ForRead)
                            ' Tags are taken from the block definition rather than from any one
                            ' insert, so every row shares the same column order.
                            BlkId = BlkTbl.Item(BlkNam)
                            Dim BlkRec As BlockTableRecord = BlkId.GetObject(OpenMode.ForRead)
                            Dim TagLst As List(Of String) = TagList(BlkRec)
                            ' HdrRow shifts data rows down by one when a header is written. With
                            ' the selection at row 5, column 3 and a header, the tags fill row 5
                            ' from column 3, and the first sorted insert lands on row 6.
                            Dim HdrRow As Integer = 0
                            If PmtKeyRes.StringResult = "Yes" Then
                                For AttNum As Integer = 0 To TagLst.Count - 1
                                    XL.Cells(IniRow + 0, IniCol + AttNum).Activate
                                    XL.ActiveCell.HorizontalAlignment = -4108 'xlCenter
                                    XL.ActiveCell.Value = TagLst.Item(AttNum)
                                Next
                                HdrRow = 1
                            End If
                            For BlkNod = 0 To BlkLst.Count - 1
                                Dim BlkRef As BlockReference = BlkLst.Item(BlkNod).NodOid.GetObject(OpenMode.ForRead)
                                Dim BlkAtt As Dictionary(Of String, String) = GetAttributes(BlkRef)
                                For AttNum As Integer = 0 To TagLst.Count - 1
                                    ' Tags an insert lacks leave their cell empty and uncommented,
                                    ' so Recall ignores those cells.
                                    If BlkAtt.ContainsKey(TagLst.Item(AttNum)) Then
                                        XL.Cells(IniRow + BlkNod + HdrRow, IniCol + AttNum).Activate
                                        XL.ActiveCell.Value = BlkAtt.Item(TagLst.Item(AttNum))
                                        ' Any old comment is cleared first, because AddComment on
                                        ' a cell that already has one would not replace it. The
                                        ' new comment holds handle¦tag, which Highlight and Recall
                                        ' split on "¦".
                                        XL.ActiveCell.ClearComments()
                                        XL.ActiveCell.AddComment(HandleString(BlkLst.Item(BlkNod).NodOid) + "¦" + TagLst.Item(AttNum))
                                    End If
                                Next AttNum
                            Next BlkNod
                            BlkTrs.Commit() ', not needed because we don't save down nothing change
                        End Using
                        ' Columns are widened first so that row heights are fitted against wide
                        ' columns, then the columns shrink to fit their content.
                        For ColInd As Integer = 1 To XLS.UsedRange.Columns.Count
                            XLS.UsedRange.Columns(ColInd).ColumnWidth = 100
                        Next
                        XL.ActiveSheet.UsedRange.Select
                        XL.ActiveSheet.UsedRange.Rows.AutoFit
                        XL.Selection.Columns.AutoFit
                    Catch Ex As Exception
                        MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation, "XL2CAD Block Export")
                    Finally
                        XL.DisplayAlerts = True 'Leave excel down in a user friendly state
                        XL.Interactive = True
                        XL.Calculation = XLM
                        XL.ScreenUpdating = True
                        XLC = Nothing
                        XLS = Nothing
                        XL = Nothing
                    End Try
                Else
                    MsgBox("Select inserts of only one block type!", MsgBoxStyle.Exclamation)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the active cell's comment to find its insert and keeps the insert highlighted until the
    ''' user answers a prompt.
    ''' </summary>
    Public Sub Highlight()
        Try
            Dim XL = GetObject(, "Excel.Application")
            Dim XLC = XL.ActiveCell.Comment
            Dim BlkCom As String = XLC.Text
            If BlkCom.Length > 0 AndAlso BlkCom.Contains("¦") Then
                Dim NodLst() As String = BlkCom.Split("¦"c)
                ' Only the handle part before "¦" is needed here; ObjMix2Oid turns it into an
                ' ObjectId, and a handle that does not resolve is skipped silently.
                Dim BlkOid As ObjectId = ObjMix2Oid(NodLst(0))
                If BlkOid.IsValid Then
                    Using BlkTrs = ActDbs.TransactionManager.StartTransaction
                        Dim BlkRef As BlockReference = BlkOid.GetObject(OpenMode.ForWrite)
                        BlkRef.Highlight()
                        Dim DmpMsg As String = "Object (" + NodLst(0) + ") Highlighted ... Press Any Key"
                        Dim PmtStr As New PromptStringOptions(vbCrLf + DmpMsg)
                        ' The prompt's answer is ignored. It only holds the highlight on screen
                        ' until the user responds, after which it is removed inside the same
                        ' transaction.
                        Dim PmtStrRes = ActEdt.GetString(PmtStr)
                        BlkRef.Unhighlight()
                        BlkTrs.Commit() ', not needed because we don't save down nothing change
                    End Using
                End If
            End If
            XL = Nothing
        Catch Ex As Exception
            MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation, "XL2CAD Block Highlight")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the text of every commented cell in Excel's selection back into the matching
    ''' attribute of the matching insert.
    ''' </summary>
    Public Sub Recall()
        Try
            Dim BlkLst As New List(Of String)
            Dim XL = GetObject(, "Excel.Application")
            Dim XLS = XL.ActiveSheet
            Dim XLC = XL.Selection
            Dim NumRow As Integer = XLC.Rows.Count
            Dim NumCol As Integer = XLC.Columns.Count
            ProgressInit(ActEdt, "Retrieving Data", NumRow)
            For RowInd As Integer = 0 To NumRow - 1
                For ColInd As Integer = 0 To NumCol - 1
                    ' Selection cells are 1-based relative to the selection's top-left corner, so
                    ' the 0-based loop indexes add 1.
                    Dim XLx As Object = XLC(RowInd + 1, ColInd + 1)
                    ' Text is the cell's displayed string, so a number formatted in Excel goes
                    ' back to the attribute as it appears on screen.
                    Dim BlkVal As String = XLx.Text
                    Dim BlkCom As Object = XLx.Comment
                    If Not BlkCom Is Nothing Then
                        Dim NodTxt As String = XLx.Comment.Text
                        If NodTxt.Length > 0 AndAlso NodTxt.Contains("¦") Then
                            ' Each entry is stored as handle¦tag¦value, so the later Split gives
                            ' three fields: 0 for the handle, 1 for the tag and 2 for the new
                            ' value.
                            BlkLst.Add(NodTxt + "¦" + BlkVal)
                        End If
                    End If
                    ProgressBump(ActEdt)
                Next ColInd
            Next RowInd
            ProgressStop(ActEdt)
            ' Excel references are dropped before the drawing is edited, so the update pass works
            ' only from the collected strings.
            XLC = Nothing
            XLS = Nothing
            XL = Nothing
            If BlkLst.Count > 0 Then
                ProgressInit(ActEdt, "Updating Inserts", BlkLst.Count)
                For Each BlkNod As String In BlkLst
                    Dim NodLst() As String = BlkNod.Split("¦"c)
                    Dim AttTag As String = NodLst(1)
                    Dim AttVal As String = NodLst(2)
                    Dim BlkOid As ObjectId = ObjMix2Oid(NodLst(0))
                    If BlkOid.IsValid Then
                        ' Each entry runs in its own transaction, so entries committed earlier
                        ' stay applied if a later one fails.
                        Using BlkTrs = ActDbs.TransactionManager.StartTransaction
                            Dim BlkRef As BlockReference = BlkOid.GetObject(OpenMode.ForWrite)
                            Dim BlkAtt As Dictionary(Of String, String) = GetAttributes(BlkRef)
                            ' Only a tag the insert still has is changed; a tag removed since
                            ' export is skipped rather than added.
                            If BlkAtt.ContainsKey(AttTag) Then
                                BlkAtt(AttTag) = AttVal
                                SetAttributes(BlkRef, BlkAtt)
                            End If
                            BlkTrs.Commit()
                        End Using
                    End If
                    ProgressBump(ActEdt)
                Next BlkNod
                ProgressStop(ActEdt)
            Else
                MsgBox("Nothing to Process", MsgBoxStyle.Exclamation, "XL2CAD Block Import")
            End If
        Catch Ex As Exception
            MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation, "XL2CAD Block Import")
        End Try
    End Sub

End Module
