<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriDwgUpdate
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
        Me.StaStp = New System.Windows.Forms.Button()
        Me.UpdRes = New System.Windows.Forms.Button()
        Me.ResLst = New System.Windows.Forms.CheckedListBox()
        Me.AddFil = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FilFrm = New System.Windows.Forms.GroupBox()
        Me.FilLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.AddFol = New System.Windows.Forms.Button()
        Me.AddClr = New System.Windows.Forms.Button()
        Me.IncSub = New System.Windows.Forms.CheckBox()
        Me.SrcLst = New System.Windows.Forms.ListBox()
        Me.AddLst = New System.Windows.Forms.Button()
        Me.SavLst = New System.Windows.Forms.Button()
        Me.ProLbl = New System.Windows.Forms.Label()
        Me.ComLbl = New System.Windows.Forms.Label()
        Me.PrcFrm = New System.Windows.Forms.GroupBox()
        Me.PrcLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ProBar = New System.Windows.Forms.ProgressBar()
        Me.ResFrm = New System.Windows.Forms.GroupBox()
        Me.ResLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.CpyClp = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FilFrm.SuspendLayout()
        Me.FilLyo.SuspendLayout()
        Me.PrcFrm.SuspendLayout()
        Me.PrcLyo.SuspendLayout()
        Me.ResFrm.SuspendLayout()
        Me.ResLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'StaStp
        '
        Me.StaStp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StaStp.AutoSize = True
        Me.StaStp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.StaStp.BackColor = System.Drawing.SystemColors.Control
        Me.StaStp.Cursor = System.Windows.Forms.Cursors.Default
        Me.StaStp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.StaStp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StaStp.Location = New System.Drawing.Point(311, 3)
        Me.StaStp.Name = "StaStp"
        Me.StaStp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StaStp.Size = New System.Drawing.Size(76, 23)
        Me.StaStp.TabIndex = 9
        Me.StaStp.Text = "&Start Search"
        Me.StaStp.UseVisualStyleBackColor = True
        '
        'UpdRes
        '
        Me.UpdRes.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdRes.AutoSize = True
        Me.UpdRes.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.UpdRes.BackColor = System.Drawing.SystemColors.Control
        Me.UpdRes.Cursor = System.Windows.Forms.Cursors.Default
        Me.UpdRes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.UpdRes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UpdRes.Location = New System.Drawing.Point(332, 3)
        Me.UpdRes.Name = "UpdRes"
        Me.UpdRes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UpdRes.Size = New System.Drawing.Size(100, 23)
        Me.UpdRes.TabIndex = 1
        Me.UpdRes.Text = "Process Selected"
        Me.UpdRes.UseVisualStyleBackColor = True
        '
        'ResLst
        '
        Me.ResLst.BackColor = System.Drawing.SystemColors.Window
        Me.ResLst.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ResLst.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ResLst.Location = New System.Drawing.Point(3, 3)
        Me.ResLst.Name = "ResLst"
        Me.ResLst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResLyo.SetRowSpan(Me.ResLst, 3)
        Me.ResLst.Size = New System.Drawing.Size(323, 139)
        Me.ResLst.TabIndex = 7
        '
        'AddFil
        '
        Me.AddFil.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddFil.AutoSize = True
        Me.AddFil.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AddFil.BackColor = System.Drawing.SystemColors.Control
        Me.FilLyo.SetColumnSpan(Me.AddFil, 2)
        Me.AddFil.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddFil.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.AddFil.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddFil.Location = New System.Drawing.Point(310, 61)
        Me.AddFil.Name = "AddFil"
        Me.AddFil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddFil.Size = New System.Drawing.Size(122, 23)
        Me.AddFil.TabIndex = 13
        Me.AddFil.Text = "Add &Files ..."
        Me.AddFil.UseVisualStyleBackColor = True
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
        Me.ShoHlp.Location = New System.Drawing.Point(393, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(39, 23)
        Me.ShoHlp.TabIndex = 4
        Me.ShoHlp.Text = "&Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'FilFrm
        '
        Me.FilFrm.AutoSize = True
        Me.FilFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FilFrm.BackColor = System.Drawing.SystemColors.Control
        Me.FilFrm.Controls.Add(Me.FilLyo)
        Me.FilFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.FilFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FilFrm.Location = New System.Drawing.Point(3, 3)
        Me.FilFrm.Name = "FilFrm"
        Me.FilFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FilFrm.Size = New System.Drawing.Size(441, 164)
        Me.FilFrm.TabIndex = 15
        Me.FilFrm.TabStop = False
        Me.FilFrm.Text = "Process List"
        '
        'FilLyo
        '
        Me.FilLyo.ColumnCount = 3
        Me.FilLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FilLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FilLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FilLyo.Controls.Add(Me.IncSub, 1, 4)
        Me.FilLyo.Controls.Add(Me.AddFol, 1, 3)
        Me.FilLyo.Controls.Add(Me.AddFil, 1, 2)
        Me.FilLyo.Controls.Add(Me.SrcLst, 0, 0)
        Me.FilLyo.Controls.Add(Me.AddClr, 1, 0)
        Me.FilLyo.Controls.Add(Me.AddLst, 1, 1)
        Me.FilLyo.Controls.Add(Me.SavLst, 2, 1)
        Me.FilLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilLyo.Location = New System.Drawing.Point(3, 16)
        Me.FilLyo.Name = "FilLyo"
        Me.FilLyo.RowCount = 6
        Me.FilLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FilLyo.Size = New System.Drawing.Size(435, 145)
        Me.FilLyo.TabIndex = 19
        '
        'AddFol
        '
        Me.AddFol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddFol.AutoSize = True
        Me.AddFol.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AddFol.BackColor = System.Drawing.SystemColors.Control
        Me.FilLyo.SetColumnSpan(Me.AddFol, 2)
        Me.AddFol.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddFol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.AddFol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddFol.Location = New System.Drawing.Point(310, 90)
        Me.AddFol.Name = "AddFol"
        Me.AddFol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddFol.Size = New System.Drawing.Size(122, 23)
        Me.AddFol.TabIndex = 14
        Me.AddFol.Text = "Add F&older ..."
        Me.AddFol.UseVisualStyleBackColor = True
        '
        'AddClr
        '
        Me.AddClr.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddClr.AutoSize = True
        Me.AddClr.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AddClr.BackColor = System.Drawing.SystemColors.Control
        Me.FilLyo.SetColumnSpan(Me.AddClr, 2)
        Me.AddClr.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddClr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.AddClr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddClr.Location = New System.Drawing.Point(310, 3)
        Me.AddClr.Name = "AddClr"
        Me.AddClr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddClr.Size = New System.Drawing.Size(122, 23)
        Me.AddClr.TabIndex = 15
        Me.AddClr.Text = "&Clear"
        Me.AddClr.UseVisualStyleBackColor = True
        '
        'IncSub
        '
        Me.IncSub.AutoSize = True
        Me.IncSub.BackColor = System.Drawing.SystemColors.Control
        Me.FilLyo.SetColumnSpan(Me.IncSub, 2)
        Me.IncSub.Cursor = System.Windows.Forms.Cursors.Default
        Me.IncSub.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.IncSub.ForeColor = System.Drawing.SystemColors.ControlText
        Me.IncSub.Location = New System.Drawing.Point(310, 119)
        Me.IncSub.Name = "IncSub"
        Me.IncSub.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IncSub.Size = New System.Drawing.Size(113, 17)
        Me.IncSub.TabIndex = 16
        Me.IncSub.Text = "Search S&ubfolders"
        Me.IncSub.UseVisualStyleBackColor = True
        '
        'SrcLst
        '
        Me.SrcLst.BackColor = System.Drawing.SystemColors.Window
        Me.SrcLst.Cursor = System.Windows.Forms.Cursors.Default
        Me.SrcLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SrcLst.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SrcLst.Location = New System.Drawing.Point(3, 3)
        Me.SrcLst.Name = "SrcLst"
        Me.SrcLst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FilLyo.SetRowSpan(Me.SrcLst, 6)
        Me.SrcLst.Size = New System.Drawing.Size(301, 139)
        Me.SrcLst.Sorted = True
        Me.SrcLst.TabIndex = 17
        '
        'AddLst
        '
        Me.AddLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddLst.AutoSize = True
        Me.AddLst.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AddLst.BackColor = System.Drawing.SystemColors.Control
        Me.AddLst.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.AddLst.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddLst.Location = New System.Drawing.Point(310, 32)
        Me.AddLst.Name = "AddLst"
        Me.AddLst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddLst.Size = New System.Drawing.Size(55, 23)
        Me.AddLst.TabIndex = 6
        Me.AddLst.Text = "Add &List"
        Me.AddLst.UseVisualStyleBackColor = True
        '
        'SavLst
        '
        Me.SavLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SavLst.AutoSize = True
        Me.SavLst.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SavLst.BackColor = System.Drawing.SystemColors.Control
        Me.SavLst.Cursor = System.Windows.Forms.Cursors.Default
        Me.SavLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SavLst.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SavLst.Location = New System.Drawing.Point(371, 32)
        Me.SavLst.Name = "SavLst"
        Me.SavLst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SavLst.Size = New System.Drawing.Size(61, 23)
        Me.SavLst.TabIndex = 5
        Me.SavLst.Text = "&Save List"
        Me.SavLst.UseVisualStyleBackColor = True
        '
        'ProLbl
        '
        Me.ProLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ProLbl.AutoSize = True
        Me.ProLbl.BackColor = System.Drawing.SystemColors.Control
        Me.ProLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.ProLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ProLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ProLbl.Location = New System.Drawing.Point(3, 8)
        Me.ProLbl.Name = "ProLbl"
        Me.ProLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ProLbl.Size = New System.Drawing.Size(21, 13)
        Me.ProLbl.TabIndex = 10
        Me.ProLbl.Text = "0%"
        Me.ProLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ComLbl
        '
        Me.ComLbl.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ComLbl.AutoSize = True
        Me.ComLbl.BackColor = System.Drawing.SystemColors.Control
        Me.ComLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ComLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ComLbl.Location = New System.Drawing.Point(254, 8)
        Me.ComLbl.Name = "ComLbl"
        Me.ComLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComLbl.Size = New System.Drawing.Size(51, 13)
        Me.ComLbl.TabIndex = 3
        Me.ComLbl.Text = "Complete"
        '
        'PrcFrm
        '
        Me.PrcFrm.AutoSize = True
        Me.PrcFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrcFrm.BackColor = System.Drawing.SystemColors.Control
        Me.PrcFrm.Controls.Add(Me.PrcLyo)
        Me.PrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.PrcFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PrcFrm.Location = New System.Drawing.Point(3, 173)
        Me.PrcFrm.Name = "PrcFrm"
        Me.PrcFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrcFrm.Size = New System.Drawing.Size(441, 48)
        Me.PrcFrm.TabIndex = 14
        Me.PrcFrm.TabStop = False
        Me.PrcFrm.Text = "Processing"
        '
        'PrcLyo
        '
        Me.PrcLyo.AutoSize = True
        Me.PrcLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrcLyo.ColumnCount = 5
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrcLyo.Controls.Add(Me.ShoHlp, 4, 0)
        Me.PrcLyo.Controls.Add(Me.StaStp, 3, 0)
        Me.PrcLyo.Controls.Add(Me.ProBar, 1, 0)
        Me.PrcLyo.Controls.Add(Me.ProLbl, 0, 0)
        Me.PrcLyo.Controls.Add(Me.ComLbl, 2, 0)
        Me.PrcLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrcLyo.Name = "PrcLyo"
        Me.PrcLyo.RowCount = 1
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrcLyo.Size = New System.Drawing.Size(435, 29)
        Me.PrcLyo.TabIndex = 17
        '
        'ProBar
        '
        Me.ProBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProBar.Location = New System.Drawing.Point(30, 8)
        Me.ProBar.Name = "ProBar"
        Me.ProBar.Size = New System.Drawing.Size(218, 12)
        Me.ProBar.TabIndex = 11
        '
        'ResFrm
        '
        Me.ResFrm.AutoSize = True
        Me.ResFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ResFrm.BackColor = System.Drawing.SystemColors.Control
        Me.ResFrm.Controls.Add(Me.ResLyo)
        Me.ResFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ResFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResFrm.Location = New System.Drawing.Point(3, 227)
        Me.ResFrm.Name = "ResFrm"
        Me.ResFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResFrm.Size = New System.Drawing.Size(441, 164)
        Me.ResFrm.TabIndex = 13
        Me.ResFrm.TabStop = False
        Me.ResFrm.Text = "Results List"
        '
        'ResLyo
        '
        Me.ResLyo.ColumnCount = 2
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ResLyo.Controls.Add(Me.UpdRes, 1, 0)
        Me.ResLyo.Controls.Add(Me.ResLst, 0, 0)
        Me.ResLyo.Controls.Add(Me.CpyClp, 1, 1)
        Me.ResLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResLyo.Location = New System.Drawing.Point(3, 16)
        Me.ResLyo.Name = "ResLyo"
        Me.ResLyo.RowCount = 3
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ResLyo.Size = New System.Drawing.Size(435, 145)
        Me.ResLyo.TabIndex = 18
        '
        'CpyClp
        '
        Me.CpyClp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CpyClp.AutoSize = True
        Me.CpyClp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CpyClp.BackColor = System.Drawing.SystemColors.Control
        Me.CpyClp.Cursor = System.Windows.Forms.Cursors.Default
        Me.CpyClp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.CpyClp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CpyClp.Location = New System.Drawing.Point(332, 32)
        Me.CpyClp.Name = "CpyClp"
        Me.CpyClp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CpyClp.Size = New System.Drawing.Size(100, 23)
        Me.CpyClp.TabIndex = 2
        Me.CpyClp.Text = "Copy to Clipboard"
        Me.CpyClp.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.ResFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.FilFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.PrcFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(447, 394)
        Me.FrmLyo.TabIndex = 16
        '
        'PriDwgUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(447, 394)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(455, 425)
        Me.Name = "PriDwgUpdate"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "XL2CAD Drawing Update"
        Me.FilFrm.ResumeLayout(False)
        Me.FilLyo.ResumeLayout(False)
        Me.FilLyo.PerformLayout()
        Me.PrcFrm.ResumeLayout(False)
        Me.PrcFrm.PerformLayout()
        Me.PrcLyo.ResumeLayout(False)
        Me.PrcLyo.PerformLayout()
        Me.ResFrm.ResumeLayout(False)
        Me.ResLyo.ResumeLayout(False)
        Me.ResLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents StaStp As System.Windows.Forms.Button
    Public WithEvents UpdRes As System.Windows.Forms.Button
    Public WithEvents ResLst As System.Windows.Forms.CheckedListBox
    Public WithEvents AddFil As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents FilFrm As System.Windows.Forms.GroupBox
    Public WithEvents AddFol As System.Windows.Forms.Button
    Public WithEvents AddClr As System.Windows.Forms.Button
    Public WithEvents IncSub As System.Windows.Forms.CheckBox
    Public WithEvents SrcLst As System.Windows.Forms.ListBox
    Public WithEvents SavLst As System.Windows.Forms.Button
    Public WithEvents AddLst As System.Windows.Forms.Button
    Public WithEvents ProLbl As System.Windows.Forms.Label
    Public WithEvents ComLbl As System.Windows.Forms.Label
    Public WithEvents PrcFrm As System.Windows.Forms.GroupBox
    Public WithEvents ResFrm As System.Windows.Forms.GroupBox
    Public WithEvents CpyClp As System.Windows.Forms.Button
    Friend WithEvents ProBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ResLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrcLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FilLyo As System.Windows.Forms.TableLayoutPanel
End Class
