' Keeps text annotations in the drawing in step with named cells in Excel workbooks, using the
' DSTP_XLIMPORT xdata that each linked entity carries. Remove strips the link values from a picked
' set. Update and UpdateAll collect linked entities, either by prompt or from the whole drawing,
' and hand them to UpdAnnoSel. That routine swaps block references for their linked attributes and
' keeps only workbooks saved long enough after the last refresh. It then drives Excel through
' late-bound COM to read each named range and write the text back, stamping the file time.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal
Imports System.Collections.Generic
Imports System.IO
Imports System.Enum
Imports System.Math

Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.Interaction
Imports Microsoft.VisualBasic.Conversion
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.FileIO

Imports Autodesk
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.DatabaseExtensionMethods
Imports Autodesk.AutoCAD.DatabaseServices.TransactionExtensionMethods
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.ComponentModel

Public Module SecAnnoLinkSupp

#Region "Link Unlink"

    Public Sub Remove()
        Dim fld As New List(Of TypedValue)
        Call EchoString(ActEdt, "DS> Select Annotations to Unlink ...", True)
        ' Group code 1001 in a selection filter matches the registered application name, so only
        ' entities carrying DSTP_XLIMPORT xdata can be picked.
        fld.Add(New TypedValue(1001, "DSTP_XLIMPORT"))
        Dim flt As New SelectionFilter(fld.ToArray)
        Dim psr As PromptSelectionResult = ActEdt.GetSelection(flt)
        If psr.Status = PromptStatus.OK Then
            Dim oids() As ObjectId = psr.Value.GetObjectIds
            ' XdataSet is given only the application-name entry with no link values, so the path,
            ' range name and timestamp fields are not written back.
            Dim xnamestyp() As Short = {
                1001}
            Dim xnamesval() As String = {
                "DSTP_XLIMPORT"}
            Using tx As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each oid As ObjectId In oids
                    Dim ent As Entity = oid.GetObject(OpenMode.ForWrite)
                    Call XdataSet(ent, xnamestyp, xnamesval)
                Next
                tx.Commit()
            End Using
        End If
    End Sub

    Public Sub Update()
        Dim fld As New List(Of TypedValue)
        Call EchoString(ActEdt, "DS> Select Annotations to Update ...", True)
        fld.Add(New TypedValue(1001, "DSTP_XLIMPORT"))
        Dim flt As New SelectionFilter(fld.ToArray)
        Dim psr As PromptSelectionResult = ActEdt.GetSelection(flt)
        If psr.Status = PromptStatus.OK Then
            Call UpdAnnoSel(New List(Of ObjectId)(psr.Value.GetObjectIds))
        End If
    End Sub

    Public Sub UpdateAll()
        Dim fld As New List(Of TypedValue)
        fld.Add(New TypedValue(1001, "DSTP_XLIMPORT"))
        Dim flt As New SelectionFilter(fld.ToArray)
        ' SelectAll covers the whole drawing without prompting; any status other than OK, such as
        ' no linked entity found, leaves the drawing untouched.
        Dim psr As PromptSelectionResult = ActEdt.SelectAll(flt)
        If psr.Status = PromptStatus.OK Then
            Call UpdAnnoSel(New List(Of ObjectId)(psr.Value.GetObjectIds))
        End If
    End Sub

    ''' <summary>
    ''' OidLst is changed in place (attributes added, block references removed), so both callers
    ''' build a fresh list for it.
    ''' </summary>
    Private Sub UpdAnnoSel(OidLst As List(Of ObjectId))

        ' Delta is the minimum number of minutes a workbook's last write must lie after the stored
        ' refresh time; the default of 0 lets every existing, unlocked file through.
        Dim Delta As Integer = RegGetValue("XL2CAD", "Defaults", "DelTim", 0)

        Dim PrcFilLst As New List(Of String)
        Dim AttDrfOidLst As New List(Of ObjectId)
        Dim RemIfcOidLst As New List(Of ObjectId)

        Using tx As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each oid In OidLst
                Dim ent As Entity = oid.GetObject(OpenMode.ForWrite)
                If TypeOf ent Is BlockReference Then
                    Dim bref As BlockReference = CType(ent, BlockReference)
                    For Each abid As ObjectId In bref.AttributeCollection
                        Dim aref As AttributeReference = abid.GetObject(OpenMode.ForRead)
                        Dim xnames As List(Of String) = XdataNames(aref)
                        If xnames.Contains("DSTP_XLIMPORT") Then
                            AttDrfOidLst.Add(abid)
                        End If
                    Next
                    ' The block reference itself is dropped even if it carries xdata; only its
                    ' flagged attributes are refreshed.
                    RemIfcOidLst.Add(oid)
                End If
            Next
            tx.Commit()
        End Using

        ' The list is edited only after the loop over it has finished, so it is never changed
        ' while being enumerated.
        For Each oid In AttDrfOidLst
            OidLst.Add(oid)
        Next

        For Each oid In RemIfcOidLst
            OidLst.Remove(oid)
        Next

        Dim xtyp() As Short = Nothing
        Dim xval() As Object = Nothing
        Dim ErrFilLst As New List(Of String)
        Using tx As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each oid As ObjectId In OidLst
                Dim ent As Entity = oid.GetObject(OpenMode.ForRead)
                ' xval(2) holds the workbook path, xval(4) the range name and xval(5) the time of
                ' the last refresh, as read and written below.
                If XdataGet(ent, "DSTP_XLIMPORT", xtyp, xval) Then
                    Dim PrcFil As String = CStr(xval(2))
                    ' Each path is checked once, and paths whose file does not exist are skipped
                    ' without any message.
                    If Not PrcFilLst.Contains(PrcFil) Then
                        If File.Exists(PrcFil) Then
                            If Not FileInUse(PrcFil) Then
                                Dim FilDat As Date = File.GetLastWriteTime(PrcFil)
                                ' DateDiff "n" counts whole minutes: with the stamp at 10:00 and
                                ' Delta 5, a save at 10:03 gives 3 and is skipped, while a save at
                                ' 10:07 gives 7 and is queued. A file older than the stamp is
                                ' clamped to 0, so it passes only when Delta is 0.
                                Dim TimDif As Integer = DateDiff("n", xval(5), FilDat)
                                If TimDif < 0 Then TimDif = 0
                                If TimDif >= Delta Then
                                    PrcFilLst.Add(PrcFil)
                                End If
                            Else
                                ' Locked files are collected here and reported below instead of
                                ' being opened.
                                Call CheckAdd(ErrFilLst, PrcFil)
                            End If
                        End If
                    End If
                End If
            Next
            tx.Commit()
        End Using

        'Kick Out Error Files ...
        If ErrFilLst.Count > 0 Then
            For Each fil As String In ErrFilLst
                Call EchoString(ActEdt, "DS> Error: [" & fil & "] File Locked, Open In Excel ?", True)
            Next
        End If

        If PrcFilLst.Count > 0 Then
            For Each fil As String In PrcFilLst
                Dim ExcStarted As Boolean = False
                Dim ExcApp As Object
                Try
                    ' GetObject with no path attaches to an already running Excel, if there is
                    ' one.
                    ExcApp = GetObject(, "Excel.Application")
                Catch ex As System.Exception
                    ' No Excel is running, so a hidden one is started. ExcStarted marks it as ours
                    ' to quit afterwards.
                    ExcApp = CreateObject("Excel.Application")
                    ExcApp.Application.Visible = False
                    ExcStarted = True
                End Try
                Try
                Dim WkbNum As Integer = -1
                Dim ExcWkbs As Object = ExcApp.Workbooks
                ' Workbooks is a 1-based COM collection; matching the full path case-insensitively
                ' reuses an open workbook instead of opening it a second time.
                For i As Integer = 1 To ExcWkbs.Count
                    Dim WkbNam As String = ExcWkbs(i).FullName
                    If WkbNam.ToUpper = fil.ToUpper Then
                        WkbNum = i
                        Exit For
                    End If
                Next
                If WkbNum = -1 Then
                    ' Opening a workbook makes it active, like the Activate branch, so
                    ' ExcApp.Names below resolves names against this workbook.
                    ExcApp.Workbooks.Open(fil)
                Else
                    ExcApp.Workbooks(WkbNum).Activate()
                End If
                ' The write time is read again here and becomes the new stamp in xval(5) for each
                ' refreshed entity.
                Dim FilDat As Date = File.GetLastWriteTime(fil)
                Using tx As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each oid As ObjectId In OidLst
                        Dim ent As Entity = oid.GetObject(OpenMode.ForWrite)
                        If XdataGet(ent, "DSTP_XLIMPORT", xtyp, xval) Then
                            If xval(2).ToString.ToUpper = fil.ToUpper Then
                                Dim NamStr As String = CStr(xval(4))
                                Dim RngSel As Boolean = False
                                Try
                                    Dim RefVal As String = ExcApp.Names(NamStr).RefersTo
                                    ' Example: "='Cost Sheet'!$C$4" loses the "=", splits at "!"
                                    ' into "'Cost Sheet'", and the quotes are then stripped to
                                    ' give Cost Sheet. A reference without "=" or "!" leaves
                                    ' RngSel False, and the entity is skipped silently.
                                    If Mid(RefVal, 1, 1) = "=" Then
                                        If InStr(RefVal, "!") Then
                                            Dim StrArr() As String = Split(Right(RefVal, Len(RefVal) - 1, ""), "!")
                                            Dim ShtNam As String = StrArr(0)
                                            If Mid(ShtNam, 1, 1) = "'" And Right(ShtNam, 1, "") = "'" Then
                                                ShtNam = Mid(ShtNam, 2, Len(ShtNam) - 2)
                                            End If
                                            ExcApp.Sheets(ShtNam).Activate
                                            ExcApp.Names(NamStr).RefersToRange.Select
                                            RngSel = True
                                        End If
                                    End If
                                Catch ex As System.Exception
                                    ' Any COM error during the lookup or selection lands here, not
                                    ' only a missing name.
                                    Call EchoString(ActEdt, "DS> Range Name (" & NamStr & ") Not Found !!!", True)
                                End Try
                                If Not RngSel Then Continue For

                                ' After a range is selected, ActiveCell is its first cell, and
                                ' Text returns the value as displayed, so Excel number formatting
                                ' carries into the drawing.
                                Dim OrgVal As String = ExcApp.ActiveCell.Text
                                If TypeOf ent Is AttributeReference Then
                                    Dim aref As AttributeReference = CType(ent, AttributeReference)
                                    aref.TextString = OrgVal
                                ElseIf TypeOf ent Is DBText Then
                                    Dim dbt As DBText = CType(ent, DBText)
                                    dbt.TextString = OrgVal
                                ElseIf TypeOf ent Is MText Then
                                    Dim mtx As MText = CType(ent, MText)
                                    Call SetText(mtx, OrgVal)
                                End If
                                ' Stamping the file time means the next run measures Delta from
                                ' this save rather than from the earlier link time.
                                xval(5) = FilDat
                                Call XdataSet(ent, xtyp, xval)
                            End If
                        End If
                    Next
                    Call Redraw(ActEdt, Nothing, 1)
                    ' Only an Excel started here is quit; a user's running instance stays open
                    ' with the workbook loaded. Clearing ExcApp keeps the Finally block from
                    ' quitting it a second time.
                    If ExcStarted Then
                        ExcApp.DisplayAlerts = False
                        ExcApp.Quit()
                    End If
                    ExcApp = Nothing
                    tx.Commit()
                End Using
                Finally
                    ' ExcApp is still set here only when an exception skipped the normal quit, so
                    ' an instance started here is closed and its COM reference released.
                    If ExcStarted AndAlso ExcApp IsNot Nothing Then
                        ExcApp.DisplayAlerts = False
                        ExcApp.Quit()
                        ReleaseComObject(ExcApp)
                        ExcApp = Nothing
                    End If
                End Try
            Next
        End If

    End Sub

#End Region


End Module
