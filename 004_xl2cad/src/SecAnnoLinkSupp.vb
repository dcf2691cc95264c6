Option Explicit On

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Holds the commands that refresh or unlink drawing annotations carrying DSTP_XLIMPORT xdata,
''' which ties each one to a cell or named range in an Excel workbook.
''' </summary>
Public Module SecAnnoLinkSupp
''' <summary>
''' Asks the user to pick only entities carrying the DSTP_XLIMPORT signature, then rewrites their
''' xdata in one transaction so the link fields are no longer attached.
''' </summary>
Public Sub Remove()
     Dim Filter As SelectionFilter
     Dim SelResult As PromptSelectionResult
     Dim Selection As SelectionSet
     Dim FilterList As New List(Of TypedValue)
     SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Select Annotations to Unlink ...", True)
     FilterList.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSTP_XLIMPORT")) 'Look for our specific XDATA Signature
     Filter = New SelectionFilter(FilterList.ToArray())
     SelResult = SupExtEditor.ActEdt.GetSelection(Filter)
     If SelResult.Status = PromptStatus.OK Then
          ' The new xdata is a single 1001 (application name) entry with no fields after it, so
          ' the signature stays but the file path, range name and timestamp are dropped.
          Dim NewVal As Short() = {1001}
          Dim NewValStr As String() = {"DSTP_XLIMPORT"}

          Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

               Selection = SelResult.Value
               Dim ObjIDs As ObjectId() = Selection.GetObjectIds()
               For Each ObjID As ObjectId In ObjIDs
                    Dim Ent As Entity = ObjID.GetObject(OpenMode.ForWrite)
                    SupExtEntity.XdataSet(Ent, NewVal, NewValStr)
               Next
               Trans.Commit()
          End Using
     End If
End Sub

''' <summary>
''' Same signature-filtered pick as Remove, but the chosen ids are handed to UpdAnnoSel to be
''' refreshed from their workbooks.
''' </summary>
Public Sub Update()
     Dim Filter As SelectionFilter
     Dim SelResult As PromptSelectionResult
     Dim Selection As SelectionSet
     Dim FilterList As New List(Of TypedValue)
     SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Select Annotations to Update ...", True)
     FilterList.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSTP_XLIMPORT")) 'Look for our specific XDATA Signature
     Filter = New SelectionFilter(FilterList.ToArray())
     SelResult = SupExtEditor.ActEdt.GetSelection(Filter)
     If SelResult.Status = PromptStatus.OK Then
          Selection = SelResult.Value
          Dim ObjIDs As ObjectId() = Selection.GetObjectIds()
          Dim OidLst As New List(Of ObjectId)
          OidLst.AddRange(ObjIDs)
          UpdAnnoSel(OidLst)
     End If
End Sub

''' <summary>
''' Takes every signed entity in the drawing without prompting, then refreshes them through the same
''' path as Update.
''' </summary>
Public Sub UpdateAll()
     Dim Filter As SelectionFilter
     Dim SelResult As PromptSelectionResult
     Dim Selection As SelectionSet
     Dim FilterList As New List(Of TypedValue)
     FilterList.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSTP_XLIMPORT")) 'Look for our specific XDATA Signature
     Filter = New SelectionFilter(FilterList.ToArray())
     SelResult = SupExtEditor.ActEdt.SelectAll(Filter)
     If SelResult.Status = PromptStatus.OK Then
          Selection = SelResult.Value
          Dim ObjIDs As ObjectId() = Selection.GetObjectIds()
          Dim OidLst As New List(Of ObjectId)
          OidLst.AddRange(ObjIDs)
          UpdAnnoSel(OidLst)
     End If
End Sub

