<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SecPropLinkUpd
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
        Me.ExpFrm = New System.Windows.Forms.GroupBox()
        Me.ExpLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ExpLst = New System.Windows.Forms.ListBox()
        Me.SelAll = New System.Windows.Forms.Button()
        Me.SelObj = New System.Windows.Forms.Button()
        Me.SelNon = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ExpFrm.SuspendLayout()
        Me.ExpLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'ExpFrm
        '
        Me.ExpFrm.AutoSize = True
        Me.ExpFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ExpFrm.BackColor = System.Drawing.SystemColors.Control
        Me.ExpFrm.Controls.Add(Me.ExpLyo)
        Me.ExpFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExpFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ExpFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExpFrm.Location = New System.Drawing.Point(3, 3)
        Me.ExpFrm.Name = "ExpFrm"
        Me.ExpFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExpFrm.Size = New System.Drawing.Size(236, 214)
        Me.ExpFrm.TabIndex = 0
        Me.ExpFrm.TabStop = False
        Me.ExpFrm.Text = "Defined Expressions"
        '
        'ExpLyo
        '
        Me.ExpLyo.AutoSize = True
        Me.ExpLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ExpLyo.ColumnCount = 3
        Me.ExpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ExpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ExpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ExpLyo.Controls.Add(Me.ExpLst, 0, 0)
        Me.ExpLyo.Controls.Add(Me.SelAll, 0, 1)
        Me.ExpLyo.Controls.Add(Me.SelObj, 2, 1)
        Me.ExpLyo.Controls.Add(Me.SelNon, 1, 1)
        Me.ExpLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExpLyo.Location = New System.Drawing.Point(3, 16)
        Me.ExpLyo.Name = "ExpLyo"
        Me.ExpLyo.RowCount = 2
        Me.ExpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ExpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ExpLyo.Size = New System.Drawing.Size(230, 195)
        Me.ExpLyo.TabIndex = 17
        '
        'ExpLst
        '
        Me.ExpLst.BackColor = System.Drawing.SystemColors.Window
        Me.ExpLyo.SetColumnSpan(Me.ExpLst, 3)
        Me.ExpLst.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExpLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExpLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ExpLst.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ExpLst.Location = New System.Drawing.Point(3, 3)
        Me.ExpLst.Name = "ExpLst"
        Me.ExpLst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExpLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ExpLst.Size = New System.Drawing.Size(224, 160)
        Me.ExpLst.TabIndex = 0
        '
        'SelAll
        '
        Me.SelAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelAll.AutoSize = True
        Me.SelAll.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SelAll.BackColor = System.Drawing.SystemColors.Control
        Me.SelAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.SelAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SelAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SelAll.Location = New System.Drawing.Point(3, 169)
        Me.SelAll.Name = "SelAll"
        Me.SelAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SelAll.Size = New System.Drawing.Size(70, 23)
        Me.SelAll.TabIndex = 1
        Me.SelAll.Text = "Select All"
        Me.SelAll.UseVisualStyleBackColor = True
        '
        'SelObj
        '
        Me.SelObj.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelObj.AutoSize = True
        Me.SelObj.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SelObj.BackColor = System.Drawing.SystemColors.Control
        Me.SelObj.Cursor = System.Windows.Forms.Cursors.Default
        Me.SelObj.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SelObj.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SelObj.Location = New System.Drawing.Point(155, 169)
        Me.SelObj.Name = "SelObj"
        Me.SelObj.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SelObj.Size = New System.Drawing.Size(72, 23)
        Me.SelObj.TabIndex = 3
        Me.SelObj.Text = "Select <"
        Me.SelObj.UseVisualStyleBackColor = True
        '
        'SelNon
        '
        Me.SelNon.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelNon.AutoSize = True
        Me.SelNon.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SelNon.BackColor = System.Drawing.SystemColors.Control
        Me.SelNon.Cursor = System.Windows.Forms.Cursors.Default
        Me.SelNon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SelNon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SelNon.Location = New System.Drawing.Point(79, 169)
        Me.SelNon.Name = "SelNon"
        Me.SelNon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SelNon.Size = New System.Drawing.Size(70, 23)
        Me.SelNon.TabIndex = 2
        Me.SelNon.Text = "Clear All"
        Me.SelNon.UseVisualStyleBackColor = True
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
        Me.Accept.Size = New System.Drawing.Size(55, 23)
        Me.Accept.TabIndex = 1
        Me.Accept.Text = "Process"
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
        Me.Cancel.Location = New System.Drawing.Point(64, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(55, 23)
        Me.Cancel.TabIndex = 2
        Me.Cancel.Text = "Exit"
        Me.Cancel.UseVisualStyleBackColor = True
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
        Me.ShoHlp.Location = New System.Drawing.Point(125, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(55, 23)
        Me.ShoHlp.TabIndex = 3
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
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
        Me.BtnLyo.Location = New System.Drawing.Point(29, 223)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(183, 29)
        Me.BtnLyo.TabIndex = 15
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.ExpFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(242, 255)
        Me.FrmLyo.TabIndex = 16
        '
        'SecPropLinkUpd
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(242, 255)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(250, 250)
        Me.Name = "SecPropLinkUpd"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "XL2CAD Expression Update"
        Me.ExpFrm.ResumeLayout(False)
        Me.ExpFrm.PerformLayout()
        Me.ExpLyo.ResumeLayout(False)
        Me.ExpLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ExpFrm As System.Windows.Forms.GroupBox
    Public WithEvents ExpLst As System.Windows.Forms.ListBox
    Public WithEvents SelAll As System.Windows.Forms.Button
    Public WithEvents SelNon As System.Windows.Forms.Button
    Public WithEvents SelObj As System.Windows.Forms.Button
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents ExpLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
End Class
