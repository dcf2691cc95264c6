<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PriManager
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    'NOTE: The following procedure is required by the Windows Form Designer.
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PriManager))
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.LnkFrm = New System.Windows.Forms.GroupBox()
        Me.LnkLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TopBar = New System.Windows.Forms.ToolStrip()
        Me.TopTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TooOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TopThr = New System.Windows.Forms.ToolStripSeparator()
        Me.ActLbl = New System.Windows.Forms.ToolStripLabel()
        Me.ActLst = New System.Windows.Forms.ToolStripComboBox()
        Me.LabOne = New System.Windows.Forms.ToolStripLabel()
        Me.ValOne = New System.Windows.Forms.ToolStripTextBox()
        Me.LabTwo = New System.Windows.Forms.ToolStripLabel()
        Me.ValTwo = New System.Windows.Forms.ToolStripTextBox()
        Me.WrkGrd = New System.Windows.Forms.DataGridView()
        Me.InsNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LnkNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FilLnk = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LnkOpt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StyNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SclFac = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OrgDat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ImgLst = New System.Windows.Forms.ImageList(Me.components)
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.OptAll = New System.Windows.Forms.ToolStripButton()
        Me.OptNon = New System.Windows.Forms.ToolStripButton()
        Me.OptInf = New System.Windows.Forms.ToolStripButton()
        Me.OptDel = New System.Windows.Forms.ToolStripButton()
        Me.OptUnd = New System.Windows.Forms.ToolStripButton()
        Me.OptRun = New System.Windows.Forms.ToolStripButton()
        Me.OptZom = New System.Windows.Forms.ToolStripButton()
        Me.TbrBro = New System.Windows.Forms.ToolStripButton()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.SelDia = New System.Windows.Forms.ToolStripButton()
        Me.RelPth = New System.Windows.Forms.ToolStripButton()
        Me.CmdBeg = New System.Windows.Forms.ToolStripButton()
        Me.LnkFrm.SuspendLayout()
        Me.LnkLyo.SuspendLayout()
        Me.TopBar.SuspendLayout()
        CType(Me.WrkGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShoHlp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShoHlp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShoHlp.Location = New System.Drawing.Point(136, 0)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(70, 29)
        Me.ShoHlp.TabIndex = 3
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'LnkFrm
        '
        Me.LnkFrm.Controls.Add(Me.LnkLyo)
        Me.LnkFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LnkFrm.Location = New System.Drawing.Point(3, 3)
        Me.LnkFrm.Name = "LnkFrm"
        Me.LnkFrm.Padding = New System.Windows.Forms.Padding(9, 6, 9, 9)
        Me.LnkFrm.Size = New System.Drawing.Size(780, 519)
        Me.LnkFrm.TabIndex = 0
        Me.LnkFrm.TabStop = False
        Me.LnkFrm.Text = "Drawing Links"
        '
        'LnkLyo
        '
        Me.LnkLyo.ColumnCount = 1
        Me.LnkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LnkLyo.Controls.Add(Me.TopBar, 0, 0)
        Me.LnkLyo.Controls.Add(Me.WrkGrd, 0, 1)
        Me.LnkLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LnkLyo.Location = New System.Drawing.Point(9, 19)
        Me.LnkLyo.Name = "LnkLyo"
        Me.LnkLyo.RowCount = 2
        Me.LnkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LnkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LnkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.LnkLyo.Size = New System.Drawing.Size(762, 491)
        Me.LnkLyo.TabIndex = 3
        '
        'TopBar
        '
        Me.TopBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptAll, Me.OptNon, Me.TopTwo, Me.OptInf, Me.OptDel, Me.OptUnd, Me.OptRun, Me.OptZom, Me.TooOne, Me.TbrBro, Me.TbrTbl, Me.TbrExl, Me.TbrWrd, Me.TopThr, Me.ActLbl, Me.ActLst, Me.LabOne, Me.ValOne, Me.SelDia, Me.RelPth, Me.LabTwo, Me.ValTwo, Me.CmdBeg})
        Me.TopBar.Location = New System.Drawing.Point(3, 0)
        Me.TopBar.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TopBar.Name = "TopBar"
        Me.TopBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TopBar.Size = New System.Drawing.Size(759, 25)
        Me.TopBar.TabIndex = 32
        '
        'TopTwo
        '
        Me.TopTwo.Name = "TopTwo"
        Me.TopTwo.Size = New System.Drawing.Size(6, 25)
        '
        'TooOne
        '
        Me.TooOne.Name = "TooOne"
        Me.TooOne.Size = New System.Drawing.Size(6, 25)
        '
        'TopThr
        '
        Me.TopThr.Name = "TopThr"
        Me.TopThr.Size = New System.Drawing.Size(6, 25)
        '
        'ActLbl
        '
        Me.ActLbl.Name = "ActLbl"
        Me.ActLbl.Size = New System.Drawing.Size(45, 22)
        Me.ActLbl.Text = "Action:"
        '
        'ActLst
        '
        Me.ActLst.AutoSize = False
        Me.ActLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ActLst.Items.AddRange(New Object() {"Change Spreadsheet", "Change Extension", "Change Scale", "Change Style", "-------------------", "Lock Instance", "Unlock Instance"})
        Me.ActLst.Name = "ActLst"
        Me.ActLst.Size = New System.Drawing.Size(129, 23)
        '
        'LabOne
        '
        Me.LabOne.Name = "LabOne"
        Me.LabOne.Size = New System.Drawing.Size(38, 22)
        Me.LabOne.Text = "Value:"
        '
        'ValOne
        '
        Me.ValOne.Name = "ValOne"
        Me.ValOne.Size = New System.Drawing.Size(66, 25)
        '
        'LabTwo
        '
        Me.LabTwo.Name = "LabTwo"
        Me.LabTwo.Size = New System.Drawing.Size(38, 22)
        Me.LabTwo.Text = "Value:"
        '
        'ValTwo
        '
        Me.ValTwo.Name = "ValTwo"
        Me.ValTwo.Size = New System.Drawing.Size(66, 25)
        '
        'WrkGrd
        '
        Me.WrkGrd.AllowUserToAddRows = False
        Me.WrkGrd.AllowUserToDeleteRows = False
        Me.WrkGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.WrkGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.WrkGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.WrkGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.InsNam, Me.LnkNam, Me.FilLnk, Me.LnkOpt, Me.StyNam, Me.SclFac, Me.OrgDat})
        Me.WrkGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WrkGrd.Location = New System.Drawing.Point(3, 28)
        Me.WrkGrd.Name = "WrkGrd"
        Me.WrkGrd.RowHeadersWidth = 26
        Me.WrkGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.WrkGrd.Size = New System.Drawing.Size(756, 460)
        Me.WrkGrd.TabIndex = 6
        '
        'InsNam
        '
        Me.InsNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.InsNam.HeaderText = "InsertName"
        Me.InsNam.Name = "InsNam"
        Me.InsNam.ReadOnly = True
        Me.InsNam.Width = 86
        '
        'LnkNam
        '
        Me.LnkNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.LnkNam.HeaderText = "RangeName"
        Me.LnkNam.Name = "LnkNam"
        Me.LnkNam.Width = 92
        '
        'FilLnk
        '
        Me.FilLnk.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FilLnk.DefaultCellStyle = DataGridViewCellStyle4
        Me.FilLnk.HeaderText = "StoredFile"
        Me.FilLnk.Name = "FilLnk"
        '
        'LnkOpt
        '
        Me.LnkOpt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.LnkOpt.HeaderText = "Lock"
        Me.LnkOpt.Name = "LnkOpt"
        Me.LnkOpt.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LnkOpt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LnkOpt.Width = 37
        '
        'StyNam
        '
        Me.StyNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.StyNam.HeaderText = "StyleName"
        Me.StyNam.Name = "StyNam"
        Me.StyNam.Width = 83
        '
        'SclFac
        '
        Me.SclFac.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.SclFac.HeaderText = "SclFac"
        Me.SclFac.Name = "SclFac"
        Me.SclFac.Width = 65
        '
        'OrgDat
        '
        Me.OrgDat.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.OrgDat.HeaderText = "UpdateDate"
        Me.OrgDat.Name = "OrgDat"
        Me.OrgDat.ReadOnly = True
        Me.OrgDat.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.OrgDat.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.OrgDat.Width = 71
        '
        'ImgLst
        '
        Me.ImgLst.ImageStream = CType(resources.GetObject("ImgLst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLst.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgLst.Images.SetKeyName(0, "!acad.png")
        Me.ImgLst.Images.SetKeyName(1, "!excel1.png")
        Me.ImgLst.Images.SetKeyName(2, "!excel2.png")
        Me.ImgLst.Images.SetKeyName(3, "!word1.png")
        Me.ImgLst.Images.SetKeyName(4, "!word2.png")
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.LnkFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(786, 560)
        Me.FrmLyo.TabIndex = 5
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Cancel, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(290, 528)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(206, 29)
        Me.BtnLyo.TabIndex = 6
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(68, 0)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(68, 29)
        Me.Cancel.TabIndex = 5
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Accept
        '
        Me.Accept.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.Cursor = System.Windows.Forms.Cursors.Default
        Me.Accept.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Accept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Accept.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Accept.Location = New System.Drawing.Point(0, 0)
        Me.Accept.Margin = New System.Windows.Forms.Padding(0)
        Me.Accept.Name = "Accept"
        Me.Accept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Accept.Size = New System.Drawing.Size(68, 29)
        Me.Accept.TabIndex = 4
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'OptAll
        '
        Me.OptAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OptAll.Image = My.Resources.Resources.CHECK1_DK
        Me.OptAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.OptAll.Name = "OptAll"
        Me.OptAll.Size = New System.Drawing.Size(23, 22)
        Me.OptAll.Tag = "CHECK1"
        Me.OptAll.Text = "Select All Rows"
        '
        'OptNon
        '
        Me.OptNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OptNon.Image = My.Resources.Resources.CHECK0_DK
        Me.OptNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.OptNon.Name = "OptNon"
        Me.OptNon.Size = New System.Drawing.Size(23, 22)
        Me.OptNon.Tag = "CHECK0"
        Me.OptNon.Text = "Clear All Rows"
        '
        'OptInf
        '
        Me.OptInf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OptInf.Image = My.Resources.Resources.INFO_DK
        Me.OptInf.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.OptInf.Name = "OptInf"
        Me.OptInf.Size = New System.Drawing.Size(23, 22)
        Me.OptInf.Tag = "INFO"
        Me.OptInf.Text = "Block Information"
        '
        'OptDel
        '
        Me.OptDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OptDel.Image = My.Resources.Resources.DELETE_DK
        Me.OptDel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.OptDel.Name = "OptDel"
        Me.OptDel.Size = New System.Drawing.Size(23, 22)
        Me.OptDel.Tag = "DELETE"
        Me.OptDel.Text = "Delete Selected"
        '
        'OptUnd
        '
        Me.OptUnd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OptUnd.Image = My.Resources.Resources.ARROWLT_DK
        Me.OptUnd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.OptUnd.Name = "OptUnd"
        Me.OptUnd.Size = New System.Drawing.Size(23, 22)
        Me.OptUnd.Tag = "ARROWLT"
        Me.OptUnd.Text = "Undelete All"
        '
        'OptRun
        '
        Me.OptRun.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OptRun.Image = My.Resources.Resources.GRID_DK
        Me.OptRun.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.OptRun.Name = "OptRun"
        Me.OptRun.Size = New System.Drawing.Size(23, 22)
        Me.OptRun.Tag = "GRID"
        Me.OptRun.Text = "Launch Selected"
        '
        'OptZom
        '
        Me.OptZom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OptZom.Image = My.Resources.Resources.ZOOMOBJ_DK
        Me.OptZom.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.OptZom.Name = "OptZom"
        Me.OptZom.Size = New System.Drawing.Size(23, 22)
        Me.OptZom.Tag = "ZOOMOBJ"
        Me.OptZom.Text = "Zoom To Selected"
        '
        'TbrBro
        '
        Me.TbrBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrBro.Image = My.Resources.Resources.PRINT_DK
        Me.TbrBro.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrBro.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrBro.Name = "TbrBro"
        Me.TbrBro.Size = New System.Drawing.Size(23, 22)
        Me.TbrBro.Tag = "PRINT"
        Me.TbrBro.Text = "Print"
        '
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = My.Resources.Resources.CAD_DK
        Me.TbrTbl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(23, 22)
        Me.TbrTbl.Tag = "CAD"
        Me.TbrTbl.Text = "Send to CAD"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = My.Resources.Resources.EXCEL_DK
        Me.TbrExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 22)
        Me.TbrExl.Tag = "EXCEL"
        Me.TbrExl.Text = "Send to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = My.Resources.Resources.WORD_DK
        Me.TbrWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 22)
        Me.TbrWrd.Tag = "WORD"
        Me.TbrWrd.Text = "Send to Word"
        '
        'SelDia
        '
        Me.SelDia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SelDia.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelDia.Image = My.Resources.Resources.OPEN_DK
        Me.SelDia.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SelDia.Name = "SelDia"
        Me.SelDia.Size = New System.Drawing.Size(23, 22)
        Me.SelDia.Tag = "OPEN"
        Me.SelDia.Text = "..."
        '
        'RelPth
        '
        Me.RelPth.CheckOnClick = True
        Me.RelPth.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.RelPth.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RelPth.Image = CType(resources.GetObject("RelPth.Image"), System.Drawing.Image)
        Me.RelPth.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.RelPth.Name = "RelPth"
        Me.RelPth.Size = New System.Drawing.Size(23, 22)
        Me.RelPth.Text = "R"
        Me.RelPth.ToolTipText = "Use Relative Path"
        '
        'CmdBeg
        '
        Me.CmdBeg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CmdBeg.Image = My.Resources.Resources.APPLY_DK
        Me.CmdBeg.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CmdBeg.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CmdBeg.Name = "CmdBeg"
        Me.CmdBeg.Size = New System.Drawing.Size(23, 22)
        Me.CmdBeg.Tag = "APPLY"
        Me.CmdBeg.Text = "Process Command"
        '
        'PriManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Controls.Add(Me.FrmLyo)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 250)
        Me.Name = "PriManager"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Linked Reference Manager"
        Me.LnkFrm.ResumeLayout(False)
        Me.LnkLyo.ResumeLayout(False)
        Me.LnkLyo.PerformLayout()
        Me.TopBar.ResumeLayout(False)
        Me.TopBar.PerformLayout()
        CType(Me.WrkGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrmLyo.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents ShoHlp As Button
    Friend WithEvents LnkFrm As GroupBox
    Friend WithEvents ImgLst As ImageList
    Friend WithEvents LnkLyo As TableLayoutPanel
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents BtnLyo As TableLayoutPanel
    Friend WithEvents WrkGrd As DataGridView
    Friend WithEvents TopBar As ToolStrip
    Friend WithEvents ActLbl As ToolStripLabel
    Friend WithEvents ActLst As ToolStripComboBox
    Friend WithEvents LabOne As ToolStripLabel
    Friend WithEvents ValOne As ToolStripTextBox
    Friend WithEvents LabTwo As ToolStripLabel
    Friend WithEvents ValTwo As ToolStripTextBox
    Friend WithEvents CmdBeg As ToolStripButton
    Friend WithEvents TooOne As ToolStripSeparator
    Friend WithEvents OptZom As ToolStripButton
    Friend WithEvents OptDel As ToolStripButton
    Friend WithEvents OptRun As ToolStripButton
    Public WithEvents Accept As Button
    Friend WithEvents OptInf As ToolStripButton
    Friend WithEvents OptAll As ToolStripButton
    Friend WithEvents OptNon As ToolStripButton
    Friend WithEvents TopTwo As ToolStripSeparator
    Friend WithEvents TbrBro As ToolStripButton
    Friend WithEvents TbrTbl As ToolStripButton
    Friend WithEvents TbrExl As ToolStripButton
    Friend WithEvents TbrWrd As ToolStripButton
    Friend WithEvents TopThr As ToolStripSeparator
    Friend WithEvents SelDia As ToolStripButton
    Friend WithEvents RelPth As ToolStripButton
    Friend WithEvents OptUnd As ToolStripButton
    Public WithEvents Cancel As Button
    Friend WithEvents InsNam As DataGridViewTextBoxColumn
    Friend WithEvents LnkNam As DataGridViewTextBoxColumn
    Friend WithEvents FilLnk As DataGridViewTextBoxColumn
    Friend WithEvents LnkOpt As DataGridViewTextBoxColumn
    Friend WithEvents StyNam As DataGridViewTextBoxColumn
    Friend WithEvents SclFac As DataGridViewTextBoxColumn
    Friend WithEvents OrgDat As DataGridViewTextBoxColumn
End Class