''' <summary>
''' Works in three passes: first it swaps block references for their linked attributes, then it
''' decides which workbooks are due for reading, then it opens each due workbook once and rewrites
''' every annotation linked to it. OidLst is changed in place.
''' </summary>
Private Sub UpdAnnoSel(ByVal OidLst As List(Of ObjectId))
     ' DelTim is the minimum age in minutes that a workbook change must reach before it is pulled.
     ' It falls back to 0, which makes every existing, unlocked file due.
     Dim DelTim As Integer = SupExtRegistry.RegGetValue("XL2CAD", "Defaults", "DelTim", 0) '0 Minutes
     Dim FileLst As New List(Of String)
     Dim ChildLinks As New List(Of ObjectId)
     Dim ParentLinks As New List(Of ObjectId)

     'Build File Pointer Collection
     'If We Find A Block Reference We Collect Its Linked Attributes
     Using Trans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
         For Each ChildPtr As ObjectId In OidLst
             Dim Ent As Entity = ChildPtr.GetObject(OpenMode.ForWrite)
             ' A block reference carries the link on its attributes, not on itself. Only
             ' attributes that carry the signature are queued.
             If TypeOf Ent Is BlockReference Then
                 Dim BRef As BlockReference = Ent
                 For Each ParentPtr As ObjectId In BRef.AttributeCollection
                     Dim Attr As AttributeReference = ParentPtr.GetObject(OpenMode.ForRead)
                     Dim NameList As List(Of String) = SupExtEntity.XdataNames(Attr)
                     If NameList.Contains("DSTP_XLIMPORT") Then
                         ChildLinks.Add(ParentPtr)
                     End If
                 Next
                 ' Every selected block reference is queued for removal, even one with no linked
                 ' attributes.
                 ParentLinks.Add(ChildPtr)
             End If
         Next
         Trans.Commit()
     End Using

     'Here We add the Linked Attributes to the TRY LIST
     'and remove their Block References from it
     Dim Temp As ObjectId
     ' For example, a selection of {block B, text T}, where B holds a linked attribute A1 and an
     ' unlinked A2, becomes {T, A1}.
     For Each Temp In ChildLinks
         OidLst.Add(Temp)
     Next
     Dim Temp1 As ObjectId
     For Each Temp1 In ParentLinks
         OidLst.Remove(Temp1)
     Next

     'Build Used File List
     Dim result As Boolean
     Dim TestVal1 As Short() = Nothing
     Dim TestVal2 As Object() = Nothing
     Dim LockLst As New List(Of String)

     Using Trans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
         For Each BlkRefPtr As ObjectId In OidLst
             Dim Ent As Entity = BlkRefPtr.GetObject(OpenMode.ForRead)
             ' In the link xdata, value 2 is the workbook path, 4 is the range name and 5 is the
             ' time of the last pull.
             result = SupExtEntity.XdataGet(Ent, "DSTP_XLIMPORT", TestVal1, TestVal2)
             If result = True Then
                 Dim FilePath As String = TestVal2(2)
                 ' FileLst lists each path at most once, so a workbook is read a single time
                 ' however many annotations point at it. Paths that no longer exist are ignored.
                 If FileLst.Contains(FilePath) = False AndAlso IO.File.Exists(FilePath) Then '12/04/2016 Added file exist check
                     If SupGenSystem.FileInUse(FilePath) = False Then
                         Dim dtm As Date = IO.File.GetLastWriteTime(FilePath)

                         '---------------------- Timer -------------------------
                         Dim Dif As Integer = DateDiff("n", TestVal2(5), dtm)
                         ' A file older than the stored stamp gives a negative difference.
                         ' Clamping it to 0 means only a DelTim of 0 lets that file through.
                         If Dif < 0 Then Dif = 0
                         If Dif >= DelTim Then FileLst.Add(FilePath)
                     Else
                         ' A file that is in use is not read. It is reported once the scan is
                         ' finished.
                         SupExtStrings.CheckAdd(LockLst, FilePath)
                     End If
                 End If
             End If
         Next
         Trans.Commit()
     End Using
     If LockLst.Count > 0 Then
         For Each FilePath As String In LockLst
             SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Error: [" + FilePath + "] File Locked, Open In Excel ?", True)
         Next
     End If

     'Update Annos From Last Link
     If FileLst.Count > 0 Then
         For Each File1 In FileLst
             Dim AppCreated As Boolean
             Dim xlApp
             'Try To GetObject Application
             AppCreated = False
             ' The code attaches to a running Excel if one exists. Otherwise it starts a hidden
             ' one and sets AppCreated, so that Quit later closes only an instance this code
             ' started.
             Try
                 xlApp = GetObject(, "Excel.Application")
             Catch ex As System.Exception
                 xlApp = CreateObject("Excel.Application")
                 xlApp.Application.Visible = False
                 AppCreated = True
             End Try
             Dim wbIndex = -1
             'Open File In xlApp Or SwitchTo File If Already Open
             Dim Wbs As Object = xlApp.Workbooks
             ' The Workbooks collection is 1-based. The full path is compared case-insensitively,
             ' so a workbook the user already has open is reused rather than opened twice.
             For i As Integer = 1 To Wbs.Count
                 If CStr(Wbs(i).FullName).ToUpper = File1.ToUpper Then
                     wbIndex = i
                     Exit For
                 End If
             Next
             If wbIndex = -1 Then
                 xlApp.Workbooks.Open(File1)
             Else
                 xlApp.Workbooks(wbIndex).Activate()
             End If

             ' This file time is taken once per workbook and written to every annotation refreshed
             ' from it, which resets the DelTim timer.
             Dim wfi As Date = IO.File.GetLastWriteTime(File1)
             Using Trans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                 'Can Do For This One
                 For Each l In OidLst
                     Dim Ent As Entity = l.GetObject(OpenMode.ForWrite)
                     If SupExtEntity.XdataGet(Ent, "DSTP_XLIMPORT", TestVal1, TestVal2) = True Then
                         ' Only annotations that link to the workbook currently open are touched
                         ' in this pass. Others wait for their own file's pass.
                         If TestVal2(2).ToString.ToUpper = File1.ToUpper Then
                             Dim Range As String = TestVal2(4)
                             Dim NewVal As String
                             'Skip To Named Range
                             Try
                                 Dim RefTo As String = xlApp.Names(Range).RefersTo
                                 ' RefersTo has the form "='My Sheet'!$B$3". The leading "=" is
                                 ' stripped and the rest is split on "!", giving the sheet name
                                 ' 'My Sheet'. Its quotes are then removed so Sheets can find it.
                                 If Mid(RefTo, 1, 1) = "=" AndAlso InStr(RefTo, "!") <> 0 Then
                                     Dim Parts As Object = Split(SupExtStrings.Right(RefTo, Len(RefTo) - 1, ""), "!")
                                     Dim SheetName As String = Parts(0)
                                     If Mid(SheetName, 1, 1) = "'" And SupExtStrings.Right(SheetName, 1, "") = "'" Then
                                         SheetName = Mid(SheetName, 2, Len(SheetName) - 2)
                                     End If
                                     xlApp.Sheets(SheetName).Activate()
                                     xlApp.Names(Range).RefersToRange.Select()
                                 End If
                             Catch ex As System.Exception
                                 SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Range Name (" + Range + ") Not Found !!!", True)
                                 'Continue in case there's only a PartialSheet/Range Name Error
                             End Try
                             ' Text returns the cell as Excel displays it, formatting included,
                             ' rather than the raw value.
                             NewVal = xlApp.ActiveCell.Text

                             If TypeOf Ent Is AttributeReference Then
                                 Dim ATTR As AttributeReference = Ent
                                 ATTR.TextString = NewVal
                             ElseIf TypeOf Ent Is DBText Then
                                 Dim Txt As DBText = Ent
                                 Txt.TextString = NewVal
                             ElseIf TypeOf Ent Is MText Then
                                 Dim MTxt As MText = Ent
                                 ' MText content is set through a helper, while attributes and
                                 ' single-line text take the value on TextString directly.
                                 SupExtEntity.SetText(MTxt, NewVal)
                             End If
                             TestVal2(5) = wfi

                             ' The updated timestamp is written back with the same type codes that
                             ' were read, so the link keeps its layout.
                             SupExtEntity.XdataSet(Ent, TestVal1, TestVal2)
                         End If
                     End If
                 Next
                 SupExtEditor.Redraw(SupExtEditor.ActEdt, Nothing, 1)

                 ' Excel is closed here, after all annotations for this workbook have been
                 ' written, and only when this routine started it.
                 If AppCreated = True Then
                     xlApp.DisplayAlerts = False
                     xlApp.Quit()
                 End If
                 xlApp = Nothing

                 Trans.Commit()
             End Using

         Next
     End If
End Sub
End Module
