' Manages named style settings files with the .XSF extension, kept in a Data folder under the
' application directory, through a Windows Forms dialog that works on the active AutoCAD drawing.
' On load, the style list is filled from the files that FindStylesAll returns. The font-style and
' layer combo boxes are filled from the active database inside a transaction. Selecting a style
' reads its key/value pairs into the controls, saving gathers the control values and radio choices
' into a dictionary and writes them out, and deleting removes the file. The IsInit flag stops the
' style list from reloading a file when its text is set in code after a save.
Imports System.IO

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class PriStyleMan
    Inherits System.Windows.Forms.Form

    ' ######################## Form Layout and Declarations ########################

    Public WithEvents Label29 As Label
    ''' <summary>
    ''' On load, each of the four FntLay combo boxes receives the drawing's layer names plus one
    ''' empty entry.
    ''' </summary>
    Public WithEvents FntLayNormal As ComboBox
    Public WithEvents FntLayItalic As ComboBox
    Public WithEvents FntLayBold As ComboBox
    Public WithEvents FntLayBoldItalic As ComboBox

    Public WithEvents FntColNormal As TextBox
    Public WithEvents FntColItalic As TextBox
    Public WithEvents FntColBold As TextBox
    Public WithEvents FntColBoldItalic As TextBox

    Public WithEvents Label30 As Label
    Public WithEvents Label31 As Label
    Public WithEvents LineOvrCol As TextBox
    Public WithEvents CellBord As CheckBox
    Public WithEvents FillData As CheckBox
    Public WithEvents ExcelGrid As CheckBox
    Public WithEvents FontProp As CheckBox
    Public WithEvents Label11 As Label
    Public WithEvents ProFrm As GroupBox
    Public WithEvents ProcShapes As CheckBox
    Public WithEvents ProcImages As CheckBox
    Public WithEvents ProcCharts As CheckBox
    Public WithEvents ProcControls As CheckBox
    Public WithEvents LayFrm As GroupBox
    Public WithEvents FillLayer As TextBox
    ''' <summary>
    ''' This radio pair is saved as ImageMeth, with 1 for ImgCur and 2 for ImgMax, and it is enabled
    ''' only while ProcImages is checked.
    ''' </summary>
    Friend WithEvents ImgMax As RadioButton
    Friend WithEvents ImgCur As RadioButton
    Friend WithEvents Cancel As Button

    ' In-line Layout
    Friend WithEvents StyLyo As TableLayoutPanel
    Friend WithEvents LayLyo As TableLayoutPanel
    Friend WithEvents FntLyo As TableLayoutPanel
    Friend WithEvents InsLyo As TableLayoutPanel
    Friend WithEvents ShtLyo As TableLayoutPanel
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents MidLyo As TableLayoutPanel
    Friend WithEvents BakLyo As TableLayoutPanel
    Friend WithEvents ColLyo As TableLayoutPanel
    Friend WithEvents SizLyo As TableLayoutPanel
    Friend WithEvents ProLyo As TableLayoutPanel
    Friend WithEvents RgtLyo As TableLayoutPanel
    Friend WithEvents LinLyo As TableLayoutPanel
    ''' <summary>
    ''' This radio pair is saved as DrawLinObj, with 1 for DrawPoly and 2 for DrawLine.
    ''' </summary>
    Friend WithEvents DrawLine As RadioButton
    Friend WithEvents DrawPoly As RadioButton
    Friend WithEvents StaStr As StatusStrip
    ''' <summary>
    ''' StaLab shows the full path of the settings file that was last loaded.
    ''' </summary>
    Friend WithEvents StrLbl As ToolStripStatusLabel
    Friend WithEvents StaLab As ToolStripStatusLabel

    ' ######################## Form Closing and Cancel ########################

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    ' ######################## Form Event Handling ########################

    Private Sub InsSelect_Click(sender As Object, e As EventArgs) Handles InsSelect.Click
        ' The transaction covers the layer table read and is committed whether or not a layer is
        ' picked.
        Using myT As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim LayerList As List(Of String) = SupExtDatabase.LayerList(ActDbs, False)
            If LayerList.Count > 0 Then
                Dim Sel As String = GenSelectMod.SelectItem("Select Layer", LayerList, False)
                ' An empty result from SelectItem counts as a cancel and leaves InsLayer
                ' unchanged.
                If Sel.Length > 0 Then
                    InsLayer.Text = Sel
                End If

            End If
            myT.Commit()
        End Using
    End Sub

    Private Sub LayByLinWgt_CheckedChanged(sender As Object, e As EventArgs) Handles LayByLinWgt.CheckedChanged
        ' Unchecking disables both the Head and Poly layer fields, but only the Poly fields take
        ' the form's background colour; Color.Empty restores their default colour when they are
        ' enabled again.
        If LayByLinWgt.Checked = False Then
            HeadHairLay.Enabled = False
            HeadThinLay.Enabled = False
            HeadMedLay.Enabled = False
            HeadThickLay.Enabled = False

            PolyHairLay.Enabled = False
            PolyThinLay.Enabled = False
            PolyMedLay.Enabled = False
            PolyThickLay.Enabled = False


            PolyHairLay.BackColor = BackColor
            PolyThinLay.BackColor = BackColor
            PolyMedLay.BackColor = BackColor
            PolyThickLay.BackColor = BackColor


        Else
            HeadHairLay.Enabled = True
            HeadThinLay.Enabled = True
            HeadMedLay.Enabled = True
            HeadThickLay.Enabled = True

            PolyHairLay.Enabled = True
            PolyThinLay.Enabled = True
            PolyMedLay.Enabled = True
            PolyThickLay.Enabled = True

            PolyHairLay.BackColor = Color.Empty
            PolyThinLay.BackColor = Color.Empty
            PolyMedLay.BackColor = Color.Empty
            PolyThickLay.BackColor = Color.Empty

        End If
    End Sub

    ''' <summary>
    ''' No Handles clause attaches this handler here; when it is wired up, the KeyPreview setting
    ''' made at load lets Escape reach the form before the focused control.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            Close()
        End If

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs)

        ' Theme Support
        If DarkTheme(ActEdt) Then
            ' The theme is applied before the lists are filled, so the styling does not wait on
            ' the database reads.
            SetDark(Me)
        End If

        Dim SetFiles As List(Of String) = FindStylesAll("XSF")
        For Each SetFile In SetFiles
            ' Only the bare file name is listed, so "Plain.XSF" appears as "Plain".
            StyLst.Items.Add(Path.GetFileNameWithoutExtension(SetFile))

        Next

        ' Style and Layer Lists
        Using myT As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Open modelspace
            ModelSpace(ActDbs, OpenMode.ForWrite)

            Dim StyleList As List(Of String) = SupExtDatabase.StyleList(ActDbs, False)
            ' The appended empty entry lets each override combo be set to no style, and the same
            ' list is copied into all four combos.
            StyleList.Add("")
            FntOvrNormal.Items.AddRange(StyleList.ToArray)
            FntOvrBold.Items.AddRange(StyleList.ToArray)
            FntOvrItalic.Items.AddRange(StyleList.ToArray)
            FntOvrBoldItalic.Items.AddRange(StyleList.ToArray)

            Dim LayerList As List(Of String) = SupExtDatabase.LayerList(ActDbs, False)
            LayerList.Add("")
            FntLayNormal.Items.AddRange(LayerList.ToArray)
            FntLayBold.Items.AddRange(LayerList.ToArray)
            FntLayItalic.Items.AddRange(LayerList.ToArray)
            FntLayBoldItalic.Items.AddRange(LayerList.ToArray)

            myT.Commit()
        End Using

        ' Setting index 0 raises SelectedIndexChanged, which loads the first style's settings, so
        ' at least one style file must have been found.
        StyLst.SelectedIndex = 0

        KeyPreview = True

        ' Pending window messages are processed so the filled form paints before load returns.
        DoEvents()

    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs)
        If Visible Then
            Dim InScreen As Boolean = False

            For Each scr As Screen In Screen.AllScreens
                ' Contains is true only when the whole form rectangle lies inside one screen's
                ' working area, so a form that straddles two monitors or sits off-screen is
                ' recentred.
                If (scr.WorkingArea.Contains(New Rectangle(Left, Top, Width, Height))) Then
                    InScreen = True
                    Exit For
                End If
            Next

            If InScreen = False Then
                Me.CenterToParent()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The image method radios only make sense when images are processed, so they follow this
    ''' checkbox.
    ''' </summary>
    Private Sub PrcImg_CheckedChanged(sender As Object, e As EventArgs) Handles ProcImages.CheckedChanged
        ImgCur.Enabled = ProcImages.Checked
        ImgMax.Enabled = ProcImages.Checked

    End Sub

    Private Sub ShiftBypass_CheckedChanged(sender As Object, e As EventArgs) Handles ShiftBypass.CheckedChanged
        ' The bypass makes the shift characters and shift points settings irrelevant, so their
        ' fields are disabled and greyed.
        If ShiftBypass.Checked Then
            ShiftCharLabel.Enabled = False
            ShiftChars.Enabled = False
            ShiftChars.BackColor = BackColor

            ShiftPntLabel.Enabled = False
            ShiftPnts.Enabled = False
            ShiftPnts.BackColor = BackColor


        Else
            ShiftCharLabel.Enabled = True
            ShiftChars.Enabled = True
            ShiftChars.BackColor = Color.Empty

            ShiftPntLabel.Enabled = True
            ShiftPnts.Enabled = True
            ShiftPnts.BackColor = Color.Empty

        End If

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, "PriStyleMan")

    End Sub

    Private Sub StyKillExt_Click(sender As Object, e As EventArgs) Handles StyDel.Click

        Dim FileName As String
        ' The lowercase comparison protects "!defaults" in any casing.
        If StyLst.Text.ToLower <> "!defaults" Then

            ' The path is built from the application Data folder, so a style found elsewhere is
            ' never deleted, and a missing file is silently ignored.
            FileName = My.Application.Info.DirectoryPath & "\Data\" & StyLst.Text & ".XSF"
            If File.Exists(FileName) Then
                File.Delete(FileName)
                StyLst.Items.Remove(StyLst.SelectedItem)
                ' The controls are cleared because they still hold the values of the style that
                ' was just deleted.
                ClearControls()
            End If
        Else
            MsgBox("Cannot Delete Default Style", 48, Me.Text)
        End If


    End Sub

    Private Sub StySaveExt_Click(sender As Object, e As EventArgs) Handles StySav.Click

        ' Get the style name
        Dim StyleName As String
        Dim Msg As String
        Msg = "Enter the name to use for the external style file.  Do not include an extension, the application will append its own."

        ' Initial response derived from Current Style, avoids annoying backspace
        StyleName = InputWindow(Msg, "Save Style", StyLst.Text, Center(WindowsRect(ActEdt))).Trim
        Dim SaveOK As Boolean = True

        If StyleName <> "" Then

            Dim Path As String
            ' LCase makes the extension ".xsf"; Windows file names ignore case, so this still
            ' matches an existing .XSF file.
            Path = My.Application.Info.DirectoryPath & "\Data\" & StyleName & "." & LCase("XSF")

            ' A read-only target file blocks the save.
            If File.Exists(Path) AndAlso (GetAttr(Path) And FileAttribute.ReadOnly) Then
                MsgBox("Selected file exists and is read-only! ", 48, Me.Text)
                SaveOK = False

            End If
            If SaveOK = True Then
                ' Add requires that ImageMeth is not already a key, while the Item indexer used
                ' for DrawLinObj adds the key or overwrites it.
                Dim Controls As Dictionary(Of String, String) = GetControls()
                If ImgCur.Checked Then
                    Controls.Add("ImageMeth", "1")
                ElseIf ImgMax.Checked Then
                    Controls.Add("ImageMeth", "2")
                End If

                If DrawPoly.Checked Then
                    Controls.Item("DrawLinObj") = "1"
                ElseIf DrawLine.Checked Then
                    Controls.Item("DrawLinObj") = "2"
                End If
                If SettingsWrite(Path, Controls) = True Then

                    ' A style saved again under an existing name is not listed twice.
                    If Not StyLst.Items.Contains(StyleName) Then
                        StyLst.Items.Add(StyleName)

                    End If

                    ' IsInit keeps the text change from reloading the file just written back over
                    ' the controls.
                    IsInit = True
                    StyLst.Text = StyleName
                    IsInit = False
                End If


            End If
        End If

    End Sub

    Private Sub StyLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles StyLst.SelectedIndexChanged

        If (IsInit = False) AndAlso StyLst.Text <> "" Then
            Dim SettingsFile As String
            ' An empty return means no file was found, and the controls are left as they are.
            SettingsFile = FindStyleByName(StyLst.Text, "XSF")
            If SettingsFile <> "" Then
                Dim Controls As Dictionary(Of String, String)
                Controls = SettingsRead(SettingsFile)
                SetControls(Controls)

                ' The Item lookup throws KeyNotFoundException when the file has no ImageMeth key.
                ' The string is compared numerically, so "1" checks ImgCur, and any other value
                ' leaves both radios unchanged.
                Dim ImgMeth As String = Controls.Item("ImageMeth")
                If ImgMeth = 1 Then
                    ImgCur.Checked = True
                ElseIf ImgMeth = 2 Then
                    ImgMax.Checked = True
                End If

                Dim Draw As String = Controls.Item("DrawLinObj")
                If Draw = 1 Then
                    DrawPoly.Checked = True
                ElseIf Draw = 2 Then
                    DrawLine.Checked = True
                End If

                ' Save and delete are enabled only when the style exists in this application's
                ' Data folder, so a file that FindStyleByName found elsewhere can be loaded but
                ' not changed here.
                If File.Exists(My.Application.Info.DirectoryPath & "\Data\" & StyLst.Text & ".XSF") = False Then
                    StySav.Enabled = False
                    StyDel.Enabled = False
                Else
                    StySav.Enabled = True
                    StyDel.Enabled = True
                End If

                StaLab.Text = SettingsFile
            End If
        End If
    End Sub

    Private Sub WrapCols_CheckedChanged(sender As Object, e As EventArgs) Handles WrapCols.CheckedChanged

        ' Disabled fields take the form's colour, and enabled fields copy StyLst's background
        ' colour rather than resetting it to Color.Empty.
        If WrapCols.Checked = False Then
            WrapDistLbl.Enabled = False
            WrapDist.Enabled = False
            WrapDist.BackColor = BackColor
            WrapDistPick.Enabled = False

            WrapGapLbl.Enabled = False
            WrapGap.Enabled = False
            WrapGap.BackColor = BackColor
            WrapGapPick.Enabled = False

        Else
            WrapDistLbl.Enabled = True
            WrapDist.Enabled = True
            WrapDist.BackColor = StyLst.BackColor
            WrapDistPick.Enabled = True

            WrapGapLbl.Enabled = True
            WrapGap.Enabled = True
            WrapGap.BackColor = StyLst.BackColor
            WrapGapPick.Enabled = True
        End If

    End Sub

    Private Sub WrapDistPick_Click(sender As Object, e As EventArgs) Handles WrapDistPick.Click

        ' Get Value From Drawing sample
        ' Hide this form
        FormHide(ActEdt, Me, False)

        Dim WrapDistOpt As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Wrap Column Height:")
        ' Zero and negative distances are refused at the prompt, and an accepted distance of 2.5
        ' is written as "2.5000".
        WrapDistOpt.AllowZero = False
        WrapDistOpt.AllowNegative = False
        Dim res As PromptDoubleResult = ActEdt.GetDistance(WrapDistOpt)
        If res.Status = PromptStatus.OK Then
            WrapDist.Text = res.Value.ToString("0.0000")
        End If

        ' Reveal this form
        FormShow(ActEdt, Me, False)
    End Sub


End Class
