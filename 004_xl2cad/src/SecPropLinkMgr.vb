' Keeps a list of links between AutoCAD object properties and Excel cells, stored with the
' drawing. On load the form attaches to the running Excel instance to show the active cell, reads
' the saved links from an Xrecord subdictionary, and fills the list box. Each rule is built from
' an object type, an optional object key and a property. Adding a rule evaluates it, applies the
' chosen factor, writes the result into the active Excel cell, steps the cursor, and appends the
' link to WrkCol. Accept rewrites the whole subdictionary from WrkCol; Cancel and Escape close
' without saving.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class SecPropLinkMgr
    ''' <summary>
    ''' Scratch record shared by the add, update, list-selection and read routines; UpdateList and
    ''' XRecordWrite also use it as their loop variable, so after either call it holds the last list
    ''' entry.
    ''' </summary>
    Private TmpRec As WrkData
    ''' <summary>
    ''' True only while ExpLst_SelectedIndexChanged copies a stored rule into the fields, so the
    ''' ObjTypes handler repopulates properties without clearing them or prompting for a new object.
    ''' </summary>
    Private IsInit As Boolean = False
    ''' <summary>
    ''' Working copy of the saved links; its index order matches ExpLst, which ExpDel, ExpUpd and
    ''' the selection handler rely on.
    ''' </summary>
    Private WrkCol As New List(Of WrkData)
    ''' <summary>
    ''' ObjKey, ObjTyp and ObjPrp are the three rule parts that ShowRule joins into TmpRul.
    ''' </summary>
    Private ObjKey As String
    Private ObjTyp As String
    Private ObjPrp As String
    Private TmpRul As String
    ''' <summary>
    ''' Key of the subdictionary under the drawing's named objects dictionary that holds one Xrecord
    ''' per link.
    ''' </summary>
    Private Const DicNam = "DSXLTOOL3EXP"
    ''' <summary>
    ''' A Structure is a value type, so reading an item from WrkCol yields a copy that must be
    ''' stored back to change the list.
    ''' </summary>
    Private Structure WrkData
        Dim ExpRul As String 'ACAD Rule (e.g. "DIMENSION(TX1).MEASUREMENT")
        Dim XlsFil As String 'Excel Workbook File Name
        Dim XlsCel As String 'Excel Cell Name (Range)
        Dim FacOpt As Integer 'FactorOption.SelectedIndex
        Dim FacVal As Single 'Factor Value
    End Structure

    Private Sub Accept_Click(sender As Object,
                           e As EventArgs) Handles Accept.Click
        ' Saving happens only here, so links added or deleted before Cancel are lost.
        XRecordWrite()
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object,
                           e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ChkSta_Click(sender As Object,
                           e As EventArgs) Handles ChkSta.Click
        DisplayInfo()
    End Sub

    Private Sub ClearFields()
        RuleLabel.Text = "Rule:"
        ObjTypes.Text = ""
        ObjProps.Text = ""
        FileName.Text = ""
        CelNam.Text = ""
        FactorOption.Text = "(None)"
        FactorValue.Text = "0.00"
    End Sub

    ''' <summary>
    ''' Attaches to the running Excel instance through late-bound COM and shows the workbook, sheet,
    ''' row and column of the current single-cell selection; any COM failure, including no running
    ''' Excel, ends in one warning.
    ''' </summary>
    Private Sub DisplayInfo()
        Dim ActCel As Object
        Dim ActSel As Object
        Dim ExcApp As Object

        Try   'get current Excel location
            ExcApp = GetObject(, "Excel.Application")
            ActCel = ExcApp.ActiveSheet  'cell selection mode while Excel window active
            ActSel = ExcApp.Selection  'cell or range selection
            ProcFile.Text = ExcApp.ActiveWorkbook.FullName 'file name
            ProcSheet.Text = ExcApp.ActiveWorkbook.ActiveSheet.Name 'sheet name
            ' A multi-cell range blanks the address with "." and warns instead of showing only the
            ' first cell.
            If ActSel.Rows.Count > 1 Or ActSel.Columns.Count > 1 Then 'one cell only
                CurRow.Text = "."
                CurCol.Text = "."
                MsgBox("Please select a single cell in Excel!",
                       vbExclamation)
            Else
                ProcFile.Text = ExcApp.ActiveWorkbook.FullName 'deselects cell if range was selected
                ProcSheet.Text = ExcApp.ActiveWorkbook.ActiveSheet.Name
                CurRow.Text = ActSel.Row 'update address
                CurCol.Text = ActSel.Column
            End If
            ' A workbook that was never saved has a FullName without a path separator, so the
            ' backslash test plus Saved = False detects a book that has no file yet.
            If ExcApp.ActiveWorkbook.Saved = False AndAlso InStr(ProcFile.Text, "\") = 0 Then
                MsgBox("Your Excel file does not appear to be saved.  Switch" & vbCrLf &
                       "to Excel and save to a valid file/path/name.",
                      vbExclamation)
            End If
            ExcApp = Nothing
        Catch ex As Exception
            MsgBox("Microsoft Excel does not appear to be ready.", vbExclamation, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the rule in TmpRul as a new link, writes its current value into the active Excel cell,
    ''' and moves the active cell so repeated adds fill consecutive cells.
    ''' </summary>
    Private Sub ExpAdd_Click(sender As Object,
                           e As EventArgs) Handles ExpAdd.Click
        Dim ValTyp As String 'Formatted Result
        Dim ValObj As Object 'Actual Result
        Dim ExcApp As Object

        'Default the Excel file if not specified.
        If FileName.Text = "" Then
            ' ProcFile comes from the most recent DisplayInfo call, so it holds the workbook that
            ' was active then.
            FileName.Text = ProcFile.Text
        End If

        'Default Excel Cell Name
        If CelNam.Text = "" Then
            Try   'get current Excel location
                ExcApp = GetObject(, "Excel.Application")
                ' Reading the defined name of the active cell throws when the cell has none, which
                ' sends control to the Catch branch.
                CelNam.Text = ExcApp.ActiveCell.Name.Name
            Catch ex As Exception
                ' The fallback creates a unique name from a date-time key and tries to define it
                ' in Excel over the current selection; failure to define it is ignored, and the
                ' generated name is still stored.
                Dim StrKey As String = "XLTOOL_" & SupExtDateTime.DateTimeKey(Nothing)
                CelNam.Text = StrKey
                Try
                    ExcApp.Names.Add(StrKey, ExcApp.Selection)
                Catch exx As Exception
                End Try
            End Try
            ExcApp = Nothing
        End If

        'Copy Entries to WrkRec for modification and insertion to list.
        TmpRec.ExpRul = TmpRul
        TmpRec.XlsFil = FileName.Text
        TmpRec.XlsCel = CelNam.Text
        TmpRec.FacOpt = FactorOption.SelectedIndex
        ' The rule, file and cell are already copied into TmpRec, but leaving here adds nothing to
        ' WrkCol.
        If Not IsNumeric(FactorValue.Text) Then
            MsgBox("Please enter a numeric factor value.", vbExclamation, Me.Text)
            Exit Sub
        End If
        TmpRec.FacVal = CSng(FactorValue.Text)

        'Display expression value on worksheet.
        'Adds and divides carried out at higher precision for 32-bit singles.
        'Output forced to 15-digit precision for 32-bit singles and regular doubles.
        ValTyp = ""
        ValObj = EvalExpression(TmpRul)
        Select Case VarType(ValObj)
            Case VariantType.Single,
                 VariantType.Double
                ' FacOpt indexes FactorOption as filled in MainForm_Load: 0 (None), 1 Add, 2
                ' Subtract, 3 Multiply, 4 Divide; 0 or -1 leaves the value unchanged. For example,
                ' 12.5 with Multiply and factor 2 gives 25, shown as "25.000000000000000".
                Select Case TmpRec.FacOpt
                    Case 1 : ValObj = ValObj + TmpRec.FacVal
                    Case 2 : ValObj = ValObj - TmpRec.FacVal
                    Case 3 : ValObj = ValObj * TmpRec.FacVal
                    Case 4 : ValObj = ValObj / TmpRec.FacVal
                End Select
                ValTyp = Format(ValObj, "0.000000000000000") 'enforce 15 digits
            ' Factors apply only to floating-point results; whole numbers are written without
            ' decimals and unchanged by the factor.
            Case VariantType.Integer,
                 VariantType.Long
                ValTyp = Format(ValObj, "0")
            Case VariantType.String
                ValTyp = ValObj
            Case Else
                ' An evaluation that returns Nothing is shown as "???" so the cell still receives
                ' a marker.
                If ValObj IsNot Nothing Then
                    ValTyp = ValObj.ToString
                Else
                    ValTyp = "???"
                End If
        End Select

        'Display Value in Excel Cell
        Try
            ExcApp = GetObject(, "Excel.Application")
            ExcApp.ActiveCell.Value = ValTyp
            ' Only the first checked direction applies; with none checked the active cell stays
            ' put.
            If MoveDown.Checked = True Then
                ExcApp.Cells(ExcApp.ActiveCell.Row + 1,
                             ExcApp.ActiveCell.Column).Activate()
            ElseIf MoveUp.Checked = True Then
                ExcApp.Cells(ExcApp.ActiveCell.Row - 1,
                             ExcApp.ActiveCell.Column).Activate()
            ElseIf MoveRight.Checked = True Then
                ExcApp.Cells(ExcApp.ActiveCell.Row,
                             ExcApp.ActiveCell.Column + 1).Activate()
            ElseIf MoveLeft.Checked = True Then
                ExcApp.Cells(ExcApp.ActiveCell.Row,
                             ExcApp.ActiveCell.Column - 1).Activate()
            End If
            CurRow.Text = ExcApp.ActiveCell.Row 'update address
            CurCol.Text = ExcApp.ActiveCell.Column 'update address
            ExcApp = Nothing 'close ExApp object
        Catch ex As Exception
        End Try

        ' The record is appended after the fields are cleared, which is harmless because TmpRec
        ' already holds its own copies of the values.
        ClearFields()
        WrkCol.Add(TmpRec)
        UpdateList()
    End Sub

    Private Sub ExpClr_Click(sender As Object,
                           e As EventArgs) Handles ExpClr.Click
        ClearFields()
        ' The fields are cleared regardless; the list is emptied only on Yes, and the drawing
        ' changes only when Accept saves.
        If MsgBox("Clear Expression List Also?",
                  vbYesNo,
                  "Expression Clear") = vbYes Then
            WrkCol.Clear()
            UpdateList()
        End If
    End Sub

    Private Sub ExpDel_Click(sender As Object,
                           e As EventArgs) Handles ExpDel.Click
        ' ExpDel is enabled only after a list selection and UpdateList disables it again, so
        ' SelectedIndex is a valid index here.
        WrkCol.RemoveAt(ExpLst.SelectedIndex)
        UpdateList()
    End Sub

    ''' <summary>
    ''' Splits a stored rule back into type, key and property and loads the record into the edit
    ''' fields for ExpUpd.
    ''' </summary>
    Private Sub ExpLst_SelectedIndexChanged(sender As Object,
                           e As EventArgs) Handles ExpLst.SelectedIndexChanged


        Dim ExpArr As String()

        'exit if unselected
        If ExpLst.SelectedIndex < 0 Then Exit Sub
        ' Setting ObjTypes.Text below raises ObjTypes_SelectedIndexChanged; this flag stops that
        ' handler from clearing the parts and prompting for a new object.
        IsInit = True

        'enable buttons
        ExpDel.Enabled = True
        ExpUpd.Enabled = True

        'pass data to form fields
        TmpRec = WrkCol.Item(ExpLst.SelectedIndex)
        ' Splits at the last dot, which ShowRule always inserts: "DIMENSION(TX1).MEASUREMENT"
        ' gives "DIMENSION(TX1)" and "MEASUREMENT".
        ExpArr = {TmpRec.ExpRul.Substring(0, TmpRec.ExpRul.LastIndexOf(".")),
                  TmpRec.ExpRul.Substring(TmpRec.ExpRul.LastIndexOf(".") + 1)} 'extract ACAD object and property
        ObjTyp = ExpArr(0)
        ObjPrp = ExpArr(1)
        ObjKey = ""
        If InStr(ObjTyp, "(") <> 0 Then 'object key
            Dim KeySt As Integer
            Dim KeyEn As Integer
            ' InStr is 1-based: in "DIMENSION(TX1)" KeySt is 10 and KeyEn is 14, so Mid(ObjTyp,
            ' 11, 3) is "TX1" and Mid(ObjTyp, 1, 9) is "DIMENSION".
            KeySt = InStr(ObjTyp, "(")
            KeyEn = InStr(ObjTyp, ")")
            ObjKey = Mid(ObjTyp, KeySt + 1, KeyEn - KeySt - 1)
            ObjTyp = Mid(ObjTyp, 1, KeySt - 1)
        End If

        ' TmpRul is rebuilt from the parsed parts so that ExpUpd stores an unchanged rule unless
        ' the user picks another type or property.
        ShowRule()
        ObjTypes.Text = ObjTyp
        ObjProps.Text = ObjPrp
        FileName.Text = TmpRec.XlsFil
        CelNam.Text = TmpRec.XlsCel
        FactorOption.SelectedIndex = TmpRec.FacOpt
        FactorValue.Text = Format(TmpRec.FacVal, "0.0000")

        IsInit = False

    End Sub

    Private Sub ExpSrt_Click(sender As Object,
                           e As EventArgs) Handles ExpSrt.Click
        ' Sorts by rule text using String.Compare's culture-sensitive, case-sensitive comparison;
        ' UpdateList then redraws so list indices match WrkCol again.
        WrkCol.Sort(Function(x, y) String.Compare(x.ExpRul, y.ExpRul))
        UpdateList()
    End Sub

    Private Sub ExpUpd_Click(sender As Object,
                           e As EventArgs) Handles ExpUpd.Click
        'Copy entries to array for update.
        TmpRec = WrkCol.Item(ExpLst.SelectedIndex)
        TmpRec.ExpRul = TmpRul
        TmpRec.XlsFil = FileName.Text
        TmpRec.XlsCel = CelNam.Text
        TmpRec.FacOpt = FactorOption.SelectedIndex
        If Not IsNumeric(FactorValue.Text) Then
            MsgBox("Please enter a numeric factor value.", vbExclamation, Me.Text)
            Exit Sub
        End If
        ' The string is converted to Single implicitly; IsNumeric above has already rejected text
        ' that cannot convert.
        TmpRec.FacVal = FactorValue.Text
        WrkCol.Item(ExpLst.SelectedIndex) = TmpRec
        UpdateList()
    End Sub

    Private Sub Help_Click(sender As Object,
                         e As EventArgs) Handles Help.Click
        ShowHelp(ActEdt(), "SecExpressions")
    End Sub

    Private Sub MainForm_KeyDown(sender As Object,
                                e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Field defaults are set before the combo lists are filled, then Excel is read before the
    ''' saved links are loaded.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object,
                             e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then
            SetDark(Me)
        End If

        ClearFields()

        ObjTypes.Items.Clear()
        ObjTypes.Items.Add("BLOCK")
        ObjTypes.Items.Add("DIMENSION")
        ObjTypes.Items.Add("LAYER")
        ObjTypes.Items.Add("LINE")
        ObjTypes.Items.Add("LWPOLYLINE")
        ObjTypes.Items.Add("MTEXT")
        ObjTypes.Items.Add("REGION")
        ObjTypes.Items.Add("SYSVAR")
        ObjTypes.Items.Add("TEXT")

        ' The order of these items defines the FacOpt indices used by the factor Select Case in
        ' ExpAdd_Click.
        FactorOption.Items.Add("(None)")
        FactorOption.Items.Add("Add")
        FactorOption.Items.Add("Subtract")
        FactorOption.Items.Add("Multiply")
        FactorOption.Items.Add("Divide")

        DisplayInfo()

        XRecordRead()
        UpdateList()

        ' KeyPreview lets MainForm_KeyDown see Escape even when a child control has focus.
        Me.KeyPreview = True

    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object,
                                       e As EventArgs) Handles Me.VisibleChanged
        'Re-center window if now off screen.
        If Me.Visible = True Then
            ' The form counts as on-screen only if its whole rectangle lies inside one screen's
            ' working area; otherwise it is centred on its parent.
            Dim ActOnScr As Boolean = False
            For Each ActScr As Screen In Screen.AllScreens
                If ActScr.WorkingArea.Contains(New Drawing.Rectangle(Me.Left,
                             Me.Top,
                             Me.Width,
                             Me.Height)) Then
                    ActOnScr = True
                    Exit For
                End If
            Next
            If ActOnScr = False Then
                Me.CenterToParent()
            End If
        End If
    End Sub

    Private Sub ObjProps_SelectedIndexChanged(sender As Object,
                           e As EventArgs) Handles ObjProps.SelectedIndexChanged
        ObjPrp = ObjProps.Text
        ShowRule()
    End Sub

    ''' <summary>
    ''' Refills the property list for the chosen type and, when the user made the choice, resets the
    ''' rule parts and obtains an object key for it.
    ''' </summary>
    Private Sub ObjTypes_SelectedIndexChanged(sender As Object,
                           e As EventArgs) Handles ObjTypes.SelectedIndexChanged
        ObjProps.Items.Clear()

        'List valid object properties per object type.
        Select Case ObjTypes.Text
            Case "BLOCK"
                ObjProps.Items.Add("COUNT")
            Case "DIMENSION"
                ObjProps.Items.Add("MEASUREMENT")
            Case "LAYER"
                Dim StrArr() As String = {"AREA", "LENGTH"}
                ObjProps.Items.AddRange(StrArr)
            Case "LINE"
                Dim StrArr() As String = {"LENGTH"}
                ObjProps.Items.AddRange(StrArr)
            Case "LWPOLYLINE"
                Dim StrArr() As String = {"AREA", "LENGTH"}
                ObjProps.Items.AddRange(StrArr)
            Case "MTEXT", "TEXT"
                ObjProps.Items.Add("TEXTSTRING")
            Case "REGION"
                Dim StrArr() As String = {"AREA", "PERIMETER"}
                ObjProps.Items.AddRange(StrArr)
            Case "SYSVAR"
                Dim StrArr() As String = {"DWGNAME", "DWGPREFIX"}
                ObjProps.Items.AddRange(StrArr)
        End Select

        If IsInit = False Then
            'Clean up fields if selections change.
            ObjProps.Text = ""
            ObjTyp = ObjTypes.Text
            ObjKey = ""
            ObjPrp = ""
            Select Case ObjTypes.Text
                Case "BLOCK"
                    ' Blocks and layers are keyed by the name the user picks from the drawing's
                    ' list; cancelling the pick blanks the type and leaves ObjKey empty.
                    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                        Dim StrCol As New List(Of String)
                        StrCol.AddRange(BlockList(ActDbs, False, False).ToArray)
                        If StrCol.Count > 0 Then
                            Dim StrSel As String = SelectItem("Select Block",
                                                             StrCol,
                                                             False)
                            If StrSel.Length > 0 Then
                                ObjKey = StrSel
                            Else
                                ObjTypes.Text = ""
                            End If
                        End If
                        ShowRule()
                        ActTrn.Commit()
                    End Using
                Case "LAYER"
                    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                        Dim StrCol As New List(Of String)
                        StrCol.AddRange(LayerList(ActDbs, False).ToArray)
                        If StrCol.Count > 0 Then
                            Dim StrSel As String = SelectItem("Select Layer",
                                                             StrCol,
                                                             False)
                            If StrSel.Length > 0 Then
                                ObjKey = StrSel
                            Else
                                ObjTypes.Text = ""
                            End If
                        End If
                        ShowRule()
                        ActTrn.Commit()
                    End Using
                ' System variables need no key, so the rule stays in the form TYPE.PROPERTY.
                Case "SYSVAR"
                Case Else
                    ' Other types are keyed by an entity the user picks, so the form is hidden
                    ' while the editor prompt is active and shown again afterwards.
                    FormHide(ActEdt, Me, False)
                    Dim PmtOpt As New PromptEntityOptions(vbCrLf & "DS> Select Object:")
                    Dim PmtRes = ActEdt.GetEntity(PmtOpt)
                    If PmtRes.Status = PromptStatus.OK Then
                        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                            Dim RetTyp() As Short = Nothing
                            Dim RetDat() As Object = Nothing
                            Dim ActObj As Entity = PmtRes.ObjectId.GetObject(OpenMode.ForRead)
                            ' RetDat(0) is the application name (code 1001) and RetDat(1) the
                            ' stored key string (code 1000), matching the layout written by
                            ' XdataSet below.
                            If XdataGet(ActObj,
                                       "DSAC_SRCKEY",
                                       RetTyp,
                                       RetDat) = True Then
                                ObjKey = RetDat(1)
                            Else
                                ' An entity without a key is given a new date-time key in its
                                ' xdata; the transaction commit makes it persist, so later rules
                                ' find the same entity again.
                                ObjKey = DateTimeKey(Nothing)
                                XdataSet(ActObj,
                                        {1001, 1000},
                                        {"DSAC_SRCKEY", ObjKey})
                            End If
                            ShowRule()
                            ActTrn.Commit()
                        End Using
                    Else
                        ObjTypes.Text = ""
                    End If
                    FormShow(ActEdt, Me, False)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Builds the rule text, e.g. "LAYER(Walls).AREA" with a key or "SYSVAR.DWGNAME" without one.
    ''' </summary>
    Private Sub ShowRule()
        If ObjKey = "" Then
            TmpRul = ObjTyp & "." & ObjPrp
        Else
            TmpRul = ObjTyp & "(" & ObjKey & ")." & ObjPrp
        End If
        RuleLabel.Text = "Rule: " & TmpRul
    End Sub

    Private Sub UpdateList()
        'list items in collection
        ExpLst.Items.Clear()
        For Each TmpRec In WrkCol
            ExpLst.Items.Add(TmpRec.ExpRul)
        Next
        ' Clearing the list removes the selection, so the buttons that need one are disabled until
        ' the user selects again.
        ExpDel.Enabled = False
        ExpUpd.Enabled = False
    End Sub

    ''' <summary>
    ''' Rebuilds WrkCol from the Xrecords in the subdictionary; a drawing without it leaves the list
    ''' empty.
    ''' </summary>
    Private Sub XRecordRead()
        'Read XRecord into internal variables.
        WrkCol.Clear()
        '
        Dim ActDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Using ActDic As DBDictionary = ActTrn.GetObject(ActDbs.NamedObjectsDictionaryId,
                                                                OpenMode.ForRead)
                    If ActDic.Contains(DicNam) = True Then
                        Using ActSub As DBDictionary = ActTrn.GetObject(ActDic.GetAt(DicNam),
                                                                        OpenMode.ForRead)
                            For Each ArcEnt In ActSub
                                Using ActXrc As Xrecord = ActTrn.GetObject(ActSub.GetAt(ArcEnt.Key),
                                                                           OpenMode.ForRead,
                                                                           False)
                                    ' Group codes 300 to 304 hold rule, file, cell, factor option
                                    ' and factor value as text; a code absent from an Xrecord
                                    ' leaves the value from the previous record in TmpRec.
                                    For Each ActTyp In ActXrc.Data
                                        Dim ActCde As Short = ActTyp.TypeCode
                                        Dim ActVal As Object = ActTyp.Value
                                        Select Case ActCde
                                            Case 300 : TmpRec.ExpRul = ActVal
                                            Case 301 : TmpRec.XlsFil = ActVal
                                            Case 302 : TmpRec.XlsCel = ActVal
                                            Case 303 : TmpRec.FacOpt = CInt(ActVal)
                                            Case 304 : TmpRec.FacVal = CSng(ActVal)
                                        End Select
                                    Next
                                    WrkCol.Add(TmpRec)
                                End Using
                            Next
                        End Using
                    End If
                End Using
            End Using
    End Sub

    ''' <summary>
    ''' Replaces the saved subdictionary with one built from WrkCol in a single committed
    ''' transaction.
    ''' </summary>
    Private Sub XRecordWrite()
        'Write internal variables back to XRecord.
        Dim ActDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Using ActDic As DBDictionary = ActTrn.GetObject(ActDbs.NamedObjectsDictionaryId,
                                                                OpenMode.ForWrite)
                    'Erase any subdictionary if it present and update.
                    If ActDic.Contains(DicNam) = True Then
                        ' Removing the old entry first means the saved data always matches WrkCol,
                        ' including deleted and reordered entries.
                        ActDic.Remove(DicNam)
                    End If
                    ' With an empty list no subdictionary is recreated, so saving an empty list
                    ' removes the stored links entirely.
                    If WrkCol.Count > 0 Then
                        Using ActSub As New DBDictionary
                            'Add the elements to the subdirectory.
                            Dim StrKey As Integer = 0
                            ActDic.SetAt(DicNam, ActSub)
                            ActTrn.AddNewlyCreatedDBObject(ActSub, True)
                            For Each TmpRec In WrkCol
                                Using ActRes As New ResultBuffer
                                    Dim ActXrc As New Xrecord
                                    ActRes.Add(New TypedValue(300, TmpRec.ExpRul))
                                    ActRes.Add(New TypedValue(301, TmpRec.XlsFil))
                                    ActRes.Add(New TypedValue(302, TmpRec.XlsCel))
                                    ' Option and factor are stored as strings to fit the text
                                    ' group codes, and XRecordRead converts them back with CInt
                                    ' and CSng.
                                    ActRes.Add(New TypedValue(303, TmpRec.FacOpt.ToString))
                                    ActRes.Add(New TypedValue(304, TmpRec.FacVal.ToString))
                                    ActXrc.Data = ActRes
                                    ' Keys are zero-padded index numbers, so the twelfth link is
                                    ' stored under "00011".
                                    ActSub.SetAt(Format(StrKey, "00000"), ActXrc)
                                    ActTrn.AddNewlyCreatedDBObject(ActXrc, True)
                                End Using
                                StrKey = StrKey + 1
                            Next
                        End Using
                    End If
                End Using
                ActTrn.Commit()
            End Using
    End Sub
End Class
