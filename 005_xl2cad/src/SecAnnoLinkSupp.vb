' Finds drawing entities whose Xdata is registered under DSTP_XLIMPORT, either picked by the user
' or all in the drawing. It can strip that link, or refresh the entities' text from Excel. Update
' and UpdateAll only gather object ids and hand them to UpdAnnoSel. UpdAnnoSel swaps block
' references for their linked attributes and keeps each workbook whose write time is at least
' DelTim minutes past the stored time. It then reads each entity's named range through Excel
' automation, and writes the workbook's write time back into the entity's Xdata for the next run
' to compare against.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices

''' <summary>
''' Unlinks, selects and refreshes drawing annotations that carry Xdata under the DSTP_XLIMPORT
''' application name.
''' </summary>
Public Module SecAnnoLinkSupp

    ''' <summary>
    ''' Prompts for a selection filtered on the 1001 application-name group, so only entities
    ''' carrying DSTP_XLIMPORT Xdata can be picked; a cancelled prompt ends the command with nothing
    ''' changed.
    ''' </summary>
    Public Sub Remove()
        Dim XdNamLst As New List(Of TypedValue)
        EchoString(ActEdt, "DS> Select Annotations to Unlink ...", True)
        XdNamLst.Add(New TypedValue(1001, "DSTP_XLIMPORT"))
        Dim SelFil As New SelectionFilter(XdNamLst.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If Not SelRes.Status = PromptStatus.OK Then Exit Sub
        Dim SelCol As SelectionSet = SelRes.Value

        ' For each selected entity, XdataSet gets a list holding only the application-name group
        ' with no values after it; all writes share one transaction committed after the loop.
        Dim XdPrmSrc(0) As Short
        Dim XdNamSrc(0) As String
        XdPrmSrc(0) = 1001
        XdNamSrc(0) = "DSTP_XLIMPORT"

        Using Trn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Ent As Entity
            For Each ObjID As ObjectId In SelCol.GetObjectIds
                Ent = ObjID.GetObject(OpenMode.ForWrite)
                XdataSet(Ent, XdPrmSrc, XdNamSrc)
            Next
            Trn.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Uses the same filtered prompt as Remove, but the picked ids go to UpdAnnoSel for a refresh.
    ''' </summary>
    Public Sub Update()
        Dim XdNamLst As New List(Of TypedValue)
        EchoString(ActEdt, "DS> Select Annotations to Update ...", True)
        XdNamLst.Add(New TypedValue(1001, "DSTP_XLIMPORT"))
        Dim SelFil As New SelectionFilter(XdNamLst.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If Not SelRes.Status = PromptStatus.OK Then Exit Sub
        Dim SelCol As SelectionSet = SelRes.Value
        UpdAnnoSel(New List(Of ObjectId)(SelCol.GetObjectIds))
    End Sub

    ''' <summary>
    ''' SelectAll with the same filter gathers every linked entity in the drawing without prompting.
    ''' </summary>
    Public Sub UpdateAll()
        Dim XdNamLst As New List(Of TypedValue)
        XdNamLst.Add(New TypedValue(1001, "DSTP_XLIMPORT"))
        Dim SelFil As New SelectionFilter(XdNamLst.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(SelFil)
        If Not SelRes.Status = PromptStatus.OK Then Exit Sub
        Dim SelCol As SelectionSet = SelRes.Value
        UpdAnnoSel(New List(Of ObjectId)(SelCol.GetObjectIds))
    End Sub

    ''' <summary>
    ''' Works in three passes: block references are expanded into their linked attributes, stale
    ''' workbooks are chosen, then each stale workbook is opened in Excel and its cell text is
    ''' written into the entities linked to it. OidLst is changed in place.
    ''' </summary>
    Private Sub UpdAnnoSel(ByVal OidLst As List(Of ObjectId))
        ' DelTim is a threshold in minutes read from the registry, with 0 passed as the default.
        Dim NamSrcDel As Integer = RegGetValue("XL2CAD", "Defaults", "DelTim", 0)
        Dim UpdDwg As New List(Of String)
        Dim OidLstSub As New List(Of ObjectId)
        Dim OidLstBlk As New List(Of ObjectId)
        Using Trn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Ent As Entity
            Dim Atr As AttributeReference
            Dim Blk As BlockReference
            For Each Oid As ObjectId In OidLst
                Ent = Oid.GetObject(OpenMode.ForWrite)
                If TypeOf (Ent) Is BlockReference Then
                    Blk = Ent
                    For Each Oic As ObjectId In Blk.AttributeCollection
                        Atr = Oic.GetObject(OpenMode.ForRead)
                        ' Only attributes with their own DSTP_XLIMPORT Xdata are queued; the block
                        ' reference itself is dropped from the list below, so its own Xdata is not
                        ' refreshed here.
                        If XdataNames(Atr).Contains("DSTP_XLIMPORT") Then OidLstSub.Add(Oic)
                    Next
                    OidLstBlk.Add(Oid)
                End If
            Next
            Trn.Commit()
        End Using

        For Each Oid As ObjectId In OidLstSub
            OidLst.Add(Oid)
        Next
        ' Removal runs after the attribute ids are appended, so the list ends with attributes in
        ' place of their blocks.
        For Each Oid As ObjectId In OidLstBlk
            OidLst.Remove(Oid)
        Next

        Dim Xvi() As Short = Nothing
        Dim Xvo() As Object = Nothing

        Dim ListPrb As New List(Of String)

        Using Trn As Transaction = ActDbs.TransactionManager.StartTransaction

            '--- Retrieve Excel file path and stuff from Xdata  ---
            Dim XfPth As String

            Dim Ent As Entity
            Dim DtmMod As Date
            Dim DtmDif As Integer
            For Each Oid As ObjectId In OidLst
                Ent = Oid.GetObject(OpenMode.ForRead)
                If XdataGet(Ent, "DSTP_XLIMPORT", Xvi, Xvo) Then
                    ' Index 2 of the Xdata values holds the workbook path, index 4 the range name
                    ' and index 5 the time of the last refresh.
                    XfPth = Xvo(2)
                    ' A path already queued skips the file checks.
                    If UpdDwg.Contains(XfPth) Then Continue For
                    If Not IO.File.Exists(XfPth) Then Continue For
                    If Not FileInUse(XfPth) Then
                        DtmMod = IO.File.GetLastWriteTime(XfPth)
                        ' This is the number of minutes between the stored refresh time and the
                        ' file's write time. For example, stored 10:00 and written 10:07 gives 7,
                        ' so the file is queued when DelTim is 7 or less. A negative difference is
                        ' clamped to 0, so with DelTim 0 every existing unlocked file is queued.
                        DtmDif = DateDiff("n", Xvo(5), DtmMod)
                        If DtmDif < 0 Then DtmDif = 0
                        If DtmDif >= NamSrcDel Then UpdDwg.Add(XfPth)
                    Else
                        ' A locked workbook is only reported below and is not queued, so the other
                        ' workbooks still update.
                        SupExtStrings.CheckAdd(ListPrb, XfPth)
                    End If
                End If
            Next
            Trn.Commit()
        End Using

        '--- Impossible to Proceed with File Locked ---
        If ListPrb.Count > 0 Then
            For Each Str As String In ListPrb
                EchoString(ActEdt, "DS> Error: [" & Str & "] File Locked, Open In Excel ?", True)
            Next
        End If

        '--- Proceed if no Problem ---
        If UpdDwg.Count > 0 Then

            '--------------------------------------------------
            '--- EXCEL: Open File in Order to Retrieve Val  ---
            '--------------------------------------------------
            Dim XlsApp As Object
            For Each XlsFil As String In UpdDwg
                Dim XlsStarted As Boolean = False
                Try
                    ' Attaches to a running Excel. XlsStarted is True only when Excel was started
                    ' here, and only that instance is quit afterwards.
                    XlsApp = GetObject(, "Excel.Application")
                Catch ex As Exception
                    XlsApp = CreateObject("Excel.Application")
                    XlsApp.Application.Visible = False
                    XlsStarted = True
                End Try
                Try
                Dim BkIdx As Integer = -1
                Dim XlsBks As Object = XlsApp.Workbooks
                ' Excel collections are 1-based. An open workbook is matched by full path ignoring
                ' case and is activated rather than opened again.
                For I As Integer = 1 To XlsBks.Count
                    Dim XfNam As String = XlsBks(I).FullName
                    If XfNam.ToUpper = XlsFil.ToUpper Then
                        BkIdx = I
                        Exit For
                    End If
                Next
                If BkIdx = -1 Then XlsApp.Workbooks.Open(XlsFil) Else XlsApp.Workbooks(BkIdx).Activate()

                ' Captured once per workbook and stored in every entity refreshed from it.
                Dim XfDtm As Date = IO.File.GetLastWriteTime(XlsFil)

                Using Trn As Transaction = ActDbs.TransactionManager.StartTransaction

                    '--- Retrieve Excel range name from Xdata  ---
                    Dim XfRng As String

                    Dim Ent As Entity
                    For Each Oid As ObjectId In OidLst
                        Ent = Oid.GetObject(OpenMode.ForWrite)
                        If XdataGet(Ent, "DSTP_XLIMPORT", Xvi, Xvo) Then
                            ' Entities linked to other workbooks are left for their own turn of
                            ' the outer loop.
                            If Not Xvo(2).ToString.ToUpper = XlsFil.ToUpper Then Continue For
                            XfRng = Xvo(4)
                            Dim RngSel As Boolean = False
                            Try
                                Dim RefTo As String = XlsApp.Names(XfRng).RefersTo
                                If Mid(RefTo, 1, 1) = "=" AndAlso InStr(RefTo, "!") <> 0 Then
                                    ' RefersTo looks like ='Sheet 1'!$A$1: the leading = is
                                    ' dropped, the text is split at !, and the surrounding quotes
                                    ' are removed to give Sheet 1. The sheet must be active before
                                    ' its range can be selected.
                                    Dim RefArr As Array = Split(Right(RefTo, Len(RefTo) - 1, ""), "!")
                                    Dim ShtNam As String = RefArr(0)
                                    If Mid(ShtNam, 1, 1) = "'" And Right(ShtNam, 1, "") = "'" Then ShtNam = Mid(ShtNam, 2, Len(ShtNam) - 2)
                                    XlsApp.Sheets(ShtNam).Activate()
                                    XlsApp.Names(XfRng).RefersToRange.Select()
                                    RngSel = True
                                End If
                            Catch ex As Exception
                                EchoString(ActEdt, "DS> Range Name (" & XfRng & ") Not Found !!!", True)
                            End Try
                            ' Without the range selected, ActiveCell is unrelated; leave the entity.
                            If Not RngSel Then Continue For
                            ' Text is the cell's displayed string, so Excel number formatting
                            ' carries into the drawing.
                            Dim Val As String = XlsApp.ActiveCell.Text
                            If TypeOf Ent Is AttributeReference Then
                                Dim Ati As AttributeReference = Ent
                                Ati.TextString = Val
                            ElseIf TypeOf Ent Is DBText Then
                                Dim Txt As DBText = Ent
                                Txt.TextString = Val
                            ElseIf TypeOf Ent Is MText Then
                                Dim Mti As MText = Ent
                                SetText(Mti, Val)
                            End If
                            ' Storing the write time makes the next DateDiff start from this
                            ' refresh.
                            Xvo(5) = XfDtm
                            XdataSet(Ent, Xvi, Xvo)
                        End If
                    Next
                    Redraw(ActEdt, Nothing, 1)
                    If XlsStarted = True Then
                        XlsApp.DisplayAlerts = False
                        XlsApp.Quit()
                    End If
                    ' Clearing XlsApp here keeps the Finally block from quitting Excel a second
                    ' time.
                    XlsApp = Nothing
                    Trn.Commit()
                End Using
                Finally
                    ' On an error, a hidden Excel started here is quit too.
                    If XlsStarted AndAlso XlsApp IsNot Nothing Then
                        XlsApp.DisplayAlerts = False
                        XlsApp.Quit()
                        XlsApp = Nothing
                    End If
                End Try
            Next
        End If

    End Sub


End Module
