#Region "Imports directives"
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports ClosedXML.Excel
Imports Microsoft.Win32

#End Region

''' <summary>
''' Dialog that creates a linked block from either a running Excel session (AppMod "ActiveX") or an
''' .xlsx file read directly (AppMod "Direct"). Only the frame for the current mode is shown.
''' </summary>
Public Class PriCreateNew

#Region "Class level variables"

    ''' <summary>
    ''' Set once ActInitialize has run, so the registry check happens only once per dialog instance.
    ''' </summary>
    Dim ActIni As Boolean = False   'Flags Active Object initialize routine complete
    Dim UseRel As Boolean = False   'Use relative links if true
    ''' <summary>
    ''' Stays True until the end of MainForm_Load, so that loading saved settings into the controls
    ''' does not run their change handlers.
    ''' </summary>
    Dim IsInit As Boolean = True    'Flags initialization in progress

#End Region

#Region "Class control events"

#Region "'Button' events"

    ''' <summary>
    ''' Builds the block, inserts it, and attaches the link XDATA that later updates rely on. Every
    ''' step runs inside one transaction, and that transaction is committed even when drawing fails.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles Accept.Click
        Dim ErrMsg As String = ""
        ' In ActiveX mode nothing is checked here; connection errors are reported later by
        ' ExcelComDriver.
        If AppMod = "ActiveX" Then
        ElseIf AppMod = "Direct" AndAlso Not IO.File.Exists(DirFil.Text) Then
            ErrMsg = "Spreadsheet File Not Selected or Missing"
        End If
        If ErrMsg.IsInvalid Then
            Dim selId As ObjectId = ObjectId.Null
            ' The time-based name is only the default. In Direct mode it is replaced by the chosen
            ' range or sheet name, and in ActiveX mode it is also written back to Excel as the
            ' range name.
            Dim blkNam As String = "XL2CAD_" & DateTimeKey(Nothing)
            Using actTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                ' The style is re-read from its file at accept time, so edits made to the style
                ' while the dialog is open are picked up.
                StySet = SettingsRead(FindStyleByName(StyLst.Text, "XSF"))
                Dim blkRec As BlockTableRecord
                Dim blkId As ObjectId
                Dim colSuf() As String = {"Fill", "Line", "Text"}
                Dim sufDat As List(Of String) = LayerList(ActDbs, False)
                For Each sufChr As String In colSuf
                    Dim stySuf As String = sufChr & "Layer"
                    ' Only the Fill, Line and Text layers named in the style are created. An
                    ' "OvrCol" value is treated as an ACI colour index and overrides that layer's
                    ' colour.
                    If StySet(stySuf).IsValid Then
                        Dim idLay As ObjectId = LayerAdd(ActDbs, StySet(stySuf), -1)
                        If StySet(sufChr & "OvrCol").Length > 0 Then
                            CType(idLay.GetObject(OpenMode.ForWrite),
                            LayerTableRecord).Color =
                                Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci,
                                                     CType(StySet(sufChr & "OvrCol"), Short))
                        End If
                    End If
                Next
                Dim pthDwg As String = ""
                Dim blkDat As Boolean = False
                ' Commas are turned into periods before conversion, so a scale typed as "1,25" is
                ' read as 1.25.
                Dim pntScl As Double = SclFac.Text.Replace(",", ".").ToDouble
                ' The block definition is added before any data is read.
                blkId = BlockAdd(ActDbs, blkNam)
                'Read data from Spreadsheet
                If AppMod = "ActiveX" Then
                    Using brdExc As New ExcelComDriver(0, True)
                        If brdExc.Connected Then
                            Cursor = Cursors.WaitCursor
                            pthDwg = brdExc.FileName
                            'Initiate write of data to block
                            Dim xlsTmp As String = brdExc.RangeToFile(CType(pntScl, Single))
                            If xlsTmp.IsValid Then
                                blkDat = DrawToBlock(xlsTmp, blkId)
                                'Cleanup image
                                System.IO.File.Delete(xlsTmp)
                                'Assign the range name to the block name
                                brdExc.RangeName = blkNam
                                ' The workbook is saved only when asked, so without this the new
                                ' range name exists only in the open session.
                                If ConSav.Checked Then brdExc.SaveFile()
                            Else
                                ErrMsg = "Unable to process designated range !!!"
                            End If
                            Cursor = Cursors.Default
                        Else
                            EchoString(ActEdt, brdExc.LastError, True)
                            ErrMsg = brdExc.LastError
                        End If
                    End Using
                ElseIf AppMod = "Direct" Then
                    pthDwg = DirFil.Text
                    ' The block name becomes the selected range name or sheet range string, and
                    ' this value is also what GetRangeCells looks up.
                    If RngOpt.Checked Then
                        blkNam = RngLst.Text
                    ElseIf ShtOpt.Checked Then
                        blkNam = ShtLst.Text
                    End If
                    Dim xlsRan As ExcelXmlDriver.TableData =
                        ExcelXmlDriver.GetRangeCells(pthDwg, blkNam, DwgPath(ActEdt))
                    If xlsRan.ValRes Then
                        blkDat = DrawToBlock(xlsRan, blkId)
                    Else
                        ErrMsg = "Error Obtaining Spreadsheet Data"
                    End If
                End If
                ' If reading failed, blkDat is still False, so the "Error drawing" message below
                ' also appears.
                If ErrMsg.IsValid Then MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "XL2CAD Error")
                If blkDat Then
                    blkRec = blkId.GetObject(OpenMode.ForRead)
                    Dim insPnt As New Point3d(HorPos.Text.ToDouble,
                                              VerPos.Text.ToDouble, 0.0)
                    Dim brfIns As BlockReference = AddInsert(ActSpc, blkRec, insPnt,
                                                             1.0, 0.0, Nothing)
                    'Assign block reference to insertion layer
                    If HasValidKey(StySet, "InsLayer") Then
                        brfIns.LayerId = LayerAdd(ActDbs, StySet("InsLayer"), -1)
                    End If
                    ' ByLayer, so the reference takes its colour from the insertion layer.
                    brfIns.ColorIndex = SupExtColorAcd.ColorByLayer
                    Dim corPth As String = pthDwg
                    Dim datPth As String = pthDwg
                    ' A relative path needs a saved drawing to be relative to. If none can be
                    ' made, relative mode is switched off for the rest of this dialog session and
                    ' the absolute path is stored.
                    If UseRel AndAlso ActEdt.Titled Then
                        Dim relPth As String =
                            GetRelativePath(ActEdt.FullName, pthDwg)
                        If relPth.Length > 0 Then
                            'Set relative path if requested and available
                            corPth = relPth
                        Else
                            'Disable relative path mode for the session
                            UseRel = False
                        End If
                    End If
                    'When reading the date for relative paths first we
                    'must identify if it is a relative path, then convert
                    'it back to a full path starting with the long file name
                    'host before checking the date.
                    If IsRelativeName(corPth) Then
                        ' The timestamp must be read from a full path, even when a relative path
                        ' is what gets stored.
                        datPth = GetRelativeRev(ActEdt.FullName, corPth)
                    End If
                    'Standard insertion XDATA for the block reference
                    '0  "DSTP_XL2CAD"                  Application name
                    '1  "V.V.R.S"                   XL2CAD version
                    '2  pthDwg                      Full path
                    '3  "0"                         Update status ("0" or "1")
                    '4  blkNam                      Worksheet name
                    '5  File timestamp              Date/Time
                    '6  StySet                      Style Set
                    '7  pntScl                      Insertion point scale factor
                    'For shared database information relevant to each block
                    'insertion, nonetheless, we will store that information with
                    'each insert using the standard internal (non-shared) call.
                    Dim xdtCod(7) As Short
                    Dim xdtVal(7) As String
                    ' Group code 1001 holds the registered application name. The following 1000
                    ' codes are strings, so their order and positions must match what the update
                    ' code reads.
                    xdtCod(0) = 1001
                    xdtVal(0) = AppNam
                    xdtCod(1) = 1000
                    xdtVal(1) = "6.00"
                    xdtCod(2) = 1000
                    ' This may be relative, unlike datPth.
                    xdtVal(2) = corPth
                    xdtCod(3) = 1000
                    xdtVal(3) = "0"
                    xdtCod(4) = 1000
                    xdtVal(4) = blkNam
                    xdtCod(5) = 1000
                    ' The file date is stored as text in the current culture's date format.
                    xdtVal(5) = IO.File.GetLastWriteTime(datPth).ToString
                    xdtCod(6) = 1000
                    xdtVal(6) = StyLst.Text
                    xdtCod(7) = 1000
                    ' Six decimals are kept; for example, 1.25 is stored as "1.250000".
                    xdtVal(7) = Format(pntScl, "0.000000")
                    XdataSet(brfIns, xdtCod, xdtVal)
                    selId = brfIns.ObjectId
                Else
                    MsgBox("Error drawing contents to block definition",
                           MsgBoxStyle.Exclamation, "XL2CAD Error")
                End If
                actTrs.Commit()
            End Using
            'Ensure a valid ObjectId has been assigned to brfIns before taking
            'any post work on the insertion.
            If selId.IsValid Then
                'Center the display on the object if requested
                If ZomAre.Checked Then
                    'Facilitate the zoom window with a small view margin
                    Using actTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                        ' The extents are read in a new transaction because the first one is
                        ' already committed.
                        Dim blkRef As BlockReference = selId.GetObject(OpenMode.ForRead)
                        ' The 0.05 margin keeps the block from touching the view edges.
                        Call ZoomWindow(ActEdt, blkRef.GeometricExtents.MinPoint,
                                        blkRef.GeometricExtents.MaxPoint, 0.05)
                        actTrs.Commit()
                    End Using
                    Call Redraw(ActEdt, Nothing, 1)
                End If
                'Open the link alert dialog if requested
                If RegGetValue("XL2CAD", "Create", "NewLnk", True) = True Then
                    ' Shown only when the "NewLnk" setting is on (the default is True).
                    Dim newLnk As New PriLinkAlert
                    newLnk.LinkName.Text = "Name: " & blkNam
                    Bricscad.ApplicationServices.Application.ShowModalDialog(newLnk)
                End If
            End If
            'Close this dialog if directed to do so
            If ClsDia.Checked Then Call Close()
        Else
            ' The dialog caption is used as the message title here.
            MsgBox(ErrMsg, MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub ChkMos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConChk.Click
        'Refresh or check what Office application is running
        DisplayStatus()
    End Sub

    Private Sub DirSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DirSel.Click
        Dim FilDlg As New System.Windows.Forms.OpenFileDialog
        FilDlg.Filter = "Excel OpenXML Spreadsheet (*.xlsx)|*.xlsx"
        FilDlg.Title = "Select Spreadsheet"
        If FilDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Cleared first, so that names from a previously chosen workbook never remain after a
            ' failed open.
            DirFil.Text = ""
            RngLst.Items.Clear()
            ShtLst.Items.Clear()
            Try
                DirFil.Text = FilDlg.FileName
                Using ClsXlb As XLWorkbook = New XLWorkbook(DirFil.Text)
                    Dim relNam As String
                    For Each nxtRng As IXLNamedRange In ClsXlb.NamedRanges
                        ' Names are upper-cased, and only names that resolve to a range in the
                        ' workbook are listed.
                        relNam = nxtRng.Name.ToUpper
                        If ClsXlb.Range(relNam) IsNot Nothing Then
                            RngLst.Items.Add(relNam)
                        End If
                    Next
                    For Each nxtSht As IXLWorksheet In ClsXlb.Worksheets
                        ' Sheet entries hold the range string that RangeString builds, not the
                        ' bare sheet name. That string is later passed to GetRangeCells as the
                        ' block name.
                        ShtLst.Items.Add(ExcelXmlDriver.RangeString(nxtSht))
                    Next
                    If RngLst.Items.Count > 0 Then
                        RngLst.Enabled = True
                        RngLst.SelectedIndex = 0
                        RngOpt.Enabled = True
                        RngOpt.Checked = True
                    Else
                        ' With no named ranges, sheet mode is forced and the range option stays
                        ' disabled.
                        ShtOpt.Checked = True
                    End If
                    ShtOpt.Enabled = True
                    ShtLst.Enabled = True
                    ShtLst.SelectedIndex = 0
                    DirFil.Text = FilDlg.FileName
                    ' Called directly because CheckedChanged does not fire when the option was
                    ' already checked.
                    Call DirectOptionChanged(Nothing, Nothing)
                End Using
            Catch ex As Exception
                MsgBox("Error opening file, appears locked (open in Excel?)",
                       MsgBoxStyle.Exclamation, Text)
            End Try
        End If
    End Sub

    Private Sub DirectOptionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RngOpt.CheckedChanged, ShtOpt.CheckedChanged
        RngLst.Enabled = RngOpt.Checked
        ShtLst.Enabled = ShtOpt.Checked
    End Sub

    Private Sub InsPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsPik.Click
        ' The dialog is hidden while the point is picked and always shown again afterwards.
        ' Coordinates change only on an OK result.
        ActEdt.FormHide(Me, False)
        Dim getPnt As New PromptPointOptions(vbNewLine & _
                                             "DS> Pick Insertion Point (Upper Left Corner):")
        Dim tstPnt As PromptPointResult = ActEdt.GetPoint(getPnt)
        If tstPnt.Status = PromptStatus.OK Then
            ' Four decimals are written. Accept_Click reads these fields back without the comma
            ' replacement used for the scale.
            HorPos.Text = Format(tstPnt.Value.X, "0.0000")
            VerPos.Text = Format(tstPnt.Value.Y, "0.0000")
        End If
        ActEdt.FormShow(Me, False)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ActEdt.ShowHelp("PriCreateNew")
    End Sub

#End Region

#Region "'CheckBox' events"

    Private Sub RelPth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RelPth.CheckedChanged
        ' Without this guard, restoring the checkbox in Load would query Excel before the form is
        ' shown.
        If Not IsInit Then
            UseRel = RelPth.Checked
            Call DisplayStatus()
        End If
    End Sub

#End Region

#Region "'Form level' events"

    ''' <summary>
    ''' These key names must match the ones read in MainForm_Load; note that ConSav is stored as
    ''' "SavFil".
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Preserve setting to Registry
        RegPutValue("XL2CAD", "Create", "LstSty", StyLst.Text)
        RegPutValue("XL2CAD", "Create", "ZomAre", ZomAre.Checked)
        Call RegPutValue("XL2CAD", "Create", "RelPth", RelPth.Checked)
        RegPutValue("XL2CAD", "Create", "SavFil", ConSav.Checked)
        RegPutValue("XL2CAD", "Create", "ClsDia", ClsDia.Checked)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' This only works because KeyPreview is enabled in Load.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set current theme
        If ActEdt.DarkTheme Then SetDark(Me)
        '-------------------------------------------------------------------
        Text = "XL2CAD " & My.Application.Info.Version.Major.ToString &
                    "." & My.Application.Info.Version.Minor.ToString &
                           " Create New"
        Dim stySav As String
        Dim numFil As List(Of String) = FindStylesAll("XSF")
        For Each fulPth As String In numFil
            StyLst.Items.Add(IO.Path.GetFileNameWithoutExtension(fulPth))
        Next
        stySav = RegGetValue("XL2CAD", "Create", "LstSty", "")
        ' The saved style is restored only if its file still exists. Otherwise the first entry of
        ' the sorted list is used.
        If stySav <> "" AndAlso
        StyLst.Items.Contains(stySav) Then
            StyLst.Text = stySav
        ElseIf StyLst.Text = "" AndAlso
        StyLst.Items.Count > 0 Then
            StyLst.Text = StyLst.Items(0)
        End If
        ZomAre.Checked = RegGetValue("XL2CAD", "Create", "ZomAre", True)
        RelPth.Checked = RegGetValue("XL2CAD", "Create", "RelPth", False)
        ConSav.Checked = RegGetValue("XL2CAD", "Create", "SavFil", False)
        ClsDia.Checked = RegGetValue("XL2CAD", "Create", "ClsDia", True)
        If AppMod = "ActiveX" Then
            ActFrm.Visible = True
            DirFrm.Visible = False
            ActFrm.Dock = DockStyle.Fill
        ElseIf AppMod = "Direct" Then
            ActFrm.Visible = False
            DirFrm.Visible = True
            DirFrm.Dock = DockStyle.Fill
        End If
        ' An untitled drawing has no path to be relative to, so the option is disabled.
        If ActEdt.Titled Then  'Enable relative path option
            UseRel = RelPth.Checked
        Else
            UseRel = False
            RelPth.Enabled = False
        End If
        Me.KeyPreview = True
        'Complete initialization flagging
        IsInit = False
    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object,
                               ByVal e As System.EventArgs) Handles MyBase.Shown
        If AppMod = "ActiveX" Then
            ' Each Excel window is activated and then CAD again, which brings Excel's windows
            ' forward behind the dialog.
            If RegGetValue("XL2CAD", "Defaults", "TogApp", False) = True Then
                'Toggle focus on any active Excel window if configured and Excel is running
                If Process.GetProcessesByName("EXCEL").Length > 0 Then
                    For Each oneApp As Process In Process.GetProcessesByName("EXCEL")
                        If oneApp.MainWindowTitle.IsValid Then AppActivate(oneApp.MainWindowTitle)
                    Next
                    AppActivate(ActEdt.Caption)
                End If
            End If
            'Initialize spreadsheets as needed 
            If Not ActIni Then ActInitialize()
            ' Runs in Shown rather than Load so that any message boxes appear over a visible
            ' dialog.
            DisplayStatus()
        End If
    End Sub

    Private Sub MainForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Visible Then
            Dim blnOnScreen As Boolean = False
            For Each curScn As Screen In Screen.AllScreens
                ' The dialog is recentered if any part of it lies outside every screen's working
                ' area, for example after a monitor is removed.
                If curScn.WorkingArea.Contains(New Drawing.Rectangle(Left, Top, Width, Height)) Then
                    blnOnScreen = True
                    Exit For
                End If
            Next
            If Not blnOnScreen Then Call Me.CenterToParent()
        End If
    End Sub

#End Region

#Region "'ComboBox' events"

    Private Sub StyLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StyLst.SelectedIndexChanged
        Dim fulPth As String = FindStyleByName(StyLst.Text, "XSF")
        Dim styDat As Dictionary(Of String, String) = SettingsRead(fulPth)
        'Containing the PntScale or PntScl value
        If styDat.ContainsKey("PntScale") Then
            SclFac.Text = styDat("PntScale")
        ElseIf styDat.ContainsKey("PntScl") Then
            SclFac.Text = styDat("PntScl")
        End If
    End Sub

#End Region

#End Region

#Region "Class procedures"

    ''' <summary>
    ''' For every Office version whose Excel Security key exists, AccessVBOM is set to 1 when it is
    ''' missing or 0. Versions without that key are left alone.
    ''' </summary>
    Private Sub ActInitialize()
        'Initialize attributes as needed each session
        Dim lstVer As New List(Of String)
        'Assure current spreadsheet
        'formatted with correct attributes
        Dim datKey As String
        Dim offVer As New List(Of String)(New String() _
            {"16.0", "15.0", "14.0", "12.0", "11.0", "10.0"})
        'Check Microsoft Excel
        For Each offDat As String In offVer
            datKey = "Software\Microsoft\Office\" & offDat & "\Excel\Security"
            Dim regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(datKey)
            Dim tstVbo As Object
            If regKey IsNot Nothing Then
                tstVbo = regKey.GetValue("AccessVBOM")
                If tstVbo Is Nothing Then
                    lstVer.Add(offDat)
                ElseIf tstVbo = 0 Then
                    lstVer.Add(offDat)
                End If
            End If
        Next
        If lstVer.Count > 0 Then
            Dim blnExlRun As Boolean = False
            'Check and alert if Excel is running
            Dim intExl As Integer = Process.GetProcessesByName("EXCEL").Length
            ' If Excel is running, the user is asked to close it first. The values are written
            ' after the message, and the dialog then closes.
            If intExl > 0 Then
                Dim alrMsg As String = "XL2CAD needs to change an Excel setting before it can continue."
                alrMsg &= vbCrLf
                alrMsg &= vbCrLf & "Either this is the first time XL2CAD has executed, or Excel has"
                alrMsg &= vbCrLf & "recently been reinstalled or updated.  To change this setting, Excel"
                alrMsg &= vbCrLf & "needs to be closed and there are currently (" & intExl.ToString & ") sessions running!" & vbCrLf
                alrMsg &= vbCrLf & "Close all sessions of Excel and click OK to continue.  Once this is"
                alrMsg &= vbCrLf & "successful you should not see this message again."
                Dim excAlr As MsgBoxResult = MsgBox(alrMsg,
                                                    MsgBoxStyle.Exclamation, "XL2CAD Configuration")
                blnExlRun = True

            End If
            For Each offDat As String In lstVer
                datKey = "Software\Microsoft\Office\" & offDat & "\Excel\Security"
                ' Opened writable. Each key in lstVer was found to exist in the loop above.
                Dim regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(datKey, True)
                regKey.SetValue("AccessVBOM", 1, RegistryValueKind.DWord)
            Next
            'Close the dialog if Excel was running
            If blnExlRun Then
                ' The form is made invisible before closing so it does not flash on screen.
                Me.Opacity = 0
                Me.Close()
            End If
        End If
        ' Set even when the dialog is closing, so the check is not repeated on this instance.
        ActIni = True
    End Sub 'Initialize

    ''' <summary>
    ''' Refreshes the file name and range size from the running Excel session. It also turns off
    ''' UseRel whenever a relative path is not used.
    ''' </summary>
    Private Sub DisplayStatus()
        'Assumes valid Excel session running
        Using brdExc As New ExcelComDriver(0, True)
            If brdExc.Connected Then
                'Verify a 'real' range is selected
                If brdExc.CheckSelection Then
                    EchoString(ActEdt, "DS> Only One Cell Selected, " & _
                                        "Expanded To Used Range!", True)
                End If
                ConRng.Text = "(" & brdExc.Rows & ") Rows x (" & _
                                    brdExc.Columns & ") Columns"
                If UseRel AndAlso ActEdt.Titled Then
                    Dim relPth As String = _
                        GetRelativePath(ActEdt.FullName, brdExc.FileName)
                    If relPth.IsValid Then
                        ConFil.Text = relPth
                    Else 'Disable relative path/use absolute path
                        ConFil.Text = brdExc.FileName
                        UseRel = False
                    End If
                Else
                    ConFil.Text = brdExc.FileName
                    UseRel = False
                End If
            Else
                EchoString(ActEdt, brdExc.LastError, True)
                MsgBox("Microsoft Excel does not appear to be running." & _
                        vbCrLf & "Launch Excel and open a spreadsheet file.  Then" & _
                        vbCrLf & "return to CAD and choose the 'Check' button" & _
                        vbCrLf & "in the upper left corner of the dialog.",
                        MsgBoxStyle.Exclamation, "XL2CAD Message")
            End If
        End Using
    End Sub

#End Region

End Class
