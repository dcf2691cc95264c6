<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriAuditLinks
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.XlsGrd = New System.Windows.Forms.DataGridView()
        Me.XlsPrc = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.RngNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.XlsBar = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DwgFrm = New System.Windows.Forms.GroupBox()
        Me.DwgGrd = New System.Windows.Forms.DataGridView()
        Me.LnkNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DwgBar = New System.Windows.Forms.ToolStrip()
        Me.XlsFrm = New System.Windows.Forms.GroupBox()
        Me.DwgCur = New System.Windows.Forms.ToolStripButton()
        Me.DwgSel = New System.Windows.Forms.ToolStripButton()
        Me.XlsRef = New System.Windows.Forms.ToolStripButton()
        Me.XlsAll = New System.Windows.Forms.ToolStripButton()
        Me.XlsNon = New System.Windows.Forms.ToolStripButton()
        Me.BtnLyo.SuspendLayout()
        CType(Me.XlsGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XlsBar.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.DwgFrm.SuspendLayout()
        CType(Me.DwgGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DwgBar.SuspendLayout()
        Me.XlsFrm.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(66, 394)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(254, 32)
        Me.BtnLyo.TabIndex = 5
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(78, 29)
        Me.Accept.TabIndex = 0
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Location = New System.Drawing.Point(87, 3)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(78, 29)
        Me.Cancel.TabIndex = 1
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Location = New System.Drawing.Point(171, 3)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(80, 29)
        Me.ShoHlp.TabIndex = 2
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'XlsGrd
        '
        Me.XlsGrd.AllowUserToAddRows = False
        Me.XlsGrd.AllowUserToDeleteRows = False
        Me.XlsGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.XlsGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.XlsGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.XlsGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.XlsGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.XlsPrc, Me.RngNam})
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.XlsGrd.DefaultCellStyle = DataGridViewCellStyle10
        Me.XlsGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XlsGrd.Location = New System.Drawing.Point(6, 41)
        Me.XlsGrd.Margin = New System.Windows.Forms.Padding(0)
        Me.XlsGrd.Name = "XlsGrd"
        Me.XlsGrd.RowHeadersVisible = False
        Me.XlsGrd.RowHeadersWidth = 21
        Me.XlsGrd.RowTemplate.Height = 18
        Me.XlsGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.XlsGrd.Size = New System.Drawing.Size(175, 338)
        Me.XlsGrd.TabIndex = 4
        '
        'XlsPrc
        '
        Me.XlsPrc.HeaderText = "*"
        Me.XlsPrc.Name = "XlsPrc"
        Me.XlsPrc.Width = 24
        '
        'RngNam
        '
        Me.RngNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.RngNam.HeaderText = "Range Name"
        Me.RngNam.Name = "RngNam"
        Me.RngNam.ReadOnly = True
        '
        'XlsBar
        '
        Me.XlsBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.XlsBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XlsRef, Me.ToolStripSeparator1, Me.XlsAll, Me.XlsNon})
        Me.XlsBar.Location = New System.Drawing.Point(6, 16)
        Me.XlsBar.Name = "XlsBar"
        Me.XlsBar.Padding = New System.Windows.Forms.Padding(0)
        Me.XlsBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.XlsBar.Size = New System.Drawing.Size(175, 25)
        Me.XlsBar.TabIndex = 1
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.Controls.Add(Me.DwgFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.XlsFrm, 1, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(386, 429)
        Me.FrmLyo.TabIndex = 7
        '
        'DwgFrm
        '
        Me.DwgFrm.Controls.Add(Me.DwgGrd)
        Me.DwgFrm.Controls.Add(Me.DwgBar)
        Me.DwgFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DwgFrm.Location = New System.Drawing.Point(3, 3)
        Me.DwgFrm.Name = "DwgFrm"
        Me.DwgFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.DwgFrm.Size = New System.Drawing.Size(187, 385)
        Me.DwgFrm.TabIndex = 7
        Me.DwgFrm.TabStop = False
        Me.DwgFrm.Text = "Drawing Links"
        '
        'DwgGrd
        '
        Me.DwgGrd.AllowUserToAddRows = False
        Me.DwgGrd.AllowUserToDeleteRows = False
        Me.DwgGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DwgGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DwgGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.DwgGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DwgGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LnkNam})
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DwgGrd.DefaultCellStyle = DataGridViewCellStyle14
        Me.DwgGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DwgGrd.Location = New System.Drawing.Point(6, 41)
        Me.DwgGrd.Margin = New System.Windows.Forms.Padding(0)
        Me.DwgGrd.Name = "DwgGrd"
        Me.DwgGrd.RowHeadersVisible = False
        Me.DwgGrd.RowHeadersWidth = 21
        Me.DwgGrd.RowTemplate.Height = 18
        Me.DwgGrd.Size = New System.Drawing.Size(175, 338)
        Me.DwgGrd.TabIndex = 4
        '
        'LnkNam
        '
        Me.LnkNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.LnkNam.HeaderText = "Link Name"
        Me.LnkNam.Name = "LnkNam"
        '
        'DwgBar
        '
        Me.DwgBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.DwgBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DwgCur, Me.DwgSel})
        Me.DwgBar.Location = New System.Drawing.Point(6, 16)
        Me.DwgBar.Name = "DwgBar"
        Me.DwgBar.Padding = New System.Windows.Forms.Padding(0)
        Me.DwgBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.DwgBar.Size = New System.Drawing.Size(175, 25)
        Me.DwgBar.TabIndex = 1
        '
        'XlsFrm
        '
        Me.XlsFrm.Controls.Add(Me.XlsGrd)
        Me.XlsFrm.Controls.Add(Me.XlsBar)
        Me.XlsFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XlsFrm.Location = New System.Drawing.Point(196, 3)
        Me.XlsFrm.Name = "XlsFrm"
        Me.XlsFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.XlsFrm.Size = New System.Drawing.Size(187, 385)
        Me.XlsFrm.TabIndex = 6
        Me.XlsFrm.TabStop = False
        Me.XlsFrm.Text = "Spreadsheet Links"
        '
        'DwgCur
        '
        Me.DwgCur.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DwgCur.Image = My.Resources.Resources.CAD_DK
        Me.DwgCur.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DwgCur.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DwgCur.Name = "DwgCur"
        Me.DwgCur.Size = New System.Drawing.Size(23, 22)
        Me.DwgCur.Tag = "CAD"
        Me.DwgCur.Text = "Scan Current Drawing"
        '
        'DwgSel
        '
        Me.DwgSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DwgSel.Image = My.Resources.Resources.OPEN_DK
        Me.DwgSel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DwgSel.Name = "DwgSel"
        Me.DwgSel.Size = New System.Drawing.Size(23, 22)
        Me.DwgSel.Tag = "OPEN"
        Me.DwgSel.Text = "Scan Selected Drawings"
        '
        'XlsRef
        '
        Me.XlsRef.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.XlsRef.Image = My.Resources.Resources.REFRESH_DK
        Me.XlsRef.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.XlsRef.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.XlsRef.Name = "XlsRef"
        Me.XlsRef.Size = New System.Drawing.Size(23, 22)
        Me.XlsRef.Tag = "REFRESH"
        Me.XlsRef.Text = "Refresh List"
        '
        'XlsAll
        '
        Me.XlsAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.XlsAll.Image = My.Resources.Resources.CHECK1_DK
        Me.XlsAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.XlsAll.Name = "XlsAll"
        Me.XlsAll.Size = New System.Drawing.Size(23, 22)
        Me.XlsAll.Tag = "CHECK1"
        Me.XlsAll.Text = "Select All"
        '
        'XlsNon
        '
        Me.XlsNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.XlsNon.Image = My.Resources.Resources.CHECK0_DK
        Me.XlsNon.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.XlsNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.XlsNon.Name = "XlsNon"
        Me.XlsNon.Size = New System.Drawing.Size(23, 22)
        Me.XlsNon.Tag = "CHECK0"
        Me.XlsNon.Text = "Clear All"
        '
        'PriAuditLinks
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(392, 432)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 200)
        Me.Name = "PriAuditLinks"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "XL2CAD Audit Links"
        Me.BtnLyo.ResumeLayout(False)
        CType(Me.XlsGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XlsBar.ResumeLayout(False)
        Me.XlsBar.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.DwgFrm.ResumeLayout(False)
        Me.DwgFrm.PerformLayout()
        CType(Me.DwgGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DwgBar.ResumeLayout(False)
        Me.DwgBar.PerformLayout()
        Me.XlsFrm.ResumeLayout(False)
        Me.XlsFrm.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents XlsGrd As System.Windows.Forms.DataGridView
    Friend WithEvents XlsBar As System.Windows.Forms.ToolStrip
    Friend WithEvents XlsRef As System.Windows.Forms.ToolStripButton
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents XlsAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents XlsNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents XlsFrm As System.Windows.Forms.GroupBox
    Friend WithEvents DwgFrm As System.Windows.Forms.GroupBox
    Friend WithEvents DwgGrd As System.Windows.Forms.DataGridView
    Friend WithEvents DwgBar As System.Windows.Forms.ToolStrip
    Friend WithEvents DwgCur As System.Windows.Forms.ToolStripButton
    Friend WithEvents LnkNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents XlsPrc As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents RngNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DwgSel As ToolStripButton
End Class
