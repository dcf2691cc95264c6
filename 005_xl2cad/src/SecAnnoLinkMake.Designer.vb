<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SecAnnoLinkMake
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
        Me.MulCol = New System.Windows.Forms.Label()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.SprFrm = New System.Windows.Forms.GroupBox()
        Me.SprLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.XlsSht = New System.Windows.Forms.Label()
        Me.XlsFil = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TabLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.MulBtn = New System.Windows.Forms.CheckBox()
        Me.SngBtn = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MulFrm = New System.Windows.Forms.GroupBox()
        Me.MulLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MulRow = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.MulSel = New System.Windows.Forms.Button()
        Me.MulMak = New System.Windows.Forms.Button()
        Me.MulCnt = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MulRul = New System.Windows.Forms.ComboBox()
        Me.SngFrm = New System.Windows.Forms.GroupBox()
        Me.SngLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SngMak = New System.Windows.Forms.Button()
        Me.SngCol = New System.Windows.Forms.Label()
        Me.SngLb2 = New System.Windows.Forms.Label()
        Me.SngNew = New System.Windows.Forms.RadioButton()
        Me.SngRow = New System.Windows.Forms.Label()
        Me.SngLb1 = New System.Windows.Forms.Label()
        Me.SngLb3 = New System.Windows.Forms.Label()
        Me.SngTxt = New System.Windows.Forms.Label()
        Me.SngExi = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SprFrm.SuspendLayout()
        Me.SprLyo.SuspendLayout()
        Me.TabLyo.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.MulFrm.SuspendLayout()
        Me.MulLyo.SuspendLayout()
        Me.SngFrm.SuspendLayout()
        Me.SngLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'MulCol
        '
        Me.MulCol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MulCol.AutoSize = True
        Me.MulCol.BackColor = System.Drawing.SystemColors.Control
        Me.MulCol.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MulCol.Cursor = System.Windows.Forms.Cursors.Default
        Me.MulCol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MulCol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MulCol.Location = New System.Drawing.Point(129, 0)
        Me.MulCol.Name = "MulCol"
        Me.MulCol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MulCol.Size = New System.Drawing.Size(34, 15)
        Me.MulCol.TabIndex = 7
        Me.MulCol.Text = "."
        Me.MulCol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.SprFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.TabLyo, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(359, 284)
        Me.FrmLyo.TabIndex = 5
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnLyo.ColumnCount = 2
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BtnLyo.Controls.Add(Me.Cancel, 0, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 1, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(114, 268)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(130, 30)
        Me.BtnLyo.TabIndex = 5
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(3, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(59, 24)
        Me.Cancel.TabIndex = 2
        Me.Cancel.Text = "Exit"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShoHlp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShoHlp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShoHlp.Location = New System.Drawing.Point(68, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(59, 24)
        Me.ShoHlp.TabIndex = 3
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'SprFrm
        '
        Me.SprFrm.AutoSize = True
        Me.SprFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SprFrm.BackColor = System.Drawing.SystemColors.Control
        Me.SprFrm.Controls.Add(Me.SprLyo)
        Me.SprFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SprFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SprFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SprFrm.Location = New System.Drawing.Point(3, 3)
        Me.SprFrm.Name = "SprFrm"
        Me.SprFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SprFrm.Size = New System.Drawing.Size(353, 84)
        Me.SprFrm.TabIndex = 0
        Me.SprFrm.TabStop = False
        Me.SprFrm.Text = "Active Spreadsheet"
        '
        'SprLyo
        '
        Me.SprLyo.AutoSize = True
        Me.SprLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SprLyo.ColumnCount = 2
        Me.SprLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SprLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SprLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.SprLyo.Controls.Add(Me.XlsSht, 1, 1)
        Me.SprLyo.Controls.Add(Me.XlsFil, 1, 0)
        Me.SprLyo.Controls.Add(Me.Label6, 0, 1)
        Me.SprLyo.Controls.Add(Me.Label7, 0, 0)
        Me.SprLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SprLyo.Location = New System.Drawing.Point(3, 16)
        Me.SprLyo.Name = "SprLyo"
        Me.SprLyo.RowCount = 2
        Me.SprLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SprLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SprLyo.Size = New System.Drawing.Size(347, 65)
        Me.SprLyo.TabIndex = 4
        '
        'XlsSht
        '
        Me.XlsSht.AutoSize = True
        Me.XlsSht.BackColor = System.Drawing.SystemColors.Control
        Me.XlsSht.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.XlsSht.Cursor = System.Windows.Forms.Cursors.Default
        Me.XlsSht.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XlsSht.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.XlsSht.ForeColor = System.Drawing.SystemColors.ControlText
        Me.XlsSht.Location = New System.Drawing.Point(44, 48)
        Me.XlsSht.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.XlsSht.Name = "XlsSht"
        Me.XlsSht.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.XlsSht.Size = New System.Drawing.Size(300, 15)
        Me.XlsSht.TabIndex = 3
        Me.XlsSht.Text = "."
        Me.XlsSht.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'XlsFil
        '
        Me.XlsFil.AutoSize = True
        Me.XlsFil.BackColor = System.Drawing.SystemColors.Control
        Me.XlsFil.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.XlsFil.Cursor = System.Windows.Forms.Cursors.Default
        Me.XlsFil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XlsFil.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.XlsFil.ForeColor = System.Drawing.SystemColors.ControlText
        Me.XlsFil.Location = New System.Drawing.Point(44, 0)
        Me.XlsFil.Name = "XlsFil"
        Me.XlsFil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.XlsFil.Size = New System.Drawing.Size(300, 46)
        Me.XlsFil.TabIndex = 2
        Me.XlsFil.Text = "."
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(3, 49)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(38, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Sheet:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(15, 3)
        Me.Label7.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(26, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "File:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TabLyo
        '
        Me.TabLyo.AutoSize = True
        Me.TabLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TabLyo.ColumnCount = 3
        Me.TabLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TabLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TabLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TabLyo.Controls.Add(Me.MulBtn, 1, 0)
        Me.TabLyo.Controls.Add(Me.SngBtn, 0, 0)
        Me.TabLyo.Controls.Add(Me.Panel1, 0, 1)
        Me.TabLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabLyo.Location = New System.Drawing.Point(3, 93)
        Me.TabLyo.Name = "TabLyo"
        Me.TabLyo.RowCount = 2
        Me.TabLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TabLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TabLyo.Size = New System.Drawing.Size(353, 169)
        Me.TabLyo.TabIndex = 7
        '
        'MulBtn
        '
        Me.MulBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MulBtn.Appearance = System.Windows.Forms.Appearance.Button
        Me.MulBtn.AutoSize = True
        Me.MulBtn.Location = New System.Drawing.Point(55, 3)
        Me.MulBtn.Name = "MulBtn"
        Me.MulBtn.Size = New System.Drawing.Size(53, 23)
        Me.MulBtn.TabIndex = 1
        Me.MulBtn.Text = "Multiple"
        Me.MulBtn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.MulBtn.UseVisualStyleBackColor = True
        '
        'SngBtn
        '
        Me.SngBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SngBtn.Appearance = System.Windows.Forms.Appearance.Button
        Me.SngBtn.AutoSize = True
        Me.SngBtn.Location = New System.Drawing.Point(3, 3)
        Me.SngBtn.Name = "SngBtn"
        Me.SngBtn.Size = New System.Drawing.Size(46, 23)
        Me.SngBtn.TabIndex = 0
        Me.SngBtn.Text = "Single"
        Me.SngBtn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.SngBtn.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TabLyo.SetColumnSpan(Me.Panel1, 3)
        Me.Panel1.Controls.Add(Me.MulFrm)
        Me.Panel1.Controls.Add(Me.SngFrm)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 29)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(353, 140)
        Me.Panel1.TabIndex = 2
        '
        'MulFrm
        '
        Me.MulFrm.AutoSize = True
        Me.MulFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MulFrm.Controls.Add(Me.MulLyo)
        Me.MulFrm.Location = New System.Drawing.Point(209, 17)
        Me.MulFrm.Margin = New System.Windows.Forms.Padding(0)
        Me.MulFrm.Name = "MulFrm"
        Me.MulFrm.Size = New System.Drawing.Size(202, 120)
        Me.MulFrm.TabIndex = 6
        Me.MulFrm.TabStop = False
        Me.MulFrm.Text = "Parameters"
        '
        'MulLyo
        '
        Me.MulLyo.AutoSize = True
        Me.MulLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MulLyo.ColumnCount = 5
        Me.MulLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.MulLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.MulLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MulLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.MulLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MulLyo.Controls.Add(Me.MulCol, 3, 0)
        Me.MulLyo.Controls.Add(Me.Label3, 2, 0)
        Me.MulLyo.Controls.Add(Me.MulRow, 1, 0)
        Me.MulLyo.Controls.Add(Me.Label5, 0, 0)
        Me.MulLyo.Controls.Add(Me.Label10, 0, 1)
        Me.MulLyo.Controls.Add(Me.MulSel, 1, 1)
        Me.MulLyo.Controls.Add(Me.MulMak, 1, 3)
        Me.MulLyo.Controls.Add(Me.MulCnt, 2, 1)
        Me.MulLyo.Controls.Add(Me.Label2, 0, 2)
        Me.MulLyo.Controls.Add(Me.MulRul, 1, 2)
        Me.MulLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MulLyo.Location = New System.Drawing.Point(3, 16)
        Me.MulLyo.Name = "MulLyo"
        Me.MulLyo.RowCount = 4
        Me.MulLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MulLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MulLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MulLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MulLyo.Size = New System.Drawing.Size(196, 101)
        Me.MulLyo.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(96, 1)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(30, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Cols:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MulRow
        '
        Me.MulRow.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MulRow.AutoSize = True
        Me.MulRow.BackColor = System.Drawing.SystemColors.Control
        Me.MulRow.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MulRow.Cursor = System.Windows.Forms.Cursors.Default
        Me.MulRow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MulRow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MulRow.Location = New System.Drawing.Point(53, 0)
        Me.MulRow.Name = "MulRow"
        Me.MulRow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MulRow.Size = New System.Drawing.Size(34, 15)
        Me.MulRow.TabIndex = 5
        Me.MulRow.Text = "."
        Me.MulRow.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(13, 1)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(37, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Rows:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(15, 26)
        Me.Label10.Margin = New System.Windows.Forms.Padding(3, 6, 0, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(35, 13)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "Anno:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MulSel
        '
        Me.MulSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MulSel.AutoSize = True
        Me.MulSel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MulSel.BackColor = System.Drawing.SystemColors.Control
        Me.MulSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.MulSel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MulSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MulSel.Location = New System.Drawing.Point(53, 18)
        Me.MulSel.Name = "MulSel"
        Me.MulSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MulSel.Size = New System.Drawing.Size(34, 23)
        Me.MulSel.TabIndex = 2
        Me.MulSel.Text = "<"
        Me.MulSel.UseVisualStyleBackColor = True
        '
        'MulMak
        '
        Me.MulMak.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MulMak.AutoSize = True
        Me.MulMak.BackColor = System.Drawing.SystemColors.Control
        Me.MulLyo.SetColumnSpan(Me.MulMak, 3)
        Me.MulMak.Cursor = System.Windows.Forms.Cursors.Default
        Me.MulMak.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MulMak.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MulMak.Location = New System.Drawing.Point(53, 74)
        Me.MulMak.Name = "MulMak"
        Me.MulMak.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MulMak.Size = New System.Drawing.Size(110, 24)
        Me.MulMak.TabIndex = 11
        Me.MulMak.Text = "Create Links"
        Me.MulMak.UseVisualStyleBackColor = True
        '
        'MulCnt
        '
        Me.MulCnt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MulCnt.AutoSize = True
        Me.MulCnt.BackColor = System.Drawing.SystemColors.Control
        Me.MulLyo.SetColumnSpan(Me.MulCnt, 3)
        Me.MulCnt.Cursor = System.Windows.Forms.Cursors.Default
        Me.MulCnt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MulCnt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MulCnt.Location = New System.Drawing.Point(93, 26)
        Me.MulCnt.Margin = New System.Windows.Forms.Padding(3, 6, 0, 0)
        Me.MulCnt.Name = "MulCnt"
        Me.MulCnt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MulCnt.Size = New System.Drawing.Size(103, 13)
        Me.MulCnt.TabIndex = 12
        Me.MulCnt.Text = "(0) Objects Selected"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(18, 54)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 6, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Rule:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MulRul
        '
        Me.MulRul.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MulLyo.SetColumnSpan(Me.MulRul, 3)
        Me.MulRul.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MulRul.FormattingEnabled = True
        Me.MulRul.Items.AddRange(New Object() {"Contains", "FullMatch", "StartsWith", "EndsWith"})
        Me.MulRul.Location = New System.Drawing.Point(53, 47)
        Me.MulRul.Name = "MulRul"
        Me.MulRul.Size = New System.Drawing.Size(110, 21)
        Me.MulRul.TabIndex = 14
        '
        'SngFrm
        '
        Me.SngFrm.AutoSize = True
        Me.SngFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SngFrm.Controls.Add(Me.SngLyo)
        Me.SngFrm.Location = New System.Drawing.Point(24, 13)
        Me.SngFrm.Margin = New System.Windows.Forms.Padding(0)
        Me.SngFrm.Name = "SngFrm"
        Me.SngFrm.Size = New System.Drawing.Size(164, 127)
        Me.SngFrm.TabIndex = 5
        Me.SngFrm.TabStop = False
        Me.SngFrm.Text = "Parameters"
        '
        'SngLyo
        '
        Me.SngLyo.AutoSize = True
        Me.SngLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SngLyo.ColumnCount = 5
        Me.SngLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.SngLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.SngLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SngLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.SngLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SngLyo.Controls.Add(Me.SngMak, 1, 4)
        Me.SngLyo.Controls.Add(Me.SngCol, 3, 0)
        Me.SngLyo.Controls.Add(Me.SngLb2, 2, 0)
        Me.SngLyo.Controls.Add(Me.SngNew, 1, 2)
        Me.SngLyo.Controls.Add(Me.SngRow, 1, 0)
        Me.SngLyo.Controls.Add(Me.SngLb1, 0, 0)
        Me.SngLyo.Controls.Add(Me.SngLb3, 0, 1)
        Me.SngLyo.Controls.Add(Me.SngTxt, 1, 1)
        Me.SngLyo.Controls.Add(Me.SngExi, 1, 3)
        Me.SngLyo.Controls.Add(Me.Label1, 0, 2)
        Me.SngLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SngLyo.Location = New System.Drawing.Point(3, 16)
        Me.SngLyo.Name = "SngLyo"
        Me.SngLyo.RowCount = 5
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SngLyo.Size = New System.Drawing.Size(158, 108)
        Me.SngLyo.TabIndex = 5
        '
        'SngMak
        '
        Me.SngMak.AutoSize = True
        Me.SngMak.BackColor = System.Drawing.SystemColors.Control
        Me.SngLyo.SetColumnSpan(Me.SngMak, 3)
        Me.SngMak.Cursor = System.Windows.Forms.Cursors.Default
        Me.SngMak.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SngMak.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SngMak.Location = New System.Drawing.Point(53, 81)
        Me.SngMak.Name = "SngMak"
        Me.SngMak.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SngMak.Size = New System.Drawing.Size(83, 24)
        Me.SngMak.TabIndex = 2
        Me.SngMak.Text = "Create Link"
        Me.SngMak.UseVisualStyleBackColor = True
        '
        'SngCol
        '
        Me.SngCol.AutoSize = True
        Me.SngCol.BackColor = System.Drawing.SystemColors.Control
        Me.SngCol.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SngCol.Cursor = System.Windows.Forms.Cursors.Default
        Me.SngCol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SngCol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SngCol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SngCol.Location = New System.Drawing.Point(121, 0)
        Me.SngCol.Name = "SngCol"
        Me.SngCol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SngCol.Size = New System.Drawing.Size(34, 15)
        Me.SngCol.TabIndex = 7
        Me.SngCol.Text = "."
        Me.SngCol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SngLb2
        '
        Me.SngLb2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SngLb2.AutoSize = True
        Me.SngLb2.BackColor = System.Drawing.SystemColors.Control
        Me.SngLb2.Cursor = System.Windows.Forms.Cursors.Default
        Me.SngLb2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SngLb2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SngLb2.Location = New System.Drawing.Point(93, 1)
        Me.SngLb2.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.SngLb2.Name = "SngLb2"
        Me.SngLb2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SngLb2.Size = New System.Drawing.Size(25, 13)
        Me.SngLb2.TabIndex = 6
        Me.SngLb2.Text = "Col:"
        Me.SngLb2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SngNew
        '
        Me.SngNew.AutoSize = True
        Me.SngLyo.SetColumnSpan(Me.SngNew, 3)
        Me.SngNew.Location = New System.Drawing.Point(53, 38)
        Me.SngNew.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SngNew.Name = "SngNew"
        Me.SngNew.Size = New System.Drawing.Size(81, 17)
        Me.SngNew.TabIndex = 4
        Me.SngNew.TabStop = True
        Me.SngNew.Text = "Create New"
        Me.SngNew.UseVisualStyleBackColor = True
        '
        'SngRow
        '
        Me.SngRow.AutoSize = True
        Me.SngRow.BackColor = System.Drawing.SystemColors.Control
        Me.SngRow.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SngRow.Cursor = System.Windows.Forms.Cursors.Default
        Me.SngRow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SngRow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SngRow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SngRow.Location = New System.Drawing.Point(53, 0)
        Me.SngRow.Name = "SngRow"
        Me.SngRow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SngRow.Size = New System.Drawing.Size(34, 15)
        Me.SngRow.TabIndex = 5
        Me.SngRow.Text = "."
        Me.SngRow.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SngLb1
        '
        Me.SngLb1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SngLb1.AutoSize = True
        Me.SngLb1.BackColor = System.Drawing.SystemColors.Control
        Me.SngLb1.Cursor = System.Windows.Forms.Cursors.Default
        Me.SngLb1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SngLb1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SngLb1.Location = New System.Drawing.Point(18, 1)
        Me.SngLb1.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.SngLb1.Name = "SngLb1"
        Me.SngLb1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SngLb1.Size = New System.Drawing.Size(32, 13)
        Me.SngLb1.TabIndex = 4
        Me.SngLb1.Text = "Row:"
        Me.SngLb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SngLb3
        '
        Me.SngLb3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SngLb3.AutoSize = True
        Me.SngLb3.BackColor = System.Drawing.SystemColors.Control
        Me.SngLb3.Cursor = System.Windows.Forms.Cursors.Default
        Me.SngLb3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SngLb3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SngLb3.Location = New System.Drawing.Point(19, 20)
        Me.SngLb3.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.SngLb3.Name = "SngLb3"
        Me.SngLb3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SngLb3.Size = New System.Drawing.Size(31, 13)
        Me.SngLb3.TabIndex = 8
        Me.SngLb3.Text = "Text:"
        Me.SngLb3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SngTxt
        '
        Me.SngTxt.AutoSize = True
        Me.SngTxt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SngLyo.SetColumnSpan(Me.SngTxt, 4)
        Me.SngTxt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SngTxt.Location = New System.Drawing.Point(53, 18)
        Me.SngTxt.Margin = New System.Windows.Forms.Padding(3)
        Me.SngTxt.Name = "SngTxt"
        Me.SngTxt.Size = New System.Drawing.Size(102, 15)
        Me.SngTxt.TabIndex = 9
        Me.SngTxt.Text = "..."
        '
        'SngExi
        '
        Me.SngExi.AutoSize = True
        Me.SngLyo.SetColumnSpan(Me.SngExi, 3)
        Me.SngExi.Location = New System.Drawing.Point(53, 59)
        Me.SngExi.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SngExi.Name = "SngExi"
        Me.SngExi.Size = New System.Drawing.Size(83, 17)
        Me.SngExi.TabIndex = 5
        Me.SngExi.TabStop = True
        Me.SngExi.Text = "Use Existing"
        Me.SngExi.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(15, 41)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Anno:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SecAnnoLinkMake
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = False
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(359, 284)
        Me.Controls.Add(Me.FrmLyo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(360, 200)
        Me.Name = "SecAnnoLinkMake"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "XL2CAD Create Annotation Link"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.SprFrm.ResumeLayout(False)
        Me.SprFrm.PerformLayout()
        Me.SprLyo.ResumeLayout(False)
        Me.SprLyo.PerformLayout()
        Me.TabLyo.ResumeLayout(False)
        Me.TabLyo.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.MulFrm.ResumeLayout(False)
        Me.MulFrm.PerformLayout()
        Me.MulLyo.ResumeLayout(False)
        Me.MulLyo.PerformLayout()
        Me.SngFrm.ResumeLayout(False)
        Me.SngFrm.PerformLayout()
        Me.SngLyo.ResumeLayout(False)
        Me.SngLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents MulCol As System.Windows.Forms.Label
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents SprFrm As System.Windows.Forms.GroupBox
    Friend WithEvents SprLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents XlsSht As System.Windows.Forms.Label
    Public WithEvents XlsFil As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents SngFrm As System.Windows.Forms.GroupBox
    Friend WithEvents SngLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents SngMak As System.Windows.Forms.Button
    Public WithEvents SngCol As System.Windows.Forms.Label
    Public WithEvents SngLb2 As System.Windows.Forms.Label
    Friend WithEvents SngNew As System.Windows.Forms.RadioButton
    Public WithEvents SngRow As System.Windows.Forms.Label
    Public WithEvents SngLb1 As System.Windows.Forms.Label
    Public WithEvents SngLb3 As System.Windows.Forms.Label
    Friend WithEvents SngTxt As System.Windows.Forms.Label
    Friend WithEvents SngExi As System.Windows.Forms.RadioButton
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MulFrm As System.Windows.Forms.GroupBox
    Friend WithEvents MulLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents MulRow As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents MulSel As System.Windows.Forms.Button
    Public WithEvents MulMak As System.Windows.Forms.Button
    Public WithEvents MulCnt As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MulRul As System.Windows.Forms.ComboBox
    Friend WithEvents TabLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents MulBtn As System.Windows.Forms.CheckBox
    Friend WithEvents SngBtn As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
