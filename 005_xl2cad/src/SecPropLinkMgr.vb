Imports Teigha.DatabaseServices
Imports Bricscad.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Public Class SecPropLinkMgr

  Const DicNam As String = "DSXLTOOL3EXP" 'Expression dictionary
  Dim TmpRec As WrkData 'Working data
  Dim IsInit As Boolean 'List box initialization flag
  Dim WrkCol As New List(Of WrkData) 'Working list (collection)
  Dim ObjKey As String 'Selected object key
  Dim ObjTyp As String 'Selected object type
  Dim ObjPrp As String 'Selected object property
  ''' <summary>
  ''' Holds "TYPE.PROP", or "TYPE(key).PROP" when a key is set.
  ''' </summary>
  Dim TmpRul As String 'Combined rule member
  ''' <summary>
  ''' A value type, so each assignment to or from WrkCol copies all five fields.
  ''' </summary>
  Private Structure WrkData 'Data from dictionary
    Public ExpRul As String 'Expression member - TYPE(key).PROP
    Public XlsFil As String 'Excel file name
    Public XlsCel As String 'Excel cell name
    Public FacOpt As Integer 'Numeric factor operator (none, add, subtract, multiply, divide)
    Public FacVal As Single 'Numeric factor value
  End Structure

  ''' <summary>
  ''' Accept button
  ''' </summary>
  Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
    ' Only Accept writes to the drawing. Every edit before this changes WrkCol alone.
    XRecordWrite() 'Write records
    Me.Close() 'Close form
  End Sub

  ''' <summary>
  ''' Cancel button
  ''' </summary>
  Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
    Me.Close() 'Close form
  End Sub

  ''' <summary>
  ''' Check Excel button
  ''' </summary>
  Private Sub ChkSta_Click(sender As Object, e As EventArgs) Handles ChkSta.Click
    DisplayInfo() 'Display Excel data
  End Sub

  ''' <summary>
  ''' Clear current entry fields
  ''' </summary>
  Private Sub ClearFields()

    RuleLabel.Text = "Rule:" 'Reset rule label
    ObjTypes.Text = "" 'Reset object type
    ObjProps.Text = "" 'Reset object property
    FileName.Text = "" 'Reset file name
    CelNam.Text = "" 'Reset cell name
    FactorOption.Text = "(None)" 'Reset numeric factor operator
    FactorValue.Text = "0.00" 'Reset numeric factor value

  End Sub

  ''' <summary>
  ''' Display current Excel information
  ''' </summary>
  Private Sub DisplayInfo()

    Try 'to get a running instance
      ' GetObject with no path attaches to a running Excel and throws if there is none; the Catch
      ' below handles that.
      Dim XLCS As Object = GetObject(, "Excel.Application")
      Dim WSHT As Object = XLCS.ActiveSheet 'Get active sheet
      Dim CELL As Object = XLCS.Selection 'Get active cell
      ProcFile.Text = XLCS.ActiveWorkbook.FullName 'Get active workbook name
      ProcSheet.Text = XLCS.ActiveWorkbook.ActiveSheet.Name 'Get active sheet name
      ' A multi-cell selection has no single row or column, so the labels show "." instead.
      If CELL.Rows.Count > 1 Or CELL.Columns.Count > 1 Then
        CurRow.Text = "."
        CurCol.Text = "."
        MsgBox("Please select a single cell in Excel!", vbOKOnly + vbExclamation)
      Else
        ProcFile.Text = XLCS.ActiveWorkbook.FullName 'Get active workbook name
        ProcSheet.Text = XLCS.ActiveWorkbook.ActiveSheet.Name 'Get active sheet name
        CurRow.Text = CELL.Row 'Get active cell row
        CurCol.Text = CELL.Column 'Get active cell column
      End If
      If XLCS.ActiveWorkbook.Saved = False Then 'Check for unsaved file
        ' A workbook that has never been saved has a FullName with no directory separator, such as "Book1".
        If InStr(ProcFile.Text, IO.Path.DirectorySeparatorChar) = 0 Then 'New unsaved file
          MsgBox("Your Excel file does not appear to be saved.  Switch" & vbCrLf & _
                 "to Excel and save to a valid file/path/name.", vbOKOnly + vbExclamation)
        End If
      End If
      XLCS = Nothing 'Release Excel

    Catch ex As Exception 'Excel error
      MsgBox("Microsoft Excel does not appear to be ready.", vbOKOnly + vbExclamation, Text)

    End Try

  End Sub

  ''' <summary>
  ''' Add button
  ''' </summary>
  Private Sub ExpAdd_Click(sender As Object, e As EventArgs) Handles ExpAdd.Click

    If Me.FileName.Text = "" Then 'No Excel file specified
      Me.FileName.Text = Me.ProcFile.Text 'Use current Excel file
    End If

    If Me.CelNam.Text = "" Then 'No Excel cell specified
      Dim XLCS As Object = Nothing
      Try 'Attempt to get current cell name
        XLCS = GetObject(, "Excel.Application")
        ' Name.Name throws when the active cell or region has no defined name, and that leads into
        ' the temporary name below.
        Dim XLCL As String = XLCS.ActiveCell.Name.Name 'Get active cell (region) name
        Me.CelNam.Text = XLCL 'Set current cell name
      Catch ex As Exception
        'No current cell name (multiple cells selected), create a temporary cell name:
        Dim XLNM As String = "XLTOOL_" & SupExtDateTime.DateTimeKey(Nothing) 'Format key for name
        Me.CelNam.Text = XLNM 'Set current cell name
        Try 'to add temporary name
          XLCS.Names.Add(XLNM, XLCS.Selection) 'Add temporary name
        Catch ex2 As Exception
          'Do nothing else at this time...
        End Try
      End Try
      XLCS = Nothing
    End If

    'Add item to working list:
    TmpRec.ExpRul = TmpRul
    TmpRec.XlsFil = Me.FileName.Text
    TmpRec.XlsCel = Me.CelNam.Text
    ' FacOpt is the combo index: 0 None, 1 Add, 2 Subtract, 3 Multiply, 4 Divide. This follows the
    ' order in which MainForm_Load adds the items.
    TmpRec.FacOpt = Me.FactorOption.SelectedIndex
    If Not IsNumeric(Me.FactorValue.Text) Then 'Factor must be a number
      MsgBox("Please enter a numeric factor value.", vbOKOnly + vbExclamation, Text)
      Exit Sub
    End If
    TmpRec.FacVal = CSng(Me.FactorValue.Text)

    'Evaluate Value Expression:
    Dim EXPR As String = "" 'String result
    Dim RSLT As Object = SecPropLinkSupp.EvalExpression(TmpRul) 'Evaluated expression
    Select Case VarType(RSLT) 'Evaluate the data
      Case vbSingle, vbDouble 'Real number
        ' Factoring applies only to Single or Double results. Integer, string and other results
        ' are written without the factor.
        Select Case TmpRec.FacOpt 'Adjust by factor
          Case 1 'Add
            RSLT = RSLT + TmpRec.FacVal
          Case 2 'Subtract
            RSLT = RSLT - TmpRec.FacVal
          Case 3 'Multiply
            RSLT = RSLT * TmpRec.FacVal
          Case 4 'Divide
            RSLT = RSLT / TmpRec.FacVal
        End Select
        ' Example: 12.5 with Multiply and a factor of 2 gives "25.000000000000000", with fifteen
        ' fixed decimals.
        EXPR = Format(RSLT, "0.000000000000000")
      Case vbInteger, vbLong 'Integer number
        EXPR = Format(RSLT, "0")
      Case vbString 'String (text)
        EXPR = CStr(RSLT)
      Case Else 'Other data type
        If RSLT IsNot Nothing Then
          EXPR = RSLT.ToString
        Else
          EXPR = "???"
        End If
    End Select

    Try 'Set value in Excel
      Dim XLCS As Object = GetObject(, "Excel.Application")
      With XLCS 'Write data to cell
        ' The value is written as text to the active cell, not to the cell named in CelNam.
        .ActiveCell.Value = EXPR
        If MoveDown.Checked = True Then
          .Cells(.ActiveCell.Row + 1, XLCS.ActiveCell.Column).Activate() 'Move down one row
        ElseIf MoveUp.Checked = True Then
          .Cells(.ActiveCell.Row - 1, XLCS.ActiveCell.Column).Activate() 'Move up one row
        ElseIf MoveRight.Checked = True Then
          .Cells(XLCS.ActiveCell.Row, .ActiveCell.Column + 1).Activate() 'Move right one column
        ElseIf MoveLeft.Checked = True Then
          .Cells(XLCS.ActiveCell.Row, .ActiveCell.Column - 1).Activate() 'Move left one column
        End If
        ' These read the cell after the move, so the labels show where the next Add will write.
        Me.CurRow.Text = .ActiveCell.Row 'Get active cell row
        Me.CurCol.Text = .ActiveCell.Column 'Get active cell column
      End With
      XLCS = Nothing
    Catch ex As Exception
      'Do nothing at this time
    End Try

    'Refresh fields and list:
    ClearFields()
    ' TmpRec was filled before ClearFields, so clearing the fields does not change the member that
    ' is added.
    WrkCol.Add(TmpRec) 'Add member
    UpdateList()

  End Sub


  ''' <summary>
  ''' Clear button
  ''' </summary>
  Private Sub ExpClr_Click(sender As Object, e As EventArgs) Handles ExpClr.Click

    ClearFields() 'Clear fields
    ' The entry fields are cleared whatever the answer; the list is cleared only on Yes.
    Dim RESP As MsgBoxResult = MsgBox("Clear Expression List Also?", MsgBoxStyle.YesNo, "Expression Clear")
    If RESP = vbYes Then
      WrkCol.Clear() 'Remove all members
      UpdateList()
    End If
  End Sub

  ''' <summary>
  ''' Delete button
  ''' </summary>
  Private Sub ExpDel_Click(sender As Object, e As EventArgs) Handles ExpDel.Click

    ' The index is valid only while a list item is selected. ExpDel is enabled only by
    ' ExpLst_SelectedIndexChanged and disabled again by UpdateList.
    WrkCol.RemoveAt(ExpLst.SelectedIndex) 'Remove member
    UpdateList()

  End Sub

  ''' <summary>
  ''' Expression list
  ''' </summary>
  Private Sub ExpLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ExpLst.SelectedIndexChanged

    'Set object values:
    If ExpLst.SelectedIndex < 0 Then Exit Sub 'No item selected

    IsInit = True 'Initialize
    ExpDel.Enabled = True 'Enable button
    ExpUpd.Enabled = True 'Enable button

    TmpRec = WrkCol.Item(ExpLst.SelectedIndex)
    Dim DOT As Integer = TmpRec.ExpRul.LastIndexOf("."c) 'Property follows the last period
    ObjTyp = TmpRec.ExpRul.Substring(0, DOT) 'Get type
    ObjPrp = TmpRec.ExpRul.Substring(DOT + 1) 'Get property
    ObjKey = ""
    ' Example: "BLOCK(Door).COUNT" splits into "BLOCK(Door)" and "COUNT". Here STR = 6 and ENP =
    ' 11, so Mid takes 4 characters from position 7, giving "Door", and the type becomes "BLOCK".
    If InStr(ObjTyp, "(") <> 0 Then
      Dim STR As Integer = InStr(ObjTyp, "(")
      Dim ENP As Integer = InStr(ObjTyp, ")")
      ObjKey = Mid(ObjTyp, STR + 1, ENP - STR - 1) 'Get object key
      ObjTyp = Mid(ObjTyp, 1, STR - 1) 'Remove key
    End If

    ' This rebuilds TmpRul from the parsed parts, so Update without further edits writes back the
    ' same rule.
    ShowRule() 'Set rule label

    ObjTypes.Text = ObjTyp
    ObjProps.Text = ObjPrp

    'Set other fields:
    FileName.Text = TmpRec.XlsFil 'Excel file name
    CelNam.Text = TmpRec.XlsCel 'Excel cell name
    FactorOption.SelectedIndex = TmpRec.FacOpt 'Selected numeric factor option
    FactorValue.Text = Format(TmpRec.FacVal, "0.0000") 'Get numeric factor value

    IsInit = False 'Initialized

  End Sub

  ''' <summary>
  ''' Sort button
  ''' </summary>
  Private Sub ExpSrt_Click(sender As Object, e As EventArgs) Handles ExpSrt.Click

    ' String.Compare with no options is culture-aware and case-sensitive.
    WrkCol.Sort(Function(A As WrkData, B As WrkData) String.Compare(A.ExpRul, B.ExpRul)) 'Sort list by rule
    UpdateList()

  End Sub

  ''' <summary>
  ''' Update member button
  ''' </summary>
  Private Sub ExpUpd_Click(sender As Object, e As EventArgs) Handles ExpUpd.Click

    ' The list box rows are rebuilt from WrkCol in order, so ExpLst.SelectedIndex addresses the
    ' same member in WrkCol.
    TmpRec = WrkCol.Item(ExpLst.SelectedIndex) 'Get original member
    'Assign updated member (main info is object rules):
    TmpRec.ExpRul = TmpRul
    TmpRec.XlsFil = Me.FileName.Text
    TmpRec.XlsCel = Me.CelNam.Text
    TmpRec.FacOpt = Me.FactorOption.SelectedIndex
    If Not IsNumeric(Me.FactorValue.Text) Then 'Factor must be a number
      MsgBox("Please enter a numeric factor value.", vbOKOnly + vbExclamation, Text)
      Exit Sub
    End If
    TmpRec.FacVal = CSng(Me.FactorValue.Text)
    WrkCol.Item(ExpLst.SelectedIndex) = TmpRec 'Put replacement member
    UpdateList() 'Update list

  End Sub

  ''' <summary>
  ''' Help button
  ''' </summary>
  Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click

    SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), "SecExpressions") 'Show help

  End Sub

  ''' <summary>
  ''' KeyPreview
  ''' </summary>
  Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

    If e.KeyCode = Keys.Escape Then 'Check for Esc key
      ' Closing here skips XRecordWrite, so list edits are discarded, as they are with Cancel.
      Me.Close() 'Close form
    End If

  End Sub

  ''' <summary>
  ''' Load form
  ''' </summary>
  Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) Then SupExtControls.SetDark(Me) 'Set dark theme

    ClearFields() 'Clear fields
    ObjTypes.Items.Clear() 'Clear list
    ObjTypes.Items.Add("BLOCK")
    ObjTypes.Items.Add("DIMENSION")
    ObjTypes.Items.Add("LAYER")
    ObjTypes.Items.Add("LINE")
    ObjTypes.Items.Add("LWPOLYLINE")
    ObjTypes.Items.Add("MTEXT")
    ObjTypes.Items.Add("REGION")
    ObjTypes.Items.Add("SYSVAR")
    ObjTypes.Items.Add("TEXT")

    'Set numeric factor options:
    FactorOption.Items.Add("(None)")
    FactorOption.Items.Add("Add")
    FactorOption.Items.Add("Subtract")
    FactorOption.Items.Add("Multiply")
    FactorOption.Items.Add("Divide")

    ' Excel info is read before the records so that ProcFile is filled; ExpAdd uses it as the
    ' default file name.
    DisplayInfo() 'Display Excel info
    XRecordRead() 'Read records
    UpdateList() 'Update list
    ' KeyPreview lets the Esc key reach MainForm_KeyDown even when a child control has focus.
    Me.KeyPreview = True 'Check keystroke

  End Sub

  ''' <summary>
  ''' Visible change
  ''' </summary>
  Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

    If Me.Visible = True Then
      Dim FND As Boolean = False
      For Each SCR As Screen In Screen.AllScreens
        Dim WRK As Rectangle = SCR.WorkingArea
        Dim ACT As New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)
        ' The form counts as visible only if it fits wholly inside one screen's working area. A
        ' form spanning two monitors is re-centred.
        If WRK.Contains(ACT) Then
          FND = True
          Exit For
        End If
      Next
      If FND = False Then
        Me.CenterToParent()
      End If
    End If

  End Sub

  ''' <summary>
  ''' Object property selected
  ''' </summary>
  Private Sub ObjProps_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ObjProps.SelectedIndexChanged

    ObjPrp = ObjProps.Text
    ShowRule()

  End Sub

  ''' <summary>
  ''' Object type selected
  ''' </summary>
  Private Sub ObjTypes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ObjTypes.SelectedIndexChanged

    'Load properties:
    Me.ObjProps.Items.Clear() 'Clear list
    Select Case Me.ObjTypes.Text 'Populate properties
      Case "BLOCK" : Me.ObjProps.Items.Add("COUNT")
      Case "DIMENSION" : Me.ObjProps.Items.Add("MEASUREMENT")
      Case "LAYER" : Dim TMP() As String = {"AREA", "LENGTH"} : Me.ObjProps.Items.AddRange(TMP)
      Case "LINE" : Dim TMP() As String = {"LENGTH"} : Me.ObjProps.Items.AddRange(TMP)
      Case "LWPOLYLINE" : Dim TMP() As String = {"AREA", "LENGTH"} : Me.ObjProps.Items.AddRange(TMP)
      Case "MTEXT", "TEXT" : Me.ObjProps.Items.Add("TEXTSTRING")
      Case "REGION" : Dim TMP() As String = {"AREA", "PERIMETER"} : Me.ObjProps.Items.AddRange(TMP)
      Case "SYSVAR" : Dim TMP() As String = {"DWGNAME", "DWGPREFIX"} : Me.ObjProps.Items.AddRange(TMP)
    End Select

    ' The property list is refilled even while initializing, so the stored property can be
    ' selected afterwards.
    If IsInit = False Then 'Select object from drawing if not initializing
      Me.ObjProps.Text = "" 'Reset properties
      ObjTyp = Me.ObjTypes.Text 'Get type
      ObjKey = "" 'Reset key
      ObjPrp = "" 'Reset property
      Select Case Me.ObjTypes.Text

        Case "BLOCK" 'Block name
          Using DT As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            Dim ITMS As New List(Of String) 'Object list
            ITMS.AddRange(SupExtDatabase.BlockList(SupExtDatabase.ActDbs(), False, False).ToArray) 'Add block names
            If ITMS.Count > 0 Then 'Found some
              Dim RES As String = GenSelectMod.SelectItem("Select Block", ITMS, False) 'Get selection
              If RES.Length > 0 Then 'Entry selected
                ObjKey = RES 'Use key
              Else
                Me.ObjTypes.Text = "" 'Cancelled, reset type
              End If
            End If
            ShowRule() 'Show rule
            DT.Commit()
          End Using

        Case "LAYER" 'Layer name
          Using DT As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            Dim ITMS As New List(Of String) 'Object list
            ITMS.AddRange(SupExtDatabase.LayerList(SupExtDatabase.ActDbs(), False).ToArray) 'Add layer names
            If ITMS.Count > 0 Then 'Found some
              Dim RES As String = GenSelectMod.SelectItem("Select Layer", ITMS, False) 'Get selection
              If RES.Length > 0 Then 'Entry selected
                ObjKey = RES 'Use key
              Else
                Me.ObjTypes.Text = "" 'Cancelled, reset type
              End If
            End If
            ShowRule() 'Show rule
            DT.Commit()
          End Using

        ' SYSVAR rules carry no key, giving rules like "SYSVAR.DWGNAME".
        Case "SYSVAR" 'System variable

        Case Else 'Get key from object
          ' The form is hidden so the user can pick in the drawing. It is shown again whether or
          ' not the pick succeeded.
          SupExtEditor.FormHide(SupExtEditor.ActEdt(), Me, False) 'Hide form
          Dim PO As New PromptEntityOptions(vbCrLf & "DS> Select Object:")
          Dim OD As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(PO)
          If OD.Status = PromptStatus.OK Then 'Got something
            Using DTA As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
              Dim DXCD() As Short = Nothing 'Return xdata type codes
              Dim DXVL() As Object = Nothing 'Return xdata type values
              Dim ObjID As ObjectId = OD.ObjectId 'Selected object id
              Dim Obj As Entity = DirectCast(ObjID.GetObject(OpenMode.ForRead), Entity) 'Entity
              ' When the entity already carries xdata, its second value is reused as the key, so
              ' picking the same object again keeps the same rule key.
              Dim RSLT As Boolean = SupExtEntity.XdataGet(Obj, "DSAC_SRCKEY", DXCD, DXVL) 'Get XDATA
              If RSLT = True Then 'Check for existing key
                ObjKey = CStr(DXVL(1)) 'Set key
              Else
                ObjKey = SupExtDateTime.DateTimeKey(Nothing) 'Generate key
                Dim DXCU(1) As Short 'XDATA codes
                Dim DXVU(1) As String 'XDATA values
                ' Code 1001 names the xdata application and code 1000 holds the key string.
                DXCU(0) = 1001 : DXVU(0) = "DSAC_SRCKEY" 'XDATA key code
                DXCU(1) = 1000 : DXVU(1) = ObjKey 'XDATA key value
                SupExtEntity.XdataSet(Obj, DXCU, DXVU) 'Set key value
              End If
              ShowRule() 'Show rule
              DTA.Commit()
            End Using
          Else
            Me.ObjTypes.Text = "" 'Cancelled, reset type
          End If
          SupExtEditor.FormShow(SupExtEditor.ActEdt(), Me, False) 'Show form

      End Select
    End If

  End Sub

  ''' <summary>
  ''' Show current rule in string
  ''' </summary>
  Private Sub ShowRule()

    If ObjKey = "" Then 'No key
      TmpRul = ObjTyp & "." & ObjPrp
    Else 'Has key
      TmpRul = ObjTyp & "(" & ObjKey & ")." & ObjPrp
    End If
    RuleLabel.Text = "Rule: " & TmpRul 'Show rule

  End Sub

  ''' <summary>
  ''' Update list box
  ''' </summary>
  Private Sub UpdateList()

    ExpLst.Items.Clear() 'Clear list
    For Each TMP As WrkData In WrkCol 'Go through list
      TmpRec = TMP
      ExpLst.Items.Add(TmpRec.ExpRul) 'Add rule
    Next
    'Reset controls:
    ExpDel.Enabled = False 'Disable delete button
    ExpUpd.Enabled = False 'Disable update button

  End Sub

  ''' <summary>
  ''' Read records from Xrecord
  ''' </summary>
  Private Sub XRecordRead()

    WrkCol.Clear() 'Reset list
    Dim DB As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
      Using TR As Transaction = DB.TransactionManager.StartTransaction
        Using OD As DBDictionary = TR.GetObject(DB.NamedObjectsDictionaryId, OpenMode.ForRead)
          If OD.Contains(DicNam) Then
            Using DC As DBDictionary = TR.GetObject(OD.GetAt(DicNam), OpenMode.ForRead)
              For Each ITM As DBDictionaryEntry In DC
                Using RC As Xrecord = TR.GetObject(DC.GetAt(ITM.Key), OpenMode.ForRead, False)
                  For Each TVL As TypedValue In RC.Data
                    Dim CDE As Short = TVL.TypeCode
                    Dim VAL As Object = TVL.Value
                    Select Case CDE
                      Case 300 : TmpRec.ExpRul = CStr(VAL)
                      Case 301 : TmpRec.XlsFil = CStr(VAL)
                      Case 302 : TmpRec.XlsCel = CStr(VAL)
                      Case 303 : TmpRec.FacOpt = CInt(VAL)
                      Case 304 : TmpRec.FacVal = CSng(VAL)
                    End Select
                  Next
                  ' WrkData is a structure, so Add stores a copy of TmpRec. Any code missing from
                  ' a record keeps the value left by the previous record.
                  WrkCol.Add(TmpRec) 'Assign new member
                End Using
              Next
            End Using
          End If
        End Using
      End Using

  End Sub

  ''' <summary>
  ''' Write records to Xrecord
  ''' </summary>
  Private Sub XRecordWrite()

    Dim DB As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
      Using TR As Transaction = DB.TransactionManager.StartTransaction
        Using OD As DBDictionary = TR.GetObject(DB.NamedObjectsDictionaryId, OpenMode.ForWrite)
          If OD.Contains(DicNam) Then 'Check for dictionary name
            ' The whole dictionary is dropped and rebuilt on every write, so deleted or reordered
            ' members leave no stale records behind. An empty list leaves no dictionary at all.
            OD.Remove(DicNam) 'Remove dictionary
          End If
          If WrkCol.Count > 0 Then 'Check for members
            Using DC As New DBDictionary 'Create dictionary
              Dim ITM As Integer = 0 'Setup counter
              OD.SetAt(DicNam, DC) 'Add dictionary
              TR.AddNewlyCreatedDBObject(DC, True) 'Transaction add
              For Each TMP As WrkData In WrkCol 'Go through list
                TmpRec = TMP 'Get member
                Using RB As New ResultBuffer 'Setup list buffer
                  Dim RC As New Xrecord 'Setup record
                  RB.Add(New TypedValue(300, TmpRec.ExpRul)) 'Add type entry
                  RB.Add(New TypedValue(301, TmpRec.XlsFil)) 'Add file entry
                  RB.Add(New TypedValue(302, TmpRec.XlsCel)) 'Add cell entry
                  ' The factor option and value are stored as strings under 303 and 304;
                  ' XRecordRead turns them back with CInt and CSng.
                  RB.Add(New TypedValue(303, TmpRec.FacOpt.ToString)) 'Add numeric factor option
                  RB.Add(New TypedValue(304, TmpRec.FacVal.ToString)) 'Add numeric factor value
                  RC.Data = RB 'Add data
                  ' Keys run 00000, 00001 and so on in list order, so the order in which the
                  ' dictionary is read back matches the order shown here.
                  DC.SetAt(Format(ITM, "00000"), RC) 'Setup member
                  TR.AddNewlyCreatedDBObject(RC, True) 'Transaction add
                End Using
                ITM += 1 'Increment counter
              Next
            End Using
          End If
        End Using
        TR.Commit()
      End Using

  End Sub


End Class
