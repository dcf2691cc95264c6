<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppDefaults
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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.AnnUpd = New System.Windows.Forms.CheckBox()
        Me.DelTim = New System.Windows.Forms.TextBox()
        Me.PrpUpd = New System.Windows.Forms.CheckBox()
        Me.StaLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OthLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TogApp = New System.Windows.Forms.CheckBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.UpdOpn = New System.Windows.Forms.CheckBox()
        Me.AleDia = New System.Windows.Forms.CheckBox()
        Me.UpdXrf = New System.Windows.Forms.CheckBox()
        Me.AccDir = New System.Windows.Forms.RadioButton()
        Me.StaFrm = New System.Windows.Forms.GroupBox()
        Me.AccLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.AccCon = New System.Windows.Forms.RadioButton()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.OthFrm = New System.Windows.Forms.GroupBox()
        Me.AccFrm = New System.Windows.Forms.GroupBox()
        Me.StaLyo.SuspendLayout()
        Me.OthLyo.SuspendLayout()
        Me.StaFrm.SuspendLayout()
        Me.AccLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.OthFrm.SuspendLayout()
        Me.AccFrm.SuspendLayout()
        Me.SuspendLayout()
        '
        'AnnUpd
        '
        Me.AnnUpd.AutoSize = True
        Me.AnnUpd.BackColor = System.Drawing.SystemColors.Control
        Me.AnnUpd.Cursor = System.Windows.Forms.Cursors.Default
        Me.AnnUpd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.AnnUpd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AnnUpd.Location = New System.Drawing.Point(3, 2)
        Me.AnnUpd.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AnnUpd.Name = "AnnUpd"
        Me.AnnUpd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AnnUpd.Size = New System.Drawing.Size(91, 18)
        Me.AnnUpd.TabIndex = 0
        Me.AnnUpd.Text = "Update Linked Annotations on Drawing Open"
        Me.AnnUpd.UseVisualStyleBackColor = True
        '
        'DelTim
        '
        Me.DelTim.AcceptsReturn = True
        Me.DelTim.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DelTim.BackColor = System.Drawing.SystemColors.Window
        Me.DelTim.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DelTim.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DelTim.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DelTim.Location = New System.Drawing.Point(120, 91)
        Me.DelTim.MaxLength = 0
        Me.DelTim.Name = "DelTim"
        Me.DelTim.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DelTim.Size = New System.Drawing.Size(1, 20)
        Me.DelTim.TabIndex = 3
        Me.DelTim.Text = "0"
        Me.DelTim.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PrpUpd
        '
        Me.PrpUpd.AutoSize = True
        Me.PrpUpd.BackColor = System.Drawing.SystemColors.Control
        Me.PrpUpd.Cursor = System.Windows.Forms.Cursors.Default
        Me.PrpUpd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.PrpUpd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PrpUpd.Location = New System.Drawing.Point(3, 24)
        Me.PrpUpd.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PrpUpd.Name = "PrpUpd"
        Me.PrpUpd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrpUpd.Size = New System.Drawing.Size(91, 18)
        Me.PrpUpd.TabIndex = 1
        Me.PrpUpd.Text = "Update Spreadsheets with Linked Expressions"
        Me.PrpUpd.UseVisualStyleBackColor = True
        '
        'StaLyo
        '
        Me.StaLyo.AutoSize = True
        Me.StaLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.StaLyo.ColumnCount = 1
        Me.StaLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.StaLyo.Controls.Add(Me.AnnUpd, 0, 0)
        Me.StaLyo.Controls.Add(Me.PrpUpd, 0, 1)
        Me.StaLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StaLyo.Location = New System.Drawing.Point(3, 16)
        Me.StaLyo.Name = "StaLyo"
        Me.StaLyo.RowCount = 2
        Me.StaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.StaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.StaLyo.Size = New System.Drawing.Size(97, 44)
        Me.StaLyo.TabIndex = 2
        '
        'OthLyo
        '
        Me.OthLyo.AutoSize = True
        Me.OthLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OthLyo.ColumnCount = 3
        Me.OthLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OthLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OthLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OthLyo.Controls.Add(Me.TogApp, 0, 3)
        Me.OthLyo.Controls.Add(Me.DelTim, 2, 4)
        Me.OthLyo.Controls.Add(Me.Label21, 1, 4)
        Me.OthLyo.Controls.Add(Me.UpdOpn, 0, 1)
        Me.OthLyo.Controls.Add(Me.AleDia, 0, 0)
        Me.OthLyo.Controls.Add(Me.UpdXrf, 0, 2)
        Me.OthLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OthLyo.Location = New System.Drawing.Point(3, 16)
        Me.OthLyo.Name = "OthLyo"
        Me.OthLyo.RowCount = 5
        Me.OthLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OthLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OthLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OthLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OthLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OthLyo.Size = New System.Drawing.Size(97, 114)
        Me.OthLyo.TabIndex = 6
        '
        'TogApp
        '
        Me.TogApp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TogApp.AutoSize = True
        Me.TogApp.BackColor = System.Drawing.SystemColors.Control
        Me.OthLyo.SetColumnSpan(Me.TogApp, 3)
        Me.TogApp.Cursor = System.Windows.Forms.Cursors.Default
        Me.TogApp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TogApp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TogApp.Location = New System.Drawing.Point(3, 68)
        Me.TogApp.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TogApp.Name = "TogApp"
        Me.TogApp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TogApp.Size = New System.Drawing.Size(91, 18)
        Me.TogApp.TabIndex = 4
        Me.TogApp.Text = "Toggle Apps Before Processing"
        Me.TogApp.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(23, 94)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(91, 13)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "Save Delay (Min):"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'UpdOpn
        '
        Me.UpdOpn.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.UpdOpn.AutoSize = True
        Me.UpdOpn.BackColor = System.Drawing.SystemColors.Control
        Me.UpdOpn.Checked = True
        Me.UpdOpn.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OthLyo.SetColumnSpan(Me.UpdOpn, 3)
        Me.UpdOpn.Cursor = System.Windows.Forms.Cursors.Default
        Me.UpdOpn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.UpdOpn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UpdOpn.Location = New System.Drawing.Point(3, 24)
        Me.UpdOpn.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.UpdOpn.Name = "UpdOpn"
        Me.UpdOpn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UpdOpn.Size = New System.Drawing.Size(91, 18)
        Me.UpdOpn.TabIndex = 1
        Me.UpdOpn.Text = "Update Objects on Drawing Open"
        Me.UpdOpn.UseVisualStyleBackColor = True
        '
        'AleDia
        '
        Me.AleDia.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.AleDia.AutoSize = True
        Me.AleDia.BackColor = System.Drawing.SystemColors.Control
        Me.OthLyo.SetColumnSpan(Me.AleDia, 3)
        Me.AleDia.Cursor = System.Windows.Forms.Cursors.Default
        Me.AleDia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.AleDia.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AleDia.Location = New System.Drawing.Point(3, 2)
        Me.AleDia.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AleDia.Name = "AleDia"
        Me.AleDia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AleDia.Size = New System.Drawing.Size(91, 18)
        Me.AleDia.TabIndex = 0
        Me.AleDia.Text = "Display Alerts As Dialogs"
        Me.AleDia.UseVisualStyleBackColor = True
        '
        'UpdXrf
        '
        Me.UpdXrf.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.UpdXrf.AutoSize = True
        Me.UpdXrf.BackColor = System.Drawing.SystemColors.Control
        Me.OthLyo.SetColumnSpan(Me.UpdXrf, 3)
        Me.UpdXrf.Cursor = System.Windows.Forms.Cursors.Default
        Me.UpdXrf.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.UpdXrf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UpdXrf.Location = New System.Drawing.Point(3, 46)
        Me.UpdXrf.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.UpdXrf.Name = "UpdXrf"
        Me.UpdXrf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UpdXrf.Size = New System.Drawing.Size(91, 18)
        Me.UpdXrf.TabIndex = 2
        Me.UpdXrf.Text = "Update Xrefs Containing Links"
        Me.UpdXrf.UseVisualStyleBackColor = True
        '
        'AccDir
        '
        Me.AccDir.AutoSize = True
        Me.AccLyo.SetColumnSpan(Me.AccDir, 2)
        Me.AccDir.Location = New System.Drawing.Point(3, 24)
        Me.AccDir.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AccDir.Name = "AccDir"
        Me.AccDir.Size = New System.Drawing.Size(160, 18)
        Me.AccDir.TabIndex = 1
        Me.AccDir.TabStop = True
        Me.AccDir.Text = "Direct (Excel Not Required)"
        Me.AccDir.UseVisualStyleBackColor = True
        '
        'StaFrm
        '
        Me.StaFrm.AutoSize = True
        Me.StaFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.StaFrm.BackColor = System.Drawing.SystemColors.Control
        Me.StaFrm.Controls.Add(Me.StaLyo)
        Me.StaFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StaFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.StaFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StaFrm.Location = New System.Drawing.Point(3, 72)
        Me.StaFrm.Name = "StaFrm"
        Me.StaFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StaFrm.Size = New System.Drawing.Size(103, 63)
        Me.StaFrm.TabIndex = 9
        Me.StaFrm.TabStop = False
        Me.StaFrm.Text = "Startup Options"
        '
        'AccLyo
        '
        Me.AccLyo.AutoSize = True
        Me.AccLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AccLyo.ColumnCount = 1
        Me.AccLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.AccLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.AccLyo.Controls.Add(Me.AccDir, 0, 1)
        Me.AccLyo.Controls.Add(Me.AccCon, 0, 0)
        Me.AccLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AccLyo.Location = New System.Drawing.Point(3, 16)
        Me.AccLyo.Name = "AccLyo"
        Me.AccLyo.RowCount = 2
        Me.AccLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AccLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AccLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AccLyo.Size = New System.Drawing.Size(97, 44)
        Me.AccLyo.TabIndex = 0
        '
        'AccCon
        '
        Me.AccCon.AutoSize = True
        Me.AccLyo.SetColumnSpan(Me.AccCon, 2)
        Me.AccCon.Location = New System.Drawing.Point(3, 2)
        Me.AccCon.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AccCon.Name = "AccCon"
        Me.AccCon.Size = New System.Drawing.Size(163, 18)
        Me.AccCon.TabIndex = 0
        Me.AccCon.TabStop = True
        Me.AccCon.Text = "Connected (Requires Excel)"
        Me.AccCon.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.StaFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
        Me.FrmLyo.Controls.Add(Me.OthFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.AccFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(109, 68)
        Me.FrmLyo.TabIndex = 6
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(3, 280)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(103, 26)
        Me.BtnLyo.TabIndex = 4
        '
        'Accept
        '
        Me.Accept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.AutoSize = True
        Me.Accept.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.Cursor = System.Windows.Forms.Cursors.Default
        Me.Accept.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Accept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Accept.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Accept.Location = New System.Drawing.Point(3, 2)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Accept.Name = "Accept"
        Me.Accept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Accept.Size = New System.Drawing.Size(28, 22)
        Me.Accept.TabIndex = 1
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.AutoSize = True
        Me.ShoHlp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShoHlp.DialogResult = System.Windows.Forms.DialogResult.None
        Me.ShoHlp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShoHlp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShoHlp.Location = New System.Drawing.Point(71, 2)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(29, 22)
        Me.ShoHlp.TabIndex = 3
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.AutoSize = True
        Me.Cancel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(37, 2)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(28, 22)
        Me.Cancel.TabIndex = 2
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'OthFrm
        '
        Me.OthFrm.AutoSize = True
        Me.OthFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OthFrm.Controls.Add(Me.OthLyo)
        Me.OthFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OthFrm.Location = New System.Drawing.Point(3, 141)
        Me.OthFrm.Name = "OthFrm"
        Me.OthFrm.Size = New System.Drawing.Size(103, 133)
        Me.OthFrm.TabIndex = 7
        Me.OthFrm.TabStop = False
        Me.OthFrm.Text = "Other Parameters"
        '
        'AccFrm
        '
        Me.AccFrm.AutoSize = True
        Me.AccFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AccFrm.Controls.Add(Me.AccLyo)
        Me.AccFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AccFrm.Location = New System.Drawing.Point(3, 3)
        Me.AccFrm.Name = "AccFrm"
        Me.AccFrm.Size = New System.Drawing.Size(103, 63)
        Me.AccFrm.TabIndex = 8
        Me.AccFrm.TabStop = False
        Me.AccFrm.Text = "Access Mode"
        '
        'AppDefaults
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(109, 68)
        Me.Controls.Add(Me.FrmLyo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AppDefaults"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "System Settings"
        Me.StaLyo.ResumeLayout(False)
        Me.StaLyo.PerformLayout()
        Me.OthLyo.ResumeLayout(False)
        Me.OthLyo.PerformLayout()
        Me.StaFrm.ResumeLayout(False)
        Me.StaFrm.PerformLayout()
        Me.AccLyo.ResumeLayout(False)
        Me.AccLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.OthFrm.ResumeLayout(False)
        Me.OthFrm.PerformLayout()
        Me.AccFrm.ResumeLayout(False)
        Me.AccFrm.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents AnnUpd As System.Windows.Forms.CheckBox
    Public WithEvents DelTim As System.Windows.Forms.TextBox
    Public WithEvents PrpUpd As System.Windows.Forms.CheckBox
    Friend WithEvents StaLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OthLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents TogApp As System.Windows.Forms.CheckBox
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents UpdOpn As System.Windows.Forms.CheckBox
    Public WithEvents AleDia As System.Windows.Forms.CheckBox
    Public WithEvents UpdXrf As System.Windows.Forms.CheckBox
    Friend WithEvents AccDir As System.Windows.Forms.RadioButton
    Friend WithEvents AccLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AccCon As System.Windows.Forms.RadioButton
    Public WithEvents StaFrm As System.Windows.Forms.GroupBox
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents OthFrm As System.Windows.Forms.GroupBox
    Friend WithEvents AccFrm As System.Windows.Forms.GroupBox
End Class
