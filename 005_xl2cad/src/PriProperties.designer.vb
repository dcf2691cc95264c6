<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriProperties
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
        Me.DatFrm = New System.Windows.Forms.GroupBox()
        Me.DatLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FilLnk = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FilLbl = New System.Windows.Forms.Label()
        Me.PthRel = New System.Windows.Forms.RadioButton()
        Me.LnkLok = New System.Windows.Forms.CheckBox()
        Me.PthAbs = New System.Windows.Forms.RadioButton()
        Me.LnkLbl = New System.Windows.Forms.Label()
        Me.FilSel = New System.Windows.Forms.Button()
        Me.FilAct = New System.Windows.Forms.TextBox()
        Me.StyLbl = New System.Windows.Forms.Label()
        Me.StyLst = New System.Windows.Forms.ComboBox()
        Me.SclLbl = New System.Windows.Forms.Label()
        Me.SclFac = New System.Windows.Forms.TextBox()
        Me.LnkNam = New System.Windows.Forms.TextBox()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DatFrm.SuspendLayout()
        Me.DatLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'DatFrm
        '
        Me.DatFrm.AutoSize = True
        Me.DatFrm.BackColor = System.Drawing.SystemColors.Control
        Me.DatFrm.Controls.Add(Me.DatLyo)
        Me.DatFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DatFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DatFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DatFrm.Location = New System.Drawing.Point(3, 3)
        Me.DatFrm.Name = "DatFrm"
        Me.DatFrm.Padding = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.DatFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatFrm.Size = New System.Drawing.Size(171, 41)
        Me.DatFrm.TabIndex = 0
        Me.DatFrm.TabStop = False
        Me.DatFrm.Text = "Spreadsheet"
        '
        'DatLyo
        '
        Me.DatLyo.AutoSize = True
        Me.DatLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.DatLyo.ColumnCount = 5
        Me.DatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DatLyo.Controls.Add(Me.FilLnk, 1, 0)
        Me.DatLyo.Controls.Add(Me.Label1, 0, 0)
        Me.DatLyo.Controls.Add(Me.FilLbl, 0, 1)
        Me.DatLyo.Controls.Add(Me.PthRel, 2, 2)
        Me.DatLyo.Controls.Add(Me.LnkLok, 3, 3)
        Me.DatLyo.Controls.Add(Me.PthAbs, 1, 2)
        Me.DatLyo.Controls.Add(Me.LnkLbl, 0, 3)
        Me.DatLyo.Controls.Add(Me.FilSel, 4, 1)
        Me.DatLyo.Controls.Add(Me.FilAct, 1, 1)
        Me.DatLyo.Controls.Add(Me.StyLbl, 0, 4)
        Me.DatLyo.Controls.Add(Me.StyLst, 1, 4)
        Me.DatLyo.Controls.Add(Me.SclLbl, 3, 4)
        Me.DatLyo.Controls.Add(Me.SclFac, 4, 4)
        Me.DatLyo.Controls.Add(Me.LnkNam, 1, 3)
        Me.DatLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DatLyo.Location = New System.Drawing.Point(3, 16)
        Me.DatLyo.Name = "DatLyo"
        Me.DatLyo.RowCount = 5
        Me.DatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.DatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.DatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DatLyo.Size = New System.Drawing.Size(165, 19)
        Me.DatLyo.TabIndex = 5
        '
        'FilLnk
        '
        Me.FilLnk.AcceptsReturn = True
        Me.FilLnk.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilLnk.BackColor = System.Drawing.SystemColors.Control
        Me.DatLyo.SetColumnSpan(Me.FilLnk, 3)
        Me.FilLnk.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FilLnk.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.FilLnk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FilLnk.Location = New System.Drawing.Point(69, 3)
        Me.FilLnk.MaxLength = 0
        Me.FilLnk.Multiline = True
        Me.FilLnk.Name = "FilLnk"
        Me.FilLnk.ReadOnly = True
        Me.FilLnk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FilLnk.Size = New System.Drawing.Size(21, 1)
        Me.FilLnk.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(60, 1)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Stored File:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FilLbl
        '
        Me.FilLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilLbl.AutoSize = True
        Me.FilLbl.BackColor = System.Drawing.SystemColors.Control
        Me.FilLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.FilLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.FilLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FilLbl.Location = New System.Drawing.Point(4, -22)
        Me.FilLbl.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.FilLbl.Name = "FilLbl"
        Me.FilLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FilLbl.Size = New System.Drawing.Size(59, 1)
        Me.FilLbl.TabIndex = 5
        Me.FilLbl.Text = "Actual File:"
        Me.FilLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PthRel
        '
        Me.PthRel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PthRel.AutoSize = True
        Me.PthRel.Location = New System.Drawing.Point(166, -53)
        Me.PthRel.Name = "PthRel"
        Me.PthRel.Size = New System.Drawing.Size(1, 17)
        Me.PthRel.TabIndex = 3
        Me.PthRel.TabStop = True
        Me.PthRel.Text = "Relative Path"
        Me.PthRel.UseVisualStyleBackColor = True
        '
        'LnkLok
        '
        Me.LnkLok.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LnkLok.AutoSize = True
        Me.DatLyo.SetColumnSpan(Me.LnkLok, 2)
        Me.LnkLok.Location = New System.Drawing.Point(53, -29)
        Me.LnkLok.Name = "LnkLok"
        Me.LnkLok.Size = New System.Drawing.Size(94, 17)
        Me.LnkLok.TabIndex = 12
        Me.LnkLok.Text = "Lock Instance"
        Me.LnkLok.UseVisualStyleBackColor = True
        '
        'PthAbs
        '
        Me.PthAbs.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PthAbs.AutoSize = True
        Me.PthAbs.Location = New System.Drawing.Point(69, -53)
        Me.PthAbs.Name = "PthAbs"
        Me.PthAbs.Size = New System.Drawing.Size(91, 17)
        Me.PthAbs.TabIndex = 2
        Me.PthAbs.TabStop = True
        Me.PthAbs.Text = "Absolute Path"
        Me.PthAbs.UseVisualStyleBackColor = True
        '
        'LnkLbl
        '
        Me.LnkLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LnkLbl.AutoSize = True
        Me.LnkLbl.BackColor = System.Drawing.SystemColors.Control
        Me.LnkLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.LnkLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LnkLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LnkLbl.Location = New System.Drawing.Point(33, -27)
        Me.LnkLbl.Name = "LnkLbl"
        Me.LnkLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LnkLbl.Size = New System.Drawing.Size(30, 13)
        Me.LnkLbl.TabIndex = 4
        Me.LnkLbl.Text = "Link:"
        Me.LnkLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FilSel
        '
        Me.FilSel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilSel.AutoSize = True
        Me.FilSel.BackColor = System.Drawing.SystemColors.Control
        Me.FilSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FilSel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.FilSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FilSel.Location = New System.Drawing.Point(96, -25)
        Me.FilSel.Name = "FilSel"
        Me.FilSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FilSel.Size = New System.Drawing.Size(66, 1)
        Me.FilSel.TabIndex = 1
        Me.FilSel.Text = "Select ..."
        Me.FilSel.UseVisualStyleBackColor = True
        '
        'FilAct
        '
        Me.FilAct.AcceptsReturn = True
        Me.FilAct.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilAct.BackColor = System.Drawing.SystemColors.Window
        Me.DatLyo.SetColumnSpan(Me.FilAct, 3)
        Me.FilAct.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FilAct.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.FilAct.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FilAct.Location = New System.Drawing.Point(69, -25)
        Me.FilAct.MaxLength = 0
        Me.FilAct.Multiline = True
        Me.FilAct.Name = "FilAct"
        Me.FilAct.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FilAct.Size = New System.Drawing.Size(21, 1)
        Me.FilAct.TabIndex = 0
        '
        'StyLbl
        '
        Me.StyLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.StyLbl.AutoSize = True
        Me.StyLbl.BackColor = System.Drawing.SystemColors.Control
        Me.StyLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.StyLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.StyLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StyLbl.Location = New System.Drawing.Point(30, 0)
        Me.StyLbl.Name = "StyLbl"
        Me.StyLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StyLbl.Size = New System.Drawing.Size(33, 13)
        Me.StyLbl.TabIndex = 7
        Me.StyLbl.Text = "Style:"
        Me.StyLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'StyLst
        '
        Me.StyLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StyLst.BackColor = System.Drawing.SystemColors.Window
        Me.DatLyo.SetColumnSpan(Me.StyLst, 2)
        Me.StyLst.Cursor = System.Windows.Forms.Cursors.Default
        Me.StyLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StyLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.StyLst.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StyLst.Location = New System.Drawing.Point(69, -4)
        Me.StyLst.Name = "StyLst"
        Me.StyLst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StyLst.Size = New System.Drawing.Size(1, 21)
        Me.StyLst.TabIndex = 5
        '
        'SclLbl
        '
        Me.SclLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SclLbl.AutoSize = True
        Me.SclLbl.BackColor = System.Drawing.SystemColors.Control
        Me.SclLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.SclLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SclLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SclLbl.Location = New System.Drawing.Point(53, 0)
        Me.SclLbl.Name = "SclLbl"
        Me.SclLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SclLbl.Size = New System.Drawing.Size(37, 13)
        Me.SclLbl.TabIndex = 11
        Me.SclLbl.Text = "Scale:"
        '
        'SclFac
        '
        Me.SclFac.AcceptsReturn = True
        Me.SclFac.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SclFac.BackColor = System.Drawing.SystemColors.Window
        Me.SclFac.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SclFac.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SclFac.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SclFac.Location = New System.Drawing.Point(96, -4)
        Me.SclFac.MaxLength = 0
        Me.SclFac.Name = "SclFac"
        Me.SclFac.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SclFac.Size = New System.Drawing.Size(66, 20)
        Me.SclFac.TabIndex = 6
        Me.SclFac.Text = "0.00"
        '
        'LnkNam
        '
        Me.LnkNam.AcceptsReturn = True
        Me.LnkNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LnkNam.BackColor = System.Drawing.SystemColors.Window
        Me.DatLyo.SetColumnSpan(Me.LnkNam, 2)
        Me.LnkNam.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.LnkNam.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LnkNam.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LnkNam.Location = New System.Drawing.Point(69, -30)
        Me.LnkNam.MaxLength = 0
        Me.LnkNam.Name = "LnkNam"
        Me.LnkNam.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LnkNam.Size = New System.Drawing.Size(1, 20)
        Me.LnkNam.TabIndex = 4
        '
        'Accept
        '
        Me.Accept.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.AutoSize = True
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.Cursor = System.Windows.Forms.Cursors.Default
        Me.Accept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Accept.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Accept.Size = New System.Drawing.Size(51, 24)
        Me.Accept.TabIndex = 1
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.AutoSize = True
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(60, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(51, 24)
        Me.Cancel.TabIndex = 2
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.AutoSize = True
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShoHlp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShoHlp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShoHlp.Location = New System.Drawing.Point(117, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(51, 24)
        Me.ShoHlp.TabIndex = 3
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.DatFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(177, 83)
        Me.FrmLyo.TabIndex = 4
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
        Me.BtnLyo.Location = New System.Drawing.Point(3, 50)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(171, 30)
        Me.BtnLyo.TabIndex = 6
        '
        'PriProperties
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = False
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(400, 200)
        Me.Controls.Add(Me.FrmLyo)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PriProperties"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = ""
        Me.Text = "Existing Document Properties"
        Me.DatFrm.ResumeLayout(False)
        Me.DatFrm.PerformLayout()
        Me.DatLyo.ResumeLayout(False)
        Me.DatLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents DatFrm As System.Windows.Forms.GroupBox
    Public WithEvents LnkLbl As System.Windows.Forms.Label
    Public WithEvents FilLbl As System.Windows.Forms.Label
    Public WithEvents FilAct As System.Windows.Forms.TextBox
    Public WithEvents FilSel As System.Windows.Forms.Button
    Public WithEvents LnkNam As System.Windows.Forms.TextBox
    Public WithEvents StyLbl As System.Windows.Forms.Label
    Public WithEvents StyLst As System.Windows.Forms.ComboBox
    Public WithEvents SclLbl As System.Windows.Forms.Label
    Public WithEvents SclFac As System.Windows.Forms.TextBox
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents PthRel As System.Windows.Forms.RadioButton
    Friend WithEvents PthAbs As System.Windows.Forms.RadioButton
    Friend WithEvents LnkLok As System.Windows.Forms.CheckBox
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DatLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents FilLnk As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
End Class
