<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SecBlokCount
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
        Me.OrdFrm = New System.Windows.Forms.GroupBox()
        Me.OrdLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.MovDwn = New System.Windows.Forms.Button()
        Me.OrdSrt = New System.Windows.Forms.Button()
        Me.MovUpp = New System.Windows.Forms.Button()
        Me.BlkFrm = New System.Windows.Forms.GroupBox()
        Me.BlkLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BlkLst = New System.Windows.Forms.ListBox()
        Me.SelNon = New System.Windows.Forms.Button()
        Me.SelAll = New System.Windows.Forms.Button()
        Me.InsFrm = New System.Windows.Forms.GroupBox()
        Me.InsLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ObjRes = New System.Windows.Forms.Label()
        Me.ObjSel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.InfFrm = New System.Windows.Forms.GroupBox()
        Me.CntLbl = New System.Windows.Forms.Label()
        Me.ExpFrm = New System.Windows.Forms.GroupBox()
        Me.ExpLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.CntNam = New System.Windows.Forms.RadioButton()
        Me.NamCnt = New System.Windows.Forms.RadioButton()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OrdFrm.SuspendLayout()
        Me.OrdLyo.SuspendLayout()
        Me.BlkFrm.SuspendLayout()
        Me.BlkLyo.SuspendLayout()
        Me.InsFrm.SuspendLayout()
        Me.InsLyo.SuspendLayout()
        Me.InfFrm.SuspendLayout()
        Me.ExpFrm.SuspendLayout()
        Me.ExpLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'OrdFrm
        '
        Me.OrdFrm.AutoSize = False
        Me.OrdFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OrdFrm.BackColor = System.Drawing.SystemColors.Control
        Me.OrdFrm.Controls.Add(Me.OrdLyo)
        Me.OrdFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OrdFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.OrdFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OrdFrm.Location = New System.Drawing.Point(230, 57)
        Me.OrdFrm.Name = "OrdFrm"
        Me.OrdFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OrdFrm.Size = New System.Drawing.Size(99, 94)
        Me.OrdFrm.TabIndex = 2
        Me.OrdFrm.TabStop = False
        Me.OrdFrm.Text = "Order"
        '
        'OrdLyo
        '
        Me.OrdLyo.AutoSize = True
        Me.OrdLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OrdLyo.ColumnCount = 1
        Me.OrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OrdLyo.Controls.Add(Me.MovDwn, 0, 2)
        Me.OrdLyo.Controls.Add(Me.OrdSrt, 0, 0)
        Me.OrdLyo.Controls.Add(Me.MovUpp, 0, 1)
        Me.OrdLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OrdLyo.Location = New System.Drawing.Point(3, 16)
        Me.OrdLyo.Name = "OrdLyo"
        Me.OrdLyo.RowCount = 3
        Me.OrdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OrdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OrdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OrdLyo.Size = New System.Drawing.Size(93, 75)
        Me.OrdLyo.TabIndex = 16
        '
        'MovDwn
        '
        Me.MovDwn.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MovDwn.AutoSize = True
        Me.MovDwn.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MovDwn.BackColor = System.Drawing.SystemColors.Control
        Me.MovDwn.Cursor = System.Windows.Forms.Cursors.Default
        Me.MovDwn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MovDwn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MovDwn.Location = New System.Drawing.Point(3, 51)
        Me.MovDwn.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.MovDwn.Name = "MovDwn"
        Me.MovDwn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MovDwn.Size = New System.Drawing.Size(87, 23)
        Me.MovDwn.TabIndex = 3
        Me.MovDwn.Text = "Move Down"
        Me.MovDwn.UseVisualStyleBackColor = True
        '
        'OrdSrt
        '
        Me.OrdSrt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OrdSrt.AutoSize = True
        Me.OrdSrt.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OrdSrt.BackColor = System.Drawing.SystemColors.Control
        Me.OrdSrt.Cursor = System.Windows.Forms.Cursors.Default
        Me.OrdSrt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.OrdSrt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OrdSrt.Location = New System.Drawing.Point(3, 1)
        Me.OrdSrt.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.OrdSrt.Name = "OrdSrt"
        Me.OrdSrt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OrdSrt.Size = New System.Drawing.Size(87, 23)
        Me.OrdSrt.TabIndex = 0
        Me.OrdSrt.Text = "Sort"
        Me.OrdSrt.UseVisualStyleBackColor = True
        '
        'MovUpp
        '
        Me.MovUpp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MovUpp.AutoSize = True
        Me.MovUpp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MovUpp.BackColor = System.Drawing.SystemColors.Control
        Me.MovUpp.Cursor = System.Windows.Forms.Cursors.Default
        Me.MovUpp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MovUpp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MovUpp.Location = New System.Drawing.Point(3, 26)
        Me.MovUpp.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.MovUpp.Name = "MovUpp"
        Me.MovUpp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MovUpp.Size = New System.Drawing.Size(87, 23)
        Me.MovUpp.TabIndex = 2
        Me.MovUpp.Text = "Move Up"
        Me.MovUpp.UseVisualStyleBackColor = True
        '
        'BlkFrm
        '
        Me.BlkFrm.AutoSize = True
        Me.BlkFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BlkFrm.BackColor = System.Drawing.SystemColors.Control
        Me.BlkFrm.Controls.Add(Me.BlkLyo)
        Me.BlkFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.BlkFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BlkFrm.Location = New System.Drawing.Point(3, 57)
        Me.BlkFrm.Name = "BlkFrm"
        Me.BlkFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrmLyo.SetRowSpan(Me.BlkFrm, 3)
        Me.BlkFrm.Size = New System.Drawing.Size(221, 274)
        Me.BlkFrm.TabIndex = 1
        Me.BlkFrm.TabStop = False
        Me.BlkFrm.Text = "Blocks Found"
        '
        'BlkLyo
        '
        Me.BlkLyo.AutoSize = True
        Me.BlkLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BlkLyo.ColumnCount = 2
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BlkLyo.Controls.Add(Me.SelNon, 1, 1)
        Me.BlkLyo.Controls.Add(Me.BlkLst, 0, 0)
        Me.BlkLyo.Controls.Add(Me.SelAll, 0, 1)
        Me.BlkLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkLyo.Location = New System.Drawing.Point(3, 16)
        Me.BlkLyo.Name = "BlkLyo"
        Me.BlkLyo.RowCount = 2
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BlkLyo.Size = New System.Drawing.Size(215, 255)
        Me.BlkLyo.TabIndex = 17
        '
        'BlkLst
        '
        Me.BlkLst.BackColor = System.Drawing.SystemColors.Window
        Me.BlkLyo.SetColumnSpan(Me.BlkLst, 2)
        Me.BlkLst.Cursor = System.Windows.Forms.Cursors.Default
        Me.BlkLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.BlkLst.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BlkLst.Location = New System.Drawing.Point(3, 3)
        Me.BlkLst.Name = "BlkLst"
        Me.BlkLst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BlkLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.BlkLst.Size = New System.Drawing.Size(209, 220)
        Me.BlkLst.TabIndex = 0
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
        Me.SelNon.Location = New System.Drawing.Point(107, 229)
        Me.SelNon.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.SelNon.Name = "SelNon"
        Me.SelNon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SelNon.Size = New System.Drawing.Size(105, 23)
        Me.SelNon.TabIndex = 7
        Me.SelNon.Text = "Clear All"
        Me.SelNon.UseVisualStyleBackColor = True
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
        Me.SelAll.Location = New System.Drawing.Point(3, 229)
        Me.SelAll.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.SelAll.Name = "SelAll"
        Me.SelAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SelAll.Size = New System.Drawing.Size(104, 23)
        Me.SelAll.TabIndex = 6
        Me.SelAll.Text = "Select All"
        Me.SelAll.UseVisualStyleBackColor = True
        '
        'InsFrm
        '
        Me.InsFrm.AutoSize = False
        Me.InsFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.InsFrm.BackColor = System.Drawing.SystemColors.Control
        Me.FrmLyo.SetColumnSpan(Me.InsFrm, 2)
        Me.InsFrm.Controls.Add(Me.InsLyo)
        Me.InsFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InsFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.InsFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.InsFrm.Location = New System.Drawing.Point(3, 3)
        Me.InsFrm.Name = "InsFrm"
        Me.InsFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InsFrm.Size = New System.Drawing.Size(326, 48)
        Me.InsFrm.TabIndex = 0
        Me.InsFrm.TabStop = False
        Me.InsFrm.Text = "Insert Objects"
        '
        'InsLyo
        '
        Me.InsLyo.AutoSize = True
        Me.InsLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.InsLyo.ColumnCount = 2
        Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.InsLyo.Controls.Add(Me.ObjRes, 1, 0)
        Me.InsLyo.Controls.Add(Me.ObjSel, 0, 0)
        Me.InsLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InsLyo.Location = New System.Drawing.Point(3, 16)
        Me.InsLyo.Name = "InsLyo"
        Me.InsLyo.RowCount = 1
        Me.InsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.InsLyo.Size = New System.Drawing.Size(320, 29)
        Me.InsLyo.TabIndex = 18
        '
        'ObjRes
        '
        Me.ObjRes.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ObjRes.AutoSize = True
        Me.ObjRes.BackColor = System.Drawing.SystemColors.Control
        Me.ObjRes.Cursor = System.Windows.Forms.Cursors.Default
        Me.ObjRes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ObjRes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjRes.Location = New System.Drawing.Point(65, 8)
        Me.ObjRes.Name = "ObjRes"
        Me.ObjRes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjRes.Size = New System.Drawing.Size(252, 13)
        Me.ObjRes.TabIndex = 1
        Me.ObjRes.Text = ":"
        '
        'ObjSel
        '
        Me.ObjSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ObjSel.AutoSize = True
        Me.ObjSel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ObjSel.BackColor = System.Drawing.SystemColors.Control
        Me.ObjSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ObjSel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ObjSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjSel.Location = New System.Drawing.Point(3, 3)
        Me.ObjSel.Name = "ObjSel"
        Me.ObjSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjSel.Size = New System.Drawing.Size(56, 23)
        Me.ObjSel.TabIndex = 0
        Me.ObjSel.Text = "< Select"
        Me.ObjSel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.AutoSize = True
        Me.ShoHlp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShoHlp.DialogResult = System.Windows.Forms.DialogResult.None
        Me.ShoHlp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShoHlp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShoHlp.Location = New System.Drawing.Point(117, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(51, 23)
        Me.ShoHlp.TabIndex = 6
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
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
        Me.Cancel.TabIndex = 5
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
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
        Me.Accept.TabIndex = 4
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'InfFrm
        '
        Me.InfFrm.AutoSize = True
        Me.InfFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.InfFrm.BackColor = System.Drawing.SystemColors.Control
        Me.InfFrm.Controls.Add(Me.CntLbl)
        Me.InfFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InfFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.InfFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.InfFrm.Location = New System.Drawing.Point(230, 226)
        Me.InfFrm.Name = "InfFrm"
        Me.InfFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InfFrm.Size = New System.Drawing.Size(99, 105)
        Me.InfFrm.TabIndex = 14
        Me.InfFrm.TabStop = False
        Me.InfFrm.Text = "Information"
        '
        'CntLbl
        '
        Me.CntLbl.AutoSize = True
        Me.CntLbl.BackColor = System.Drawing.SystemColors.Control
        Me.CntLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.CntLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CntLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.CntLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CntLbl.Location = New System.Drawing.Point(3, 16)
        Me.CntLbl.Name = "CntLbl"
        Me.CntLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CntLbl.Size = New System.Drawing.Size(0, 13)
        Me.CntLbl.TabIndex = 0
        '
        'ExpFrm
        '
        Me.ExpFrm.AutoSize = False
        Me.ExpFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ExpFrm.BackColor = System.Drawing.SystemColors.Control
        Me.ExpFrm.Controls.Add(Me.ExpLyo)
        Me.ExpFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExpFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ExpFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExpFrm.Location = New System.Drawing.Point(230, 157)
        Me.ExpFrm.Name = "ExpFrm"
        Me.ExpFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExpFrm.Size = New System.Drawing.Size(99, 63)
        Me.ExpFrm.TabIndex = 3
        Me.ExpFrm.TabStop = False
        Me.ExpFrm.Text = "Export Order"
        '
        'ExpLyo
        '
        Me.ExpLyo.AutoSize = True
        Me.ExpLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ExpLyo.ColumnCount = 1
        Me.ExpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ExpLyo.Controls.Add(Me.CntNam, 0, 1)
        Me.ExpLyo.Controls.Add(Me.NamCnt, 0, 0)
        Me.ExpLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExpLyo.Location = New System.Drawing.Point(3, 16)
        Me.ExpLyo.Name = "ExpLyo"
        Me.ExpLyo.RowCount = 2
        Me.ExpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ExpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ExpLyo.Size = New System.Drawing.Size(93, 44)
        Me.ExpLyo.TabIndex = 20
        '
        'CntNam
        '
        Me.CntNam.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CntNam.AutoSize = True
        Me.CntNam.Location = New System.Drawing.Point(3, 24)
        Me.CntNam.Margin = New System.Windows.Forms.Padding(3, 2, 3, 3)
        Me.CntNam.Name = "CntNam"
        Me.CntNam.Size = New System.Drawing.Size(87, 17)
        Me.CntNam.TabIndex = 16
        Me.CntNam.Text = "Count, Name"
        Me.CntNam.UseVisualStyleBackColor = True
        '
        'NamCnt
        '
        Me.NamCnt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.NamCnt.AutoSize = True
        Me.NamCnt.Checked = True
        Me.NamCnt.Location = New System.Drawing.Point(3, 3)
        Me.NamCnt.Margin = New System.Windows.Forms.Padding(3, 3, 3, 2)
        Me.NamCnt.Name = "NamCnt"
        Me.NamCnt.Size = New System.Drawing.Size(87, 17)
        Me.NamCnt.TabIndex = 15
        Me.NamCnt.TabStop = True
        Me.NamCnt.Text = "Name, Count"
        Me.NamCnt.UseVisualStyleBackColor = True
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(80, 337)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(171, 29)
        Me.BtnLyo.TabIndex = 15
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 4)
        Me.FrmLyo.Controls.Add(Me.OrdFrm, 1, 1)
        Me.FrmLyo.Controls.Add(Me.InsFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BlkFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.ExpFrm, 1, 2)
        Me.FrmLyo.Controls.Add(Me.InfFrm, 1, 3)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 5
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(332, 369)
        Me.FrmLyo.TabIndex = 19
        '
        'SecBlokCount
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(332, 369)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(340, 400)
        Me.Name = "SecBlokCount"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "XL2CAD Block Count Export"
        Me.OrdFrm.ResumeLayout(False)
        Me.OrdFrm.PerformLayout()
        Me.OrdLyo.ResumeLayout(False)
        Me.OrdLyo.PerformLayout()
        Me.BlkFrm.ResumeLayout(False)
        Me.BlkFrm.PerformLayout()
        Me.BlkLyo.ResumeLayout(False)
        Me.BlkLyo.PerformLayout()
        Me.InsFrm.ResumeLayout(False)
        Me.InsFrm.PerformLayout()
        Me.InsLyo.ResumeLayout(False)
        Me.InsLyo.PerformLayout()
        Me.InfFrm.ResumeLayout(False)
        Me.InfFrm.PerformLayout()
        Me.ExpFrm.ResumeLayout(False)
        Me.ExpFrm.PerformLayout()
        Me.ExpLyo.ResumeLayout(False)
        Me.ExpLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents OrdFrm As System.Windows.Forms.GroupBox
    Public WithEvents MovDwn As System.Windows.Forms.Button
    Public WithEvents MovUpp As System.Windows.Forms.Button
    Public WithEvents OrdSrt As System.Windows.Forms.Button
    Public WithEvents BlkFrm As System.Windows.Forms.GroupBox
    Public WithEvents BlkLst As System.Windows.Forms.ListBox
    Public WithEvents InsFrm As System.Windows.Forms.GroupBox
    Public WithEvents ObjSel As System.Windows.Forms.Button
    Public WithEvents ObjRes As System.Windows.Forms.Label
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents InfFrm As System.Windows.Forms.GroupBox
    Public WithEvents CntLbl As System.Windows.Forms.Label
    Public WithEvents ExpFrm As System.Windows.Forms.GroupBox
    Friend WithEvents CntNam As System.Windows.Forms.RadioButton
    Friend WithEvents NamCnt As System.Windows.Forms.RadioButton
    Public WithEvents SelNon As System.Windows.Forms.Button
    Public WithEvents SelAll As System.Windows.Forms.Button
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OrdLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BlkLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents InsLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ExpLyo As System.Windows.Forms.TableLayoutPanel
End Class
