' Moves block attribute values between the drawing and an Excel instance that is already running,
' using cell comments as the link between a cell and an insert. Export writes the attributes of
' the selected inserts of one block into the active sheet, starting at the selected cell, and
' gives each filled cell a "handle¦tag" comment. Highlight reads that comment from the active cell
' and highlights the insert it names. Recall reads every commented cell in the selection and
' writes the cell text back into the matching attribute. Each routine opens its own transactions
' on the active database.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Module SecAttrExpImp
    ''' <summary>
    ''' Pairs an insert's id with its insertion point, so the list can be sorted by position without
    ''' losing the id.
    ''' </summary>
    Private Structure VecPnt
        Dim NodOid As ObjectId
        Dim NodPnt As Point3d
    End Structure
    ''' <summary>
    ''' Orders by Y descending, then X ascending: top row first, left to right. (0,10) against (5,2)
    ''' gives -1 because 10 &gt; 2; (1,3) against (4,3) gives -1 because the Y values match and 1
    ''' &lt; 4. Coordinates are compared exactly, so Y values that differ only slightly count as
    ''' separate rows.
    ''' </summary>
    Private Function CompNode(RecOne As VecPnt, RecTwo As VecPnt) As Integer
        If (RecOne.NodPnt.X = RecTwo.NodPnt.X) AndAlso (RecOne.NodPnt.Y = RecTwo.NodPnt.Y) Then Return 0
        If RecOne.NodPnt.Y > RecTwo.NodPnt.Y Then Return -1
        If (RecOne.NodPnt.Y = RecTwo.NodPnt.Y) AndAlso (RecOne.NodPnt.X < RecTwo.NodPnt.X) Then Return -1
        Return 1
    End Function 'compare VecPnts
    ''' <summary>
    ''' Stops without touching Excel if either the selection or the header prompt is cancelled.
    ''' </summary>
    Public Sub Export()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim SupKey As String = "BlkAttExp"
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Blocks w/Attributes ...", True)
        Dim AttFlt As New Bricscad.EditorInput.SelectionFilter({New Teigha.DatabaseServices.TypedValue(0, "INSERT")})
        Dim AttSel As Bricscad.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(AttFlt)
        If AttSel.Status = Bricscad.EditorInput.PromptStatus.OK Then
            Dim AtrOpt As New Bricscad.EditorInput.PromptKeywordOptions(vbCrLf & "DS> Include Header Row:")
            ' The last answer saved under HdrRow is offered as the default keyword.
            AtrOpt.Keywords.Add("Yes") : AtrOpt.Keywords.Add("No") : AtrOpt.Keywords.Default = SupExtRegistry.RegGetValue("XL2CAD", SupKey, "HdrRow", "Yes") : AtrOpt.AllowNone = True
            Dim AtrRes As Bricscad.EditorInput.PromptResult = SupExtEditor.ActEdt.GetKeywords(AtrOpt)
            If AtrRes.Status = Bricscad.EditorInput.PromptStatus.OK Or AtrRes.Status = Bricscad.EditorInput.PromptStatus.Keyword Then
                ' Saves the answer so that the next export offers it again.
                SupExtRegistry.RegPutValue("XL2CAD", SupKey, "HdrRow", AtrRes.StringResult)
                Dim BlkHit As String = ""
                Dim HitOne As Boolean = False
                Dim VecLst As New List(Of VecPnt) : Dim VecRec As VecPnt
                Using MyTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    For Each BlkOid As ObjectId In AttSel.Value.GetObjectIds
                        Dim HitRef As BlockReference = BlkOid.GetObject(OpenMode.ForRead)
                        ' BlkHit keeps the first insert's name, and HitOne turns True as soon as
                        ' any other name appears and then stays True. For names A, A, B it ends
                        ' True, and the message at the Else branch is shown.
                        BlkHit = IIf(BlkHit = "", HitRef.Name, BlkHit)
                        HitOne = IIf(HitRef.Name = BlkHit, HitOne, True)
                        VecRec = New VecPnt : VecRec.NodOid = HitRef.ObjectId : VecRec.NodPnt = HitRef.Position
                        VecLst.Add(VecRec)
                    Next
                    ' This transaction only collects ids and positions and modifies nothing.
                    MyTrs.Commit()
                End Using
                If Not HitOne Then
                    Dim ExcObj As Object = Nothing
                    Dim ActShe As Object = Nothing : Dim ActSel As Object = Nothing : Dim ExcCal As Object = Nothing
                    Try
                        ' GetObject with no path attaches to a running Excel and throws if there
                        ' is none, which sends control to the Catch. ExcCal keeps the current mode
                        ' so the Finally can restore it.
                        ExcObj = GetObject(, "Excel.Application") : ExcCal = ExcObj.Calculation
                        ActShe = ExcObj.ActiveSheet : ActSel = ExcObj.Selection
                        ActShe.Name = BlkHit
                        ' The top-left cell of the current selection is the anchor for the header
                        ' and all data.
                        Dim StrRow As Integer = ActSel.Row : Dim StrCol As Integer = ActSel.Column
                        ' -4135 sets manual calculation; the Finally restores the mode found at
                        ' the start and the other flags even when the export fails.
                        ExcObj.Calculation = -4135 : ExcObj.ScreenUpdating = False : ExcObj.Interactive = False : ExcObj.DisplayAlerts = False
                        ' Sorting makes sheet rows follow the drawing from top to bottom and left
                        ' to right.
                        VecLst.Sort(AddressOf CompNode)
                        Using MyTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim BlkTbl As BlockTable = SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForRead) : Dim BlkRec As BlockTableRecord = BlkTbl(BlkHit).GetObject(OpenMode.ForRead)
                            ' Column order comes from the block definition's tag list. BumOfs
                            ' moves the data down one row when a header is written.
                            Dim AtrLst As List(Of String) = SupExtBlockRec.TagList(BlkRec) : Dim BumOfs As Integer = 0
                            If AtrRes.StringResult = "Yes" Then
                                For Xax As Integer = 0 To AtrLst.Count - 1
                                    ExcObj.Cells(StrRow, StrCol + Xax).Activate : ExcObj.ActiveCell.HorizontalAlignment = -4108 : ExcObj.ActiveCell.Value = AtrLst.Item(Xax)
                                Next : BumOfs = 1
                            End If
                            For Yax As Integer = 0 To VecLst.Count - 1
                                ' Row position follows the sorted index. With StrRow 3 and a
                                ' header, the first insert lands on row 4.
                                Dim NodRec As VecPnt = VecLst.Item(Yax) : Dim BlkRef As BlockReference = NodRec.NodOid.GetObject(OpenMode.ForRead) : Dim AtrDat As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(BlkRef)
                                For Xax As Integer = 0 To AtrLst.Count - 1
                                    ' A tag the insert lacks leaves its cell unwritten, so any
                                    ' existing content stays.
                                    If AtrDat.ContainsKey(AtrLst.Item(Xax)) Then
                                        ExcObj.Cells(StrRow + Yax + BumOfs, StrCol + Xax).Activate : ExcObj.ActiveCell.Value = AtrDat(AtrLst.Item(Xax))
                                        ' The "handle¦tag" comment is the only link back to the
                                        ' drawing; Highlight and Recall both parse it. A comment
                                        ' left by an earlier export is replaced.
                                        If ExcObj.ActiveCell.Comment IsNot Nothing Then ExcObj.ActiveCell.Comment.Delete()
                                        ExcObj.ActiveCell.AddComment(SupExtObjectId.HandleString(NodRec.NodOid) & "¦" & AtrLst.Item(Xax))
                                    End If
                                Next
                            Next
                            MyTrs.Commit()
                        End Using
                        'autofit columns
                        For Xax As Integer = 1 To ActShe.UsedRange.Columns.Count : ActShe.UsedRange.Columns(Xax).ColumnWidth = 100 : Next
                        ' The used range is left selected after rows and columns are autofit.
                        ExcObj.ActiveSheet.UsedRange.Select : ExcObj.ActiveSheet.UsedRange.Rows.AutoFit : ExcObj.Selection.Columns.AutoFit
                    Catch ex As Exception
                        ' Every failure, whether no Excel is running or the sheet rejects the
                        ' block name, shows this same message.
                        MsgBox("Excel Does Not Appear Ready", vbOKOnly + vbExclamation, "XL2CAD Block Export")
                    Finally
                        ' In a single-line If, every colon-separated statement depends on the
                        ' condition, so nothing is restored when Excel was never attached.
                        If ExcObj IsNot Nothing Then ExcObj.DisplayAlerts = True : ExcObj.Interactive = True : ExcObj.Calculation = ExcCal : ExcObj.ScreenUpdating = True
                        ActSel = Nothing : ActShe = Nothing : ExcObj = Nothing
                    End Try
                Else
                    MsgBox("Select inserts of only one block type!", vbOKOnly + vbExclamation, Nothing)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' If the active cell has no comment, reading .Text throws and the Catch message appears.
    ''' </summary>
    Public Sub Highlight()
        Try
            Dim ExcObj As Object = GetObject(, "Excel.Application")
            Dim Comment As String = ExcObj.ActiveCell.Comment.Text
            If Comment.Length > 0 Then
                If Comment.Contains("¦") Then
                    Dim SubStr() As String = Comment.Split("¦")
                    ' The first field is the handle. An id that does not resolve to a valid object
                    ' is ignored without any message.
                    Dim BlkOid As ObjectId = SupExtObjectId.ObjMix2Oid(SubStr(0))
                    If BlkOid.IsValid Then
                        Using MyTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            ' The insert stays highlighted while the string prompt waits for
                            ' input, and is unhighlighted after the prompt returns.
                            Dim OneBlk As BlockReference = BlkOid.GetObject(OpenMode.ForWrite) : OneBlk.Highlight()
                            Dim PmtTxt As String = "Object (" & SubStr(0) & ") Highlighted ... Press Any Key"
                            Dim PmtOpt As New Bricscad.EditorInput.PromptStringOptions(vbCrLf & PmtTxt) : Dim PmtRes As Bricscad.EditorInput.PromptResult = SupExtEditor.ActEdt.GetString(PmtOpt)
                            OneBlk.Unhighlight()
                            MyTrs.Commit()
                        End Using
                    End If
                End If
            End If
            ExcObj = Nothing
        Catch ex As Exception
            MsgBox("Excel Does Not Appear Ready", vbOKOnly + vbExclamation, "XL2CAD Block Highlight")
        End Try
    End Sub
    ''' <summary>
    ''' Works in two phases: it collects all commented cells from Excel and releases the Excel
    ''' references, and only then edits the drawing.
    ''' </summary>
    Public Sub Recall()
        Try
            Dim UpdLst As New List(Of String)
            Dim ExcObj As Object = GetObject(, "Excel.Application") : Dim ActShe As Object = ExcObj.ActiveSheet : Dim ActSel As Object = ExcObj.Selection
            ' The progress total is rows times columns; a 3 by 4 selection gives 12 bumps.
            Dim SelRow As Integer = ActSel.Rows.Count : Dim SelCol As Integer = ActSel.Columns.Count
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Retrieving Data", SelRow * SelCol)
            Dim ValStr As String : Dim CmtObj As Object : Dim CmtStr As String : Dim CelObj As Object
            For X As Integer = 0 To SelRow - 1
                For Y As Integer = 0 To SelCol - 1
                    ' Indexes are 1-based and relative to the selection. Text is the displayed
                    ' value, so formatted numbers come back as shown.
                    CelObj = ActSel(X + 1, Y + 1) : ValStr = CelObj.Text : CmtObj = CelObj.Comment
                    If CmtObj IsNot Nothing Then
                        CmtStr = CelObj.Comment.Text
                        If CmtStr.Length > 0 Then
                            ' The cell text is appended as a third field, giving handle¦tag¦value.
                            If CmtStr.Contains("¦") Then : UpdLst.Add(CmtStr & "¦" & ValStr) : End If
                        End If
                    End If
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            ActSel = Nothing : ActShe = Nothing : ExcObj = Nothing
            If UpdLst.Count > 0 Then
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Updating Inserts", UpdLst.Count)
                For Each UpdStr In UpdLst
                    ' The limit of 3 keeps a value that itself contains ¦ intact: "H¦TAG¦a¦b"
                    ' splits into "H", "TAG" and "a¦b".
                    Dim SplStr() As String = UpdStr.Split(New Char() {"¦"c}, 3)
                    Dim UpdAtr As String = SplStr(1) : Dim UpdVal As String = SplStr(2)
                    Dim UpdOid As ObjectId = SupExtObjectId.ObjMix2Oid(SplStr(0))
                    If UpdOid.IsValid Then
                        Using MyTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim BlkRef As BlockReference = UpdOid.GetObject(OpenMode.ForWrite) : Dim AttDic As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(BlkRef)
                            ' If the insert has no such tag, no attribute changes, but the
                            ' transaction still commits.
                            If AttDic.ContainsKey(UpdAtr) Then
                                ' The whole dictionary, with only the one value changed, is
                                ' written back.
                                AttDic.Item(UpdAtr) = UpdVal : SupExtBlockRef.SetAttributes(BlkRef, AttDic)
                            End If
                            MyTrs.Commit()
                        End Using
                    End If
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            Else
                ' Shown when the selection holds no cell whose comment contains ¦.
                MsgBox("Nothing to Process", vbOKOnly + vbExclamation, "XL2CAD Block Import")
            End If
        Catch ex As Exception
            ' Covers failures in either phase, including a missing Excel instance.
            MsgBox("Excel Does Not Appear Ready", vbOKOnly + vbExclamation, "XL2CAD Block Import")
        End Try
    End Sub
End Module
