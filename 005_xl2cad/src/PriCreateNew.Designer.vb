<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriCreateNew
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.OptFrm = New System.Windows.Forms.GroupBox()
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ClsDia = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.StyLst = New System.Windows.Forms.ComboBox()
        Me.RelPth = New System.Windows.Forms.CheckBox()
        Me.ZomAre = New System.Windows.Forms.CheckBox()
        Me.ConSav = New System.Windows.Forms.CheckBox()
        Me.ConRng = New System.Windows.Forms.Label()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.InsPik = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.HorPos = New System.Windows.Forms.TextBox()
        Me.InsFrm = New System.Windows.Forms.GroupBox()
        Me.InsLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SclFac = New System.Windows.Forms.TextBox()
        Me.VerPos = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ConChk = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ConFil = New System.Windows.Forms.Label()
        Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.DirSel = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ActFrm = New System.Windows.Forms.GroupBox()
        Me.ConLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DirFrm = New System.Windows.Forms.GroupBox()
        Me.DirLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ShtLst = New System.Windows.Forms.ComboBox()
        Me.RngOpt = New System.Windows.Forms.RadioButton()
        Me.DirFil = New System.Windows.Forms.Label()
        Me.DirLb1 = New System.Windows.Forms.Label()
        Me.RngLst = New System.Windows.Forms.ComboBox()
        Me.ShtOpt = New System.Windows.Forms.RadioButton()
        Me.ComPan = New System.Windows.Forms.Panel()
        Me.OptFrm.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.InsFrm.SuspendLayout()
        Me.InsLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.ActFrm.SuspendLayout()
        Me.ConLyo.SuspendLayout()
        Me.DirFrm.SuspendLayout()
        Me.DirLyo.SuspendLayout()
        Me.ComPan.SuspendLayout()
        Me.SuspendLayout()
        '
        'Accept
        '
        Me.Accept.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.AutoSize = True
        Me.Accept.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.Cursor = System.Windows.Forms.Cursors.Default
        Me.Accept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Accept.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Accept.Size = New System.Drawing.Size(51, 23)
        Me.Accept.TabIndex = 3
        Me.Accept.Text = "Start"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.AutoSize = True
        Me.Cancel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(60, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(51, 23)
        Me.Cancel.TabIndex = 4
        Me.Cancel.Text = "Exit"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'OptFrm
        '
        Me.OptFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OptFrm.AutoSize = False
        Me.OptFrm.BackColor = System.Drawing.SystemColors.Control
        Me.OptFrm.Controls.Add(Me.OptLyo)
        Me.OptFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.OptFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptFrm.Location = New System.Drawing.Point(6, 219)
        Me.OptFrm.Margin = New System.Windows.Forms.Padding(6, 3, 6, 3)
        Me.OptFrm.Name = "OptFrm"
        Me.OptFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptFrm.Size = New System.Drawing.Size(499, 46)
        Me.OptFrm.TabIndex = 2
        Me.OptFrm.TabStop = False
        Me.OptFrm.Text = "Options"
        '
        'OptLyo
        '
        Me.OptLyo.AutoSize = True
        Me.OptLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OptLyo.ColumnCount = 5
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.Controls.Add(Me.ClsDia, 4, 0)
        Me.OptLyo.Controls.Add(Me.Label12, 0, 0)
        Me.OptLyo.Controls.Add(Me.StyLst, 1, 0)
        Me.OptLyo.Controls.Add(Me.RelPth, 3, 0)
        Me.OptLyo.Controls.Add(Me.ZomAre, 2, 0)
        Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptLyo.Location = New System.Drawing.Point(3, 16)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 1
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OptLyo.Size = New System.Drawing.Size(493, 27)
        Me.OptLyo.TabIndex = 4
        '
        'ClsDia
        '
        Me.ClsDia.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ClsDia.AutoSize = True
        Me.ClsDia.BackColor = System.Drawing.SystemColors.Control
        Me.ClsDia.Cursor = System.Windows.Forms.Cursors.Default
        Me.ClsDia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ClsDia.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ClsDia.Location = New System.Drawing.Point(405, 5)
        Me.ClsDia.Name = "ClsDia"
        Me.ClsDia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ClsDia.Size = New System.Drawing.Size(85, 17)
        Me.ClsDia.TabIndex = 3
        Me.ClsDia.Text = "Close Dialog"
        Me.ClsDia.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(3, 7)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(33, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Style:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'StyLst
        '
        Me.StyLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StyLst.BackColor = System.Drawing.SystemColors.Window
        Me.StyLst.Cursor = System.Windows.Forms.Cursors.Default
        Me.StyLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StyLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.StyLst.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StyLst.Location = New System.Drawing.Point(42, 3)
        Me.StyLst.Name = "StyLst"
        Me.StyLst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StyLst.Size = New System.Drawing.Size(177, 21)
        Me.StyLst.Sorted = True
        Me.StyLst.TabIndex = 0
        '
        'RelPth
        '
        Me.RelPth.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RelPth.AutoSize = True
        Me.RelPth.BackColor = System.Drawing.SystemColors.Control
        Me.RelPth.Cursor = System.Windows.Forms.Cursors.Default
        Me.RelPth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.RelPth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RelPth.Location = New System.Drawing.Point(309, 5)
        Me.RelPth.Name = "RelPth"
        Me.RelPth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RelPth.Size = New System.Drawing.Size(90, 17)
        Me.RelPth.TabIndex = 2
        Me.RelPth.Text = "Relative Path"
        Me.RelPth.UseVisualStyleBackColor = True
        '
        'ZomAre
        '
        Me.ZomAre.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ZomAre.AutoSize = True
        Me.ZomAre.BackColor = System.Drawing.SystemColors.Control
        Me.ZomAre.Cursor = System.Windows.Forms.Cursors.Default
        Me.ZomAre.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ZomAre.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ZomAre.Location = New System.Drawing.Point(225, 5)
        Me.ZomAre.Name = "ZomAre"
        Me.ZomAre.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ZomAre.Size = New System.Drawing.Size(78, 17)
        Me.ZomAre.TabIndex = 1
        Me.ZomAre.Text = "Zoom Area"
        Me.ZomAre.UseVisualStyleBackColor = True
        '
        'ConSav
        '
        Me.ConSav.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ConSav.AutoSize = True
        Me.ConSav.BackColor = System.Drawing.SystemColors.Control
        Me.ConSav.Cursor = System.Windows.Forms.Cursors.Default
        Me.ConSav.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ConSav.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ConSav.Location = New System.Drawing.Point(100, 67)
        Me.ConSav.Name = "ConSav"
        Me.ConSav.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ConSav.Size = New System.Drawing.Size(143, 17)
        Me.ConSav.TabIndex = 3
        Me.ConSav.Text = "Save Excel Spreadsheet"
        Me.ConSav.UseVisualStyleBackColor = True
        '
        'ConRng
        '
        Me.ConRng.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConRng.BackColor = System.Drawing.SystemColors.Control
        Me.ConRng.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ConRng.Cursor = System.Windows.Forms.Cursors.Default
        Me.ConRng.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ConRng.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ConRng.Location = New System.Drawing.Point(100, 37)
        Me.ConRng.Margin = New System.Windows.Forms.Padding(3)
        Me.ConRng.Name = "ConRng"
        Me.ConRng.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ConRng.Size = New System.Drawing.Size(143, 24)
        Me.ConRng.TabIndex = 3
        Me.ConRng.Text = "."
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.AutoSize = True
        Me.ShoHlp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShoHlp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShoHlp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShoHlp.Location = New System.Drawing.Point(117, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(51, 23)
        Me.ShoHlp.TabIndex = 5
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'InsPik
        '
        Me.InsPik.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InsPik.BackColor = System.Drawing.SystemColors.Control
        Me.InsPik.Cursor = System.Windows.Forms.Cursors.Default
        Me.InsPik.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.InsPik.ForeColor = System.Drawing.SystemColors.ControlText
        Me.InsPik.Location = New System.Drawing.Point(3, 3)
        Me.InsPik.Name = "InsPik"
        Me.InsPik.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InsPik.Size = New System.Drawing.Size(56, 21)
        Me.InsPik.TabIndex = 0
        Me.InsPik.Text = "Pick <"
        Me.TooTip.SetToolTip(Me.InsPik, "Pick the insertion point in the drawing")
        Me.InsPik.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(65, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(19, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "X:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HorPos
        '
        Me.HorPos.AcceptsReturn = True
        Me.HorPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HorPos.BackColor = System.Drawing.SystemColors.Window
        Me.HorPos.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.HorPos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.HorPos.ForeColor = System.Drawing.SystemColors.WindowText
        Me.HorPos.Location = New System.Drawing.Point(90, 3)
        Me.HorPos.MaxLength = 0
        Me.HorPos.Name = "HorPos"
        Me.HorPos.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HorPos.Size = New System.Drawing.Size(128, 20)
        Me.HorPos.TabIndex = 1
        Me.HorPos.Text = "0.00"
        Me.HorPos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'InsFrm
        '
        Me.InsFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InsFrm.AutoSize = False
        Me.InsFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.InsFrm.BackColor = System.Drawing.SystemColors.Control
        Me.InsFrm.Controls.Add(Me.InsLyo)
        Me.InsFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.InsFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.InsFrm.Location = New System.Drawing.Point(6, 167)
        Me.InsFrm.Margin = New System.Windows.Forms.Padding(6, 3, 6, 3)
        Me.InsFrm.Name = "InsFrm"
        Me.InsFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InsFrm.Size = New System.Drawing.Size(499, 46)
        Me.InsFrm.TabIndex = 1
        Me.InsFrm.TabStop = False
        Me.InsFrm.Text = "Insertion Parameters"
        '
        'InsLyo
        '
        Me.InsLyo.AutoSize = True
        Me.InsLyo.ColumnCount = 7
        Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.InsLyo.Controls.Add(Me.InsPik, 0, 0)
        Me.InsLyo.Controls.Add(Me.SclFac, 6, 0)
        Me.InsLyo.Controls.Add(Me.VerPos, 4, 0)
        Me.InsLyo.Controls.Add(Me.Label11, 5, 0)
        Me.InsLyo.Controls.Add(Me.HorPos, 2, 0)
        Me.InsLyo.Controls.Add(Me.Label2, 3, 0)
        Me.InsLyo.Controls.Add(Me.Label1, 1, 0)
        Me.InsLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InsLyo.Location = New System.Drawing.Point(3, 16)
        Me.InsLyo.Name = "InsLyo"
        Me.InsLyo.RowCount = 1
        Me.InsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.InsLyo.Size = New System.Drawing.Size(493, 27)
        Me.InsLyo.TabIndex = 7
        '
        'SclFac
        '
        Me.SclFac.AcceptsReturn = True
        Me.SclFac.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SclFac.BackColor = System.Drawing.SystemColors.Window
        Me.SclFac.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SclFac.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SclFac.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SclFac.Location = New System.Drawing.Point(427, 3)
        Me.SclFac.MaxLength = 0
        Me.SclFac.Name = "SclFac"
        Me.SclFac.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SclFac.Size = New System.Drawing.Size(63, 20)
        Me.SclFac.TabIndex = 3
        Me.SclFac.Text = "1.00"
        Me.SclFac.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VerPos
        '
        Me.VerPos.AcceptsReturn = True
        Me.VerPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VerPos.BackColor = System.Drawing.SystemColors.Window
        Me.VerPos.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VerPos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.VerPos.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VerPos.Location = New System.Drawing.Point(249, 3)
        Me.VerPos.MaxLength = 0
        Me.VerPos.Name = "VerPos"
        Me.VerPos.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VerPos.Size = New System.Drawing.Size(128, 20)
        Me.VerPos.TabIndex = 2
        Me.VerPos.Text = "0.00"
        Me.VerPos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(383, 5)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(38, 17)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Scale:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(224, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(19, 17)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Y:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ConChk
        '
        Me.ConChk.BackColor = System.Drawing.SystemColors.Control
        Me.ConChk.Cursor = System.Windows.Forms.Cursors.Default
        Me.ConChk.Font = New System.Drawing.Font("Wingdings", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.ConChk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ConChk.Location = New System.Drawing.Point(3, 3)
        Me.ConChk.Name = "ConChk"
        Me.ConChk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ConChk.Size = New System.Drawing.Size(28, 28)
        Me.ConChk.TabIndex = 8
        Me.ConChk.Text = "ü"
        Me.TooTip.SetToolTip(Me.ConChk, "Check Office Application Status")
        Me.ConChk.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(40, 42)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(54, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Selection:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(37, 5)
        Me.Label7.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(57, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "File Name:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ConFil
        '
        Me.ConFil.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConFil.AutoSize = True
        Me.ConFil.BackColor = System.Drawing.SystemColors.Control
        Me.ConFil.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ConFil.Cursor = System.Windows.Forms.Cursors.Default
        Me.ConFil.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ConFil.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ConFil.Location = New System.Drawing.Point(100, 3)
        Me.ConFil.Margin = New System.Windows.Forms.Padding(3)
        Me.ConFil.Name = "ConFil"
        Me.ConFil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ConFil.Size = New System.Drawing.Size(143, 28)
        Me.ConFil.TabIndex = 2
        Me.ConFil.Text = "."
        '
        'DirSel
        '
        Me.DirSel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.DirSel.BackColor = System.Drawing.SystemColors.Control
        Me.DirSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.DirSel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DirSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DirSel.Location = New System.Drawing.Point(99, 3)
        Me.DirSel.Name = "DirSel"
        Me.DirSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DirSel.Size = New System.Drawing.Size(24, 24)
        Me.DirSel.TabIndex = 1
        Me.DirSel.Text = "..."
        Me.TooTip.SetToolTip(Me.DirSel, "Pick the insertion point in the drawing")
        Me.DirSel.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 102.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 144.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
        Me.FrmLyo.Controls.Add(Me.InsFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.OptFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.ComPan, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(511, 303)
        Me.FrmLyo.TabIndex = 6
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(170, 271)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(171, 29)
        Me.BtnLyo.TabIndex = 7
        '
        'ActFrm
        '
        Me.ActFrm.AutoSize = True
        Me.ActFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ActFrm.Controls.Add(Me.ConLyo)
        Me.ActFrm.Location = New System.Drawing.Point(12, 16)
        Me.ActFrm.Name = "ActFrm"
        Me.ActFrm.Size = New System.Drawing.Size(252, 106)
        Me.ActFrm.TabIndex = 10
        Me.ActFrm.TabStop = False
        Me.ActFrm.Text = "Active Spreadsheet"
        '
        'ConLyo
        '
        Me.ConLyo.AutoSize = True
        Me.ConLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ConLyo.ColumnCount = 3
        Me.ConLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ConLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ConLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ConLyo.Controls.Add(Me.ConChk, 0, 0)
        Me.ConLyo.Controls.Add(Me.ConSav, 2, 2)
        Me.ConLyo.Controls.Add(Me.ConRng, 2, 1)
        Me.ConLyo.Controls.Add(Me.ConFil, 2, 0)
        Me.ConLyo.Controls.Add(Me.Label6, 1, 1)
        Me.ConLyo.Controls.Add(Me.Label7, 1, 0)
        Me.ConLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConLyo.Location = New System.Drawing.Point(3, 16)
        Me.ConLyo.Name = "ConLyo"
        Me.ConLyo.RowCount = 3
        Me.ConLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ConLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ConLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ConLyo.Size = New System.Drawing.Size(246, 87)
        Me.ConLyo.TabIndex = 99
        '
        'DirFrm
        '
        Me.DirFrm.AutoSize = True
        Me.DirFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.DirFrm.Controls.Add(Me.DirLyo)
        Me.DirFrm.Location = New System.Drawing.Point(284, 32)
        Me.DirFrm.Name = "DirFrm"
        Me.DirFrm.Size = New System.Drawing.Size(132, 105)
        Me.DirFrm.TabIndex = 0
        Me.DirFrm.TabStop = False
        Me.DirFrm.Text = "Existing Spreadsheet"
        '
        'DirLyo
        '
        Me.DirLyo.AutoSize = True
        Me.DirLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.DirLyo.ColumnCount = 3
        Me.DirLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DirLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DirLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DirLyo.Controls.Add(Me.ShtLst, 1, 2)
        Me.DirLyo.Controls.Add(Me.RngOpt, 0, 1)
        Me.DirLyo.Controls.Add(Me.DirFil, 1, 0)
        Me.DirLyo.Controls.Add(Me.DirLb1, 0, 0)
        Me.DirLyo.Controls.Add(Me.DirSel, 2, 0)
        Me.DirLyo.Controls.Add(Me.RngLst, 1, 1)
        Me.DirLyo.Controls.Add(Me.ShtOpt, 0, 2)
        Me.DirLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DirLyo.Location = New System.Drawing.Point(3, 16)
        Me.DirLyo.Name = "DirLyo"
        Me.DirLyo.RowCount = 3
        Me.DirLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DirLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DirLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DirLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.DirLyo.Size = New System.Drawing.Size(126, 86)
        Me.DirLyo.TabIndex = 99
        '
        'ShtLst
        '
        Me.ShtLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShtLst.Enabled = False
        Me.ShtLst.FormattingEnabled = True
        Me.ShtLst.Location = New System.Drawing.Point(69, 60)
        Me.ShtLst.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ShtLst.Name = "ShtLst"
        Me.ShtLst.Size = New System.Drawing.Size(24, 21)
        Me.ShtLst.Sorted = True
        Me.ShtLst.TabIndex = 9
        '
        'RngOpt
        '
        Me.RngOpt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RngOpt.AutoSize = True
        Me.RngOpt.Enabled = False
        Me.RngOpt.Location = New System.Drawing.Point(3, 35)
        Me.RngOpt.Name = "RngOpt"
        Me.RngOpt.Size = New System.Drawing.Size(60, 17)
        Me.RngOpt.TabIndex = 7
        Me.RngOpt.Text = "Range:"
        Me.RngOpt.UseVisualStyleBackColor = True
        '
        'DirFil
        '
        Me.DirFil.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DirFil.AutoSize = True
        Me.DirFil.BackColor = System.Drawing.SystemColors.Control
        Me.DirFil.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DirFil.Cursor = System.Windows.Forms.Cursors.Default
        Me.DirFil.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DirFil.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DirFil.Location = New System.Drawing.Point(69, 3)
        Me.DirFil.Margin = New System.Windows.Forms.Padding(3)
        Me.DirFil.Name = "DirFil"
        Me.DirFil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DirFil.Size = New System.Drawing.Size(24, 24)
        Me.DirFil.TabIndex = 0
        Me.DirFil.Text = "."
        '
        'DirLb1
        '
        Me.DirLb1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DirLb1.AutoSize = True
        Me.DirLb1.BackColor = System.Drawing.SystemColors.Control
        Me.DirLb1.Cursor = System.Windows.Forms.Cursors.Default
        Me.DirLb1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DirLb1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DirLb1.Location = New System.Drawing.Point(6, 5)
        Me.DirLb1.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.DirLb1.Name = "DirLb1"
        Me.DirLb1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DirLb1.Size = New System.Drawing.Size(57, 13)
        Me.DirLb1.TabIndex = 1
        Me.DirLb1.Text = "File Name:"
        Me.DirLb1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'RngLst
        '
        Me.RngLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RngLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RngLst.Enabled = False
        Me.RngLst.FormattingEnabled = True
        Me.RngLst.Location = New System.Drawing.Point(69, 32)
        Me.RngLst.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RngLst.Name = "RngLst"
        Me.RngLst.Size = New System.Drawing.Size(24, 21)
        Me.RngLst.Sorted = True
        Me.RngLst.TabIndex = 2
        '
        'ShtOpt
        '
        Me.ShtOpt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ShtOpt.AutoSize = True
        Me.ShtOpt.Enabled = False
        Me.ShtOpt.Location = New System.Drawing.Point(3, 63)
        Me.ShtOpt.Name = "ShtOpt"
        Me.ShtOpt.Size = New System.Drawing.Size(56, 17)
        Me.ShtOpt.TabIndex = 8
        Me.ShtOpt.Text = "Sheet:"
        Me.ShtOpt.UseVisualStyleBackColor = True
        '
        'ComPan
        '
        Me.ComPan.Controls.Add(Me.ActFrm)
        Me.ComPan.Controls.Add(Me.DirFrm)
        Me.ComPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComPan.Location = New System.Drawing.Point(3, 3)
        Me.ComPan.Name = "ComPan"
        Me.ComPan.Size = New System.Drawing.Size(505, 158)
        Me.ComPan.TabIndex = 2
        '
        'PriCreateNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(517, 309)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(480, 340)
        Me.Name = "PriCreateNew"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "..."
        Me.OptFrm.ResumeLayout(False)
        Me.OptFrm.PerformLayout()
        Me.OptLyo.ResumeLayout(False)
        Me.OptLyo.PerformLayout()
        Me.InsFrm.ResumeLayout(False)
        Me.InsFrm.PerformLayout()
        Me.InsLyo.ResumeLayout(False)
        Me.InsLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.ActFrm.ResumeLayout(False)
        Me.ActFrm.PerformLayout()
        Me.ConLyo.ResumeLayout(False)
        Me.ConLyo.PerformLayout()
        Me.DirFrm.ResumeLayout(False)
        Me.DirFrm.PerformLayout()
        Me.DirLyo.ResumeLayout(False)
        Me.DirLyo.PerformLayout()
        Me.ComPan.ResumeLayout(False)
        Me.ComPan.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents OptFrm As System.Windows.Forms.GroupBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents StyLst As System.Windows.Forms.ComboBox
    Public WithEvents ZomAre As System.Windows.Forms.CheckBox
    Public WithEvents ConSav As System.Windows.Forms.CheckBox
    Public WithEvents ConRng As System.Windows.Forms.Label
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents InsPik As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents HorPos As System.Windows.Forms.TextBox
    Public WithEvents InsFrm As System.Windows.Forms.GroupBox
    Public WithEvents VerPos As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents SclFac As System.Windows.Forms.TextBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents ConChk As System.Windows.Forms.Button
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents ConFil As System.Windows.Forms.Label
    Public WithEvents RelPth As System.Windows.Forms.CheckBox
    Friend WithEvents TooTip As System.Windows.Forms.ToolTip
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OptLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ConLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents InsLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ActFrm As System.Windows.Forms.GroupBox
    Friend WithEvents DirFrm As System.Windows.Forms.GroupBox
    Friend WithEvents DirLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents DirFil As System.Windows.Forms.Label
    Public WithEvents DirLb1 As System.Windows.Forms.Label
    Public WithEvents DirSel As System.Windows.Forms.Button
    Friend WithEvents RngLst As System.Windows.Forms.ComboBox
    Public WithEvents ClsDia As System.Windows.Forms.CheckBox
    Friend WithEvents RngOpt As System.Windows.Forms.RadioButton
    Friend WithEvents ShtLst As System.Windows.Forms.ComboBox
    Friend WithEvents ShtOpt As System.Windows.Forms.RadioButton
    Friend WithEvents ComPan As System.Windows.Forms.Panel
End Class
