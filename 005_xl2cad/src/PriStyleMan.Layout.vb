Partial Public Class PriStyleMan

    ' Lays out the style manager: the style list on the left, layer, font, border and processing
    ' settings in the middle, and shift, scale, cell and wrap options on the right. Every control
    ' starts empty; the Load handler fills the lists and selecting a style fills the values.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.StyFrm = New System.Windows.Forms.GroupBox()
        Me.StyLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.MidLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.RgtLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.StyLst = New System.Windows.Forms.ListBox()
        Me.StySav = New System.Windows.Forms.Button()
        Me.StyDel = New System.Windows.Forms.Button()
        Me.InsFrm = New System.Windows.Forms.GroupBox()
        Me.InsLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LayFrm = New System.Windows.Forms.GroupBox()
        Me.LayLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FntFrm = New System.Windows.Forms.GroupBox()
        Me.FntLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LinFrm = New System.Windows.Forms.GroupBox()
        Me.LinLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ProFrm = New System.Windows.Forms.GroupBox()
        Me.ProLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.InsLayer = New System.Windows.Forms.TextBox()
        Me.InsSelect = New System.Windows.Forms.Button()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.FillLayer = New System.Windows.Forms.TextBox()
        Me.FillOvrCol = New System.Windows.Forms.TextBox()
        Me.FillByLayer = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.LineLayer = New System.Windows.Forms.TextBox()
        Me.LineOvrCol = New System.Windows.Forms.TextBox()
        Me.LineByLayer = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextLayer = New System.Windows.Forms.TextBox()
        Me.TextOvrCol = New System.Windows.Forms.TextBox()
        Me.TextByLayer = New System.Windows.Forms.CheckBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.FntOvrNormal = New System.Windows.Forms.ComboBox()
        Me.FntLayNormal = New System.Windows.Forms.ComboBox()
        Me.FntColNormal = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.FntOvrItalic = New System.Windows.Forms.ComboBox()
        Me.FntLayItalic = New System.Windows.Forms.ComboBox()
        Me.FntColItalic = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.FntOvrBold = New System.Windows.Forms.ComboBox()
        Me.FntLayBold = New System.Windows.Forms.ComboBox()
        Me.FntColBold = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.FntOvrBoldItalic = New System.Windows.Forms.ComboBox()
        Me.FntLayBoldItalic = New System.Windows.Forms.ComboBox()
        Me.FntColBoldItalic = New System.Windows.Forms.TextBox()
        Me.DrawPoly = New System.Windows.Forms.RadioButton()
        Me.LayByLinWgt = New System.Windows.Forms.CheckBox()
        Me.DrawLine = New System.Windows.Forms.RadioButton()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.PolyThinFac = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.PolyMedFac = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.PolyThickFac = New System.Windows.Forms.TextBox()
        Me.HeadHairLay = New System.Windows.Forms.Label()
        Me.PolyHairLay = New System.Windows.Forms.TextBox()
        Me.HeadThinLay = New System.Windows.Forms.Label()
        Me.PolyThinLay = New System.Windows.Forms.TextBox()
        Me.HeadMedLay = New System.Windows.Forms.Label()
        Me.PolyMedLay = New System.Windows.Forms.TextBox()
        Me.HeadThickLay = New System.Windows.Forms.Label()
        Me.PolyThickLay = New System.Windows.Forms.TextBox()
        Me.SftFrm = New System.Windows.Forms.GroupBox()
        Me.ShtLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SizFrm = New System.Windows.Forms.GroupBox()
        Me.SizLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BakFrm = New System.Windows.Forms.GroupBox()
        Me.BakLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ColFrm = New System.Windows.Forms.GroupBox()
        Me.ColLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShiftBypass = New System.Windows.Forms.CheckBox()
        Me.ShiftCharLabel = New System.Windows.Forms.Label()
        Me.ShiftChars = New System.Windows.Forms.TextBox()
        Me.ShiftPntLabel = New System.Windows.Forms.Label()
        Me.ShiftPnts = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PntScale = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.FntScale = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.FntPadPt = New System.Windows.Forms.TextBox()
        Me.FontProp = New System.Windows.Forms.CheckBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.BkgdColor = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.BordWidth = New System.Windows.Forms.TextBox()
        Me.CellBord = New System.Windows.Forms.CheckBox()
        Me.FillData = New System.Windows.Forms.CheckBox()
        Me.ExcelGrid = New System.Windows.Forms.CheckBox()
        Me.WrapCols = New System.Windows.Forms.CheckBox()
        Me.WrapDistLbl = New System.Windows.Forms.Label()
        Me.WrapDist = New System.Windows.Forms.TextBox()
        Me.WrapDistPick = New System.Windows.Forms.Button()
        Me.WrapGapLbl = New System.Windows.Forms.Label()
        Me.WrapGap = New System.Windows.Forms.TextBox()
        Me.WrapGapPick = New System.Windows.Forms.Button()
        Me.ProcShapes = New System.Windows.Forms.CheckBox()
        Me.ProcCharts = New System.Windows.Forms.CheckBox()
        Me.ProcControls = New System.Windows.Forms.CheckBox()
        Me.ProcImages = New System.Windows.Forms.CheckBox()
        Me.ImgCur = New System.Windows.Forms.RadioButton()
        Me.ImgMax = New System.Windows.Forms.RadioButton()
        Me.StaStr = New System.Windows.Forms.StatusStrip()
        Me.StrLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StaLab = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FrmLyo.SuspendLayout()
        Me.StyFrm.SuspendLayout()
        Me.StyLyo.SuspendLayout()
        Me.MidLyo.SuspendLayout()
        Me.RgtLyo.SuspendLayout()
        Me.InsFrm.SuspendLayout()
        Me.InsLyo.SuspendLayout()
        Me.LayFrm.SuspendLayout()
        Me.LayLyo.SuspendLayout()
        Me.FntFrm.SuspendLayout()
        Me.FntLyo.SuspendLayout()
        Me.LinFrm.SuspendLayout()
        Me.LinLyo.SuspendLayout()
        Me.ProFrm.SuspendLayout()
        Me.ProLyo.SuspendLayout()
        Me.SftFrm.SuspendLayout()
        Me.ShtLyo.SuspendLayout()
        Me.SizFrm.SuspendLayout()
        Me.SizLyo.SuspendLayout()
        Me.BakFrm.SuspendLayout()
        Me.BakLyo.SuspendLayout()
        Me.ColFrm.SuspendLayout()
        Me.ColLyo.SuspendLayout()
        Me.StaStr.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 3
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 180.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 446.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.StyFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.MidLyo, 1, 0)
        Me.FrmLyo.Controls.Add(Me.RgtLyo, 2, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.RowCount = 1
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.TabIndex = 0
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        '
        'StyFrm
        '
        Me.StyFrm.Controls.Add(Me.StyLyo)
        Me.StyFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StyFrm.Name = "StyFrm"
        Me.StyFrm.TabIndex = 0
        Me.StyFrm.TabStop = False
        Me.StyFrm.Text = "Styles"
        '
        'StyLyo
        '
        Me.StyLyo.ColumnCount = 2
        Me.StyLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.StyLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.StyLyo.Controls.Add(Me.StyLst, 0, 0)
        Me.StyLyo.Controls.Add(Me.StySav, 0, 1)
        Me.StyLyo.Controls.Add(Me.StyDel, 1, 1)
        Me.StyLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StyLyo.RowCount = 2
        Me.StyLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.StyLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.StyLyo.Name = "StyLyo"
        Me.StyLyo.TabIndex = 1
        '
        'MidLyo
        '
        Me.MidLyo.ColumnCount = 1
        Me.MidLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MidLyo.Controls.Add(Me.InsFrm, 0, 0)
        Me.MidLyo.Controls.Add(Me.LayFrm, 0, 1)
        Me.MidLyo.Controls.Add(Me.FntFrm, 0, 2)
        Me.MidLyo.Controls.Add(Me.LinFrm, 0, 3)
        Me.MidLyo.Controls.Add(Me.ProFrm, 0, 4)
        Me.MidLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MidLyo.RowCount = 5
        Me.MidLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 58.0!))
        Me.MidLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 132.0!))
        Me.MidLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 160.0!))
        Me.MidLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 170.0!))
        Me.MidLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MidLyo.Name = "MidLyo"
        Me.MidLyo.TabIndex = 1
        '
        'RgtLyo
        '
        Me.RgtLyo.ColumnCount = 2
        Me.RgtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.RgtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.RgtLyo.Controls.Add(Me.SftFrm, 0, 0)
        Me.RgtLyo.Controls.Add(Me.SizFrm, 0, 1)
        Me.RgtLyo.Controls.Add(Me.BakFrm, 0, 2)
        Me.RgtLyo.Controls.Add(Me.ColFrm, 0, 3)
        Me.RgtLyo.Controls.Add(Me.ShoHlp, 0, 5)
        Me.RgtLyo.Controls.Add(Me.Cancel, 1, 5)
        Me.RgtLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RgtLyo.RowCount = 6
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 114.0!))
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 142.0!))
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 170.0!))
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 114.0!))
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.RgtLyo.Name = "RgtLyo"
        Me.RgtLyo.TabIndex = 2
        '
        'StyLst
        '
        Me.StyLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StyLst.IntegralHeight = False
        Me.StyLst.Size = New System.Drawing.Size(150, 300)
        Me.StyLst.Name = "StyLst"
        Me.StyLyo.SetColumnSpan(Me.StyLst, 2)
        Me.StyLst.TabIndex = 0
        '
        'StySav
        '
        Me.StySav.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StySav.Size = New System.Drawing.Size(75, 23)
        Me.StySav.Name = "StySav"
        Me.StySav.TabIndex = 1
        Me.StySav.Text = "Save ..."
        Me.StySav.UseVisualStyleBackColor = True
        '
        'StyDel
        '
        Me.StyDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StyDel.Size = New System.Drawing.Size(75, 23)
        Me.StyDel.Name = "StyDel"
        Me.StyDel.TabIndex = 2
        Me.StyDel.Text = "Delete"
        Me.StyDel.UseVisualStyleBackColor = True
        '
        'InsFrm
        '
        Me.InsFrm.Controls.Add(Me.InsLyo)
        Me.InsFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InsFrm.Name = "InsFrm"
        Me.InsFrm.TabIndex = 0
        Me.InsFrm.TabStop = False
        Me.InsFrm.Text = "Insertion Layer"
        '
        'InsLyo
        '
        Me.InsLyo.ColumnCount = 2
        Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.InsLyo.Controls.Add(Me.InsLayer, 0, 0)
        Me.InsLyo.Controls.Add(Me.InsSelect, 1, 0)
        Me.InsLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InsLyo.RowCount = 1
        Me.InsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.InsLyo.Name = "InsLyo"
        Me.InsLyo.TabIndex = 2
        '
        'LayFrm
        '
        Me.LayFrm.Controls.Add(Me.LayLyo)
        Me.LayFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayFrm.Name = "LayFrm"
        Me.LayFrm.TabIndex = 1
        Me.LayFrm.TabStop = False
        Me.LayFrm.Text = "Layers and Colours"
        '
        'LayLyo
        '
        Me.LayLyo.ColumnCount = 4
        Me.LayLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.LayLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LayLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.LayLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.LayLyo.Controls.Add(Me.Label25, 1, 0)
        Me.LayLyo.Controls.Add(Me.Label28, 2, 0)
        Me.LayLyo.Controls.Add(Me.Label11, 0, 1)
        Me.LayLyo.Controls.Add(Me.FillLayer, 1, 1)
        Me.LayLyo.Controls.Add(Me.FillOvrCol, 2, 1)
        Me.LayLyo.Controls.Add(Me.FillByLayer, 3, 1)
        Me.LayLyo.Controls.Add(Me.Label13, 0, 2)
        Me.LayLyo.Controls.Add(Me.LineLayer, 1, 2)
        Me.LayLyo.Controls.Add(Me.LineOvrCol, 2, 2)
        Me.LayLyo.Controls.Add(Me.LineByLayer, 3, 2)
        Me.LayLyo.Controls.Add(Me.Label14, 0, 3)
        Me.LayLyo.Controls.Add(Me.TextLayer, 1, 3)
        Me.LayLyo.Controls.Add(Me.TextOvrCol, 2, 3)
        Me.LayLyo.Controls.Add(Me.TextByLayer, 3, 3)
        Me.LayLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayLyo.RowCount = 4
        Me.LayLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.LayLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.LayLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.LayLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.LayLyo.Name = "LayLyo"
        Me.LayLyo.TabIndex = 3
        '
        'FntFrm
        '
        Me.FntFrm.Controls.Add(Me.FntLyo)
        Me.FntFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FntFrm.Name = "FntFrm"
        Me.FntFrm.TabIndex = 2
        Me.FntFrm.TabStop = False
        Me.FntFrm.Text = "Fonts"
        '
        'FntLyo
        '
        Me.FntLyo.ColumnCount = 4
        Me.FntLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.FntLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FntLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FntLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.FntLyo.Controls.Add(Me.Label29, 1, 0)
        Me.FntLyo.Controls.Add(Me.Label30, 2, 0)
        Me.FntLyo.Controls.Add(Me.Label31, 3, 0)
        Me.FntLyo.Controls.Add(Me.Label17, 0, 1)
        Me.FntLyo.Controls.Add(Me.FntOvrNormal, 1, 1)
        Me.FntLyo.Controls.Add(Me.FntLayNormal, 2, 1)
        Me.FntLyo.Controls.Add(Me.FntColNormal, 3, 1)
        Me.FntLyo.Controls.Add(Me.Label18, 0, 2)
        Me.FntLyo.Controls.Add(Me.FntOvrItalic, 1, 2)
        Me.FntLyo.Controls.Add(Me.FntLayItalic, 2, 2)
        Me.FntLyo.Controls.Add(Me.FntColItalic, 3, 2)
        Me.FntLyo.Controls.Add(Me.Label19, 0, 3)
        Me.FntLyo.Controls.Add(Me.FntOvrBold, 1, 3)
        Me.FntLyo.Controls.Add(Me.FntLayBold, 2, 3)
        Me.FntLyo.Controls.Add(Me.FntColBold, 3, 3)
        Me.FntLyo.Controls.Add(Me.Label20, 0, 4)
        Me.FntLyo.Controls.Add(Me.FntOvrBoldItalic, 1, 4)
        Me.FntLyo.Controls.Add(Me.FntLayBoldItalic, 2, 4)
        Me.FntLyo.Controls.Add(Me.FntColBoldItalic, 3, 4)
        Me.FntLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FntLyo.RowCount = 5
        Me.FntLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.FntLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.FntLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.FntLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.FntLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.FntLyo.Name = "FntLyo"
        Me.FntLyo.TabIndex = 4
        '
        'LinFrm
        '
        Me.LinFrm.Controls.Add(Me.LinLyo)
        Me.LinFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LinFrm.Name = "LinFrm"
        Me.LinFrm.TabIndex = 3
        Me.LinFrm.TabStop = False
        Me.LinFrm.Text = "Borders"
        '
        'LinLyo
        '
        Me.LinLyo.ColumnCount = 4
        Me.LinLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 95.0!))
        Me.LinLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.LinLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.LinLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LinLyo.Controls.Add(Me.DrawPoly, 0, 0)
        Me.LinLyo.Controls.Add(Me.LayByLinWgt, 2, 0)
        Me.LinLyo.Controls.Add(Me.DrawLine, 0, 1)
        Me.LinLyo.Controls.Add(Me.Label22, 0, 2)
        Me.LinLyo.Controls.Add(Me.PolyThinFac, 1, 2)
        Me.LinLyo.Controls.Add(Me.Label23, 0, 3)
        Me.LinLyo.Controls.Add(Me.PolyMedFac, 1, 3)
        Me.LinLyo.Controls.Add(Me.Label24, 0, 4)
        Me.LinLyo.Controls.Add(Me.PolyThickFac, 1, 4)
        Me.LinLyo.Controls.Add(Me.HeadHairLay, 2, 1)
        Me.LinLyo.Controls.Add(Me.PolyHairLay, 3, 1)
        Me.LinLyo.Controls.Add(Me.HeadThinLay, 2, 2)
        Me.LinLyo.Controls.Add(Me.PolyThinLay, 3, 2)
        Me.LinLyo.Controls.Add(Me.HeadMedLay, 2, 3)
        Me.LinLyo.Controls.Add(Me.PolyMedLay, 3, 3)
        Me.LinLyo.Controls.Add(Me.HeadThickLay, 2, 4)
        Me.LinLyo.Controls.Add(Me.PolyThickLay, 3, 4)
        Me.LinLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LinLyo.RowCount = 5
        Me.LinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.LinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.LinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.LinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.LinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.LinLyo.Name = "LinLyo"
        Me.LinLyo.TabIndex = 5
        '
        'ProFrm
        '
        Me.ProFrm.Controls.Add(Me.ProLyo)
        Me.ProFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProFrm.Name = "ProFrm"
        Me.ProFrm.TabIndex = 4
        Me.ProFrm.TabStop = False
        Me.ProFrm.Text = "Processing"
        '
        'ProLyo
        '
        Me.ProLyo.ColumnCount = 2
        Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ProLyo.Controls.Add(Me.ProcShapes, 0, 0)
        Me.ProLyo.Controls.Add(Me.ProcCharts, 1, 0)
        Me.ProLyo.Controls.Add(Me.ProcControls, 0, 1)
        Me.ProLyo.Controls.Add(Me.ProcImages, 1, 1)
        Me.ProLyo.Controls.Add(Me.ImgCur, 0, 2)
        Me.ProLyo.Controls.Add(Me.ImgMax, 1, 2)
        Me.ProLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProLyo.RowCount = 3
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ProLyo.Name = "ProLyo"
        Me.ProLyo.TabIndex = 6
        '
        'InsLayer
        '
        Me.InsLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InsLayer.Size = New System.Drawing.Size(300, 20)
        Me.InsLayer.Name = "InsLayer"
        Me.InsLayer.TabIndex = 0
        '
        'InsSelect
        '
        Me.InsSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InsSelect.Size = New System.Drawing.Size(75, 23)
        Me.InsSelect.Name = "InsSelect"
        Me.InsSelect.TabIndex = 1
        Me.InsSelect.Text = "Select ..."
        Me.InsSelect.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label25.AutoSize = True
        Me.Label25.Name = "Label25"
        Me.Label25.TabIndex = 0
        Me.Label25.Text = "Layer"
        '
        'Label28
        '
        Me.Label28.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label28.AutoSize = True
        Me.Label28.Name = "Label28"
        Me.Label28.TabIndex = 1
        Me.Label28.Text = "Colour"
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label11.AutoSize = True
        Me.Label11.Name = "Label11"
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Fill:"
        '
        'FillLayer
        '
        Me.FillLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FillLayer.Size = New System.Drawing.Size(180, 20)
        Me.FillLayer.Name = "FillLayer"
        Me.FillLayer.TabIndex = 3
        '
        'FillOvrCol
        '
        Me.FillOvrCol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FillOvrCol.Size = New System.Drawing.Size(60, 20)
        Me.FillOvrCol.Name = "FillOvrCol"
        Me.FillOvrCol.TabIndex = 4
        '
        'FillByLayer
        '
        Me.FillByLayer.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FillByLayer.AutoSize = True
        Me.FillByLayer.Name = "FillByLayer"
        Me.FillByLayer.TabIndex = 5
        Me.FillByLayer.Text = "ByLayer"
        Me.FillByLayer.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label13.AutoSize = True
        Me.Label13.Name = "Label13"
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Lines:"
        '
        'LineLayer
        '
        Me.LineLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LineLayer.Size = New System.Drawing.Size(180, 20)
        Me.LineLayer.Name = "LineLayer"
        Me.LineLayer.TabIndex = 7
        '
        'LineOvrCol
        '
        Me.LineOvrCol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LineOvrCol.Size = New System.Drawing.Size(60, 20)
        Me.LineOvrCol.Name = "LineOvrCol"
        Me.LineOvrCol.TabIndex = 8
        '
        'LineByLayer
        '
        Me.LineByLayer.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LineByLayer.AutoSize = True
        Me.LineByLayer.Name = "LineByLayer"
        Me.LineByLayer.TabIndex = 9
        Me.LineByLayer.Text = "ByLayer"
        Me.LineByLayer.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label14.AutoSize = True
        Me.Label14.Name = "Label14"
        Me.Label14.TabIndex = 10
        Me.Label14.Text = "Text:"
        '
        'TextLayer
        '
        Me.TextLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextLayer.Size = New System.Drawing.Size(180, 20)
        Me.TextLayer.Name = "TextLayer"
        Me.TextLayer.TabIndex = 11
        '
        'TextOvrCol
        '
        Me.TextOvrCol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextOvrCol.Size = New System.Drawing.Size(60, 20)
        Me.TextOvrCol.Name = "TextOvrCol"
        Me.TextOvrCol.TabIndex = 12
        '
        'TextByLayer
        '
        Me.TextByLayer.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TextByLayer.AutoSize = True
        Me.TextByLayer.Name = "TextByLayer"
        Me.TextByLayer.TabIndex = 13
        Me.TextByLayer.Text = "ByLayer"
        Me.TextByLayer.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label29.AutoSize = True
        Me.Label29.Name = "Label29"
        Me.Label29.TabIndex = 0
        Me.Label29.Text = "Text Style"
        '
        'Label30
        '
        Me.Label30.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label30.AutoSize = True
        Me.Label30.Name = "Label30"
        Me.Label30.TabIndex = 1
        Me.Label30.Text = "Layer"
        '
        'Label31
        '
        Me.Label31.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label31.AutoSize = True
        Me.Label31.Name = "Label31"
        Me.Label31.TabIndex = 2
        Me.Label31.Text = "Colour"
        '
        'Label17
        '
        Me.Label17.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label17.AutoSize = True
        Me.Label17.Name = "Label17"
        Me.Label17.TabIndex = 3
        Me.Label17.Text = "Normal:"
        '
        'FntOvrNormal
        '
        Me.FntOvrNormal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FntOvrNormal.Size = New System.Drawing.Size(130, 20)
        Me.FntOvrNormal.Name = "FntOvrNormal"
        Me.FntOvrNormal.TabIndex = 4
        '
        'FntLayNormal
        '
        Me.FntLayNormal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FntLayNormal.Size = New System.Drawing.Size(130, 20)
        Me.FntLayNormal.Name = "FntLayNormal"
        Me.FntLayNormal.TabIndex = 5
        '
        'FntColNormal
        '
        Me.FntColNormal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FntColNormal.Size = New System.Drawing.Size(60, 20)
        Me.FntColNormal.Name = "FntColNormal"
        Me.FntColNormal.TabIndex = 6
        '
        'Label18
        '
        Me.Label18.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label18.AutoSize = True
        Me.Label18.Name = "Label18"
        Me.Label18.TabIndex = 7
        Me.Label18.Text = "Italic:"
        '
        'FntOvrItalic
        '
        Me.FntOvrItalic.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FntOvrItalic.Size = New System.Drawing.Size(130, 20)
        Me.FntOvrItalic.Name = "FntOvrItalic"
        Me.FntOvrItalic.TabIndex = 8
        '
        'FntLayItalic
        '
        Me.FntLayItalic.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FntLayItalic.Size = New System.Drawing.Size(130, 20)
        Me.FntLayItalic.Name = "FntLayItalic"
        Me.FntLayItalic.TabIndex = 9
        '
        'FntColItalic
        '
        Me.FntColItalic.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FntColItalic.Size = New System.Drawing.Size(60, 20)
        Me.FntColItalic.Name = "FntColItalic"
        Me.FntColItalic.TabIndex = 10
        '
        'Label19
        '
        Me.Label19.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label19.AutoSize = True
        Me.Label19.Name = "Label19"
        Me.Label19.TabIndex = 11
        Me.Label19.Text = "Bold:"
        '
        'FntOvrBold
        '
        Me.FntOvrBold.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FntOvrBold.Size = New System.Drawing.Size(130, 20)
        Me.FntOvrBold.Name = "FntOvrBold"
        Me.FntOvrBold.TabIndex = 12
        '
        'FntLayBold
        '
        Me.FntLayBold.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FntLayBold.Size = New System.Drawing.Size(130, 20)
        Me.FntLayBold.Name = "FntLayBold"
        Me.FntLayBold.TabIndex = 13
        '
        'FntColBold
        '
        Me.FntColBold.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FntColBold.Size = New System.Drawing.Size(60, 20)
        Me.FntColBold.Name = "FntColBold"
        Me.FntColBold.TabIndex = 14
        '
        'Label20
        '
        Me.Label20.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label20.AutoSize = True
        Me.Label20.Name = "Label20"
        Me.Label20.TabIndex = 15
        Me.Label20.Text = "Bold Italic:"
        '
        'FntOvrBoldItalic
        '
        Me.FntOvrBoldItalic.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FntOvrBoldItalic.Size = New System.Drawing.Size(130, 20)
        Me.FntOvrBoldItalic.Name = "FntOvrBoldItalic"
        Me.FntOvrBoldItalic.TabIndex = 16
        '
        'FntLayBoldItalic
        '
        Me.FntLayBoldItalic.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FntLayBoldItalic.Size = New System.Drawing.Size(130, 20)
        Me.FntLayBoldItalic.Name = "FntLayBoldItalic"
        Me.FntLayBoldItalic.TabIndex = 17
        '
        'FntColBoldItalic
        '
        Me.FntColBoldItalic.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FntColBoldItalic.Size = New System.Drawing.Size(60, 20)
        Me.FntColBoldItalic.Name = "FntColBoldItalic"
        Me.FntColBoldItalic.TabIndex = 18
        '
        'DrawPoly
        '
        Me.DrawPoly.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DrawPoly.AutoSize = True
        Me.DrawPoly.Name = "DrawPoly"
        Me.LinLyo.SetColumnSpan(Me.DrawPoly, 2)
        Me.DrawPoly.TabIndex = 0
        Me.DrawPoly.Text = "Draw polylines"
        Me.DrawPoly.UseVisualStyleBackColor = True
        '
        'LayByLinWgt
        '
        Me.LayByLinWgt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LayByLinWgt.AutoSize = True
        Me.LayByLinWgt.Name = "LayByLinWgt"
        Me.LinLyo.SetColumnSpan(Me.LayByLinWgt, 2)
        Me.LayByLinWgt.TabIndex = 1
        Me.LayByLinWgt.Text = "Layers by line weight"
        Me.LayByLinWgt.UseVisualStyleBackColor = True
        '
        'DrawLine
        '
        Me.DrawLine.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DrawLine.AutoSize = True
        Me.DrawLine.Name = "DrawLine"
        Me.LinLyo.SetColumnSpan(Me.DrawLine, 2)
        Me.DrawLine.TabIndex = 2
        Me.DrawLine.Text = "Draw lines"
        Me.DrawLine.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label22.AutoSize = True
        Me.Label22.Name = "Label22"
        Me.Label22.TabIndex = 3
        Me.Label22.Text = "Thin width:"
        '
        'PolyThinFac
        '
        Me.PolyThinFac.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PolyThinFac.Size = New System.Drawing.Size(60, 20)
        Me.PolyThinFac.Name = "PolyThinFac"
        Me.PolyThinFac.TabIndex = 4
        '
        'Label23
        '
        Me.Label23.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label23.AutoSize = True
        Me.Label23.Name = "Label23"
        Me.Label23.TabIndex = 5
        Me.Label23.Text = "Medium width:"
        '
        'PolyMedFac
        '
        Me.PolyMedFac.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PolyMedFac.Size = New System.Drawing.Size(60, 20)
        Me.PolyMedFac.Name = "PolyMedFac"
        Me.PolyMedFac.TabIndex = 6
        '
        'Label24
        '
        Me.Label24.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label24.AutoSize = True
        Me.Label24.Name = "Label24"
        Me.Label24.TabIndex = 7
        Me.Label24.Text = "Thick width:"
        '
        'PolyThickFac
        '
        Me.PolyThickFac.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PolyThickFac.Size = New System.Drawing.Size(60, 20)
        Me.PolyThickFac.Name = "PolyThickFac"
        Me.PolyThickFac.TabIndex = 8
        '
        'HeadHairLay
        '
        Me.HeadHairLay.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.HeadHairLay.AutoSize = True
        Me.HeadHairLay.Enabled = False
        Me.HeadHairLay.Name = "HeadHairLay"
        Me.HeadHairLay.TabIndex = 9
        Me.HeadHairLay.Text = "Hairline:"
        '
        'PolyHairLay
        '
        Me.PolyHairLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PolyHairLay.BackColor = System.Drawing.SystemColors.Control
        Me.PolyHairLay.Enabled = False
        Me.PolyHairLay.Size = New System.Drawing.Size(120, 20)
        Me.PolyHairLay.Name = "PolyHairLay"
        Me.PolyHairLay.TabIndex = 10
        '
        'HeadThinLay
        '
        Me.HeadThinLay.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.HeadThinLay.AutoSize = True
        Me.HeadThinLay.Enabled = False
        Me.HeadThinLay.Name = "HeadThinLay"
        Me.HeadThinLay.TabIndex = 11
        Me.HeadThinLay.Text = "Thin:"
        '
        'PolyThinLay
        '
        Me.PolyThinLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PolyThinLay.BackColor = System.Drawing.SystemColors.Control
        Me.PolyThinLay.Enabled = False
        Me.PolyThinLay.Size = New System.Drawing.Size(120, 20)
        Me.PolyThinLay.Name = "PolyThinLay"
        Me.PolyThinLay.TabIndex = 12
        '
        'HeadMedLay
        '
        Me.HeadMedLay.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.HeadMedLay.AutoSize = True
        Me.HeadMedLay.Enabled = False
        Me.HeadMedLay.Name = "HeadMedLay"
        Me.HeadMedLay.TabIndex = 13
        Me.HeadMedLay.Text = "Medium:"
        '
        'PolyMedLay
        '
        Me.PolyMedLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PolyMedLay.BackColor = System.Drawing.SystemColors.Control
        Me.PolyMedLay.Enabled = False
        Me.PolyMedLay.Size = New System.Drawing.Size(120, 20)
        Me.PolyMedLay.Name = "PolyMedLay"
        Me.PolyMedLay.TabIndex = 14
        '
        'HeadThickLay
        '
        Me.HeadThickLay.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.HeadThickLay.AutoSize = True
        Me.HeadThickLay.Enabled = False
        Me.HeadThickLay.Name = "HeadThickLay"
        Me.HeadThickLay.TabIndex = 15
        Me.HeadThickLay.Text = "Thick:"
        '
        'PolyThickLay
        '
        Me.PolyThickLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PolyThickLay.BackColor = System.Drawing.SystemColors.Control
        Me.PolyThickLay.Enabled = False
        Me.PolyThickLay.Size = New System.Drawing.Size(120, 20)
        Me.PolyThickLay.Name = "PolyThickLay"
        Me.PolyThickLay.TabIndex = 16
        '
        'SftFrm
        '
        Me.SftFrm.Controls.Add(Me.ShtLyo)
        Me.SftFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SftFrm.Name = "SftFrm"
        Me.RgtLyo.SetColumnSpan(Me.SftFrm, 2)
        Me.SftFrm.TabIndex = 0
        Me.SftFrm.TabStop = False
        Me.SftFrm.Text = "Text Shift"
        '
        'ShtLyo
        '
        Me.ShtLyo.ColumnCount = 2
        Me.ShtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.ShtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ShtLyo.Controls.Add(Me.ShiftBypass, 0, 0)
        Me.ShtLyo.Controls.Add(Me.ShiftCharLabel, 0, 1)
        Me.ShtLyo.Controls.Add(Me.ShiftChars, 1, 1)
        Me.ShtLyo.Controls.Add(Me.ShiftPntLabel, 0, 2)
        Me.ShtLyo.Controls.Add(Me.ShiftPnts, 1, 2)
        Me.ShtLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShtLyo.RowCount = 3
        Me.ShtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.ShtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.ShtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.ShtLyo.Name = "ShtLyo"
        Me.ShtLyo.TabIndex = 7
        '
        'SizFrm
        '
        Me.SizFrm.Controls.Add(Me.SizLyo)
        Me.SizFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SizFrm.Name = "SizFrm"
        Me.RgtLyo.SetColumnSpan(Me.SizFrm, 2)
        Me.SizFrm.TabIndex = 1
        Me.SizFrm.TabStop = False
        Me.SizFrm.Text = "Scale"
        '
        'SizLyo
        '
        Me.SizLyo.ColumnCount = 2
        Me.SizLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.SizLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SizLyo.Controls.Add(Me.Label3, 0, 0)
        Me.SizLyo.Controls.Add(Me.PntScale, 1, 0)
        Me.SizLyo.Controls.Add(Me.Label15, 0, 1)
        Me.SizLyo.Controls.Add(Me.FntScale, 1, 1)
        Me.SizLyo.Controls.Add(Me.Label16, 0, 2)
        Me.SizLyo.Controls.Add(Me.FntPadPt, 1, 2)
        Me.SizLyo.Controls.Add(Me.FontProp, 0, 3)
        Me.SizLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SizLyo.RowCount = 4
        Me.SizLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.SizLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.SizLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.SizLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.SizLyo.Name = "SizLyo"
        Me.SizLyo.TabIndex = 8
        '
        'BakFrm
        '
        Me.BakFrm.Controls.Add(Me.BakLyo)
        Me.BakFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BakFrm.Name = "BakFrm"
        Me.RgtLyo.SetColumnSpan(Me.BakFrm, 2)
        Me.BakFrm.TabIndex = 2
        Me.BakFrm.TabStop = False
        Me.BakFrm.Text = "Cells"
        '
        'BakLyo
        '
        Me.BakLyo.ColumnCount = 2
        Me.BakLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.BakLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BakLyo.Controls.Add(Me.Label26, 0, 0)
        Me.BakLyo.Controls.Add(Me.BkgdColor, 1, 0)
        Me.BakLyo.Controls.Add(Me.Label27, 0, 1)
        Me.BakLyo.Controls.Add(Me.BordWidth, 1, 1)
        Me.BakLyo.Controls.Add(Me.CellBord, 0, 2)
        Me.BakLyo.Controls.Add(Me.FillData, 0, 3)
        Me.BakLyo.Controls.Add(Me.ExcelGrid, 0, 4)
        Me.BakLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BakLyo.RowCount = 5
        Me.BakLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.BakLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.BakLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.BakLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.BakLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.BakLyo.Name = "BakLyo"
        Me.BakLyo.TabIndex = 9
        '
        'ColFrm
        '
        Me.ColFrm.Controls.Add(Me.ColLyo)
        Me.ColFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ColFrm.Name = "ColFrm"
        Me.RgtLyo.SetColumnSpan(Me.ColFrm, 2)
        Me.ColFrm.TabIndex = 3
        Me.ColFrm.TabStop = False
        Me.ColFrm.Text = "Column Wrap"
        '
        'ColLyo
        '
        Me.ColLyo.ColumnCount = 3
        Me.ColLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 95.0!))
        Me.ColLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ColLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.ColLyo.Controls.Add(Me.WrapCols, 0, 0)
        Me.ColLyo.Controls.Add(Me.WrapDistLbl, 0, 1)
        Me.ColLyo.Controls.Add(Me.WrapDist, 1, 1)
        Me.ColLyo.Controls.Add(Me.WrapDistPick, 2, 1)
        Me.ColLyo.Controls.Add(Me.WrapGapLbl, 0, 2)
        Me.ColLyo.Controls.Add(Me.WrapGap, 1, 2)
        Me.ColLyo.Controls.Add(Me.WrapGapPick, 2, 2)
        Me.ColLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ColLyo.RowCount = 3
        Me.ColLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.ColLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.ColLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.ColLyo.Name = "ColLyo"
        Me.ColLyo.TabIndex = 10
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.Size = New System.Drawing.Size(75, 23)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.TabIndex = 4
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.TabIndex = 5
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShiftBypass
        '
        Me.ShiftBypass.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ShiftBypass.AutoSize = True
        Me.ShiftBypass.Name = "ShiftBypass"
        Me.ShtLyo.SetColumnSpan(Me.ShiftBypass, 2)
        Me.ShiftBypass.TabIndex = 0
        Me.ShiftBypass.Text = "Bypass text shift"
        Me.ShiftBypass.UseVisualStyleBackColor = True
        '
        'ShiftCharLabel
        '
        Me.ShiftCharLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ShiftCharLabel.AutoSize = True
        Me.ShiftCharLabel.Name = "ShiftCharLabel"
        Me.ShiftCharLabel.TabIndex = 1
        Me.ShiftCharLabel.Text = "Shift characters:"
        '
        'ShiftChars
        '
        Me.ShiftChars.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShiftChars.Size = New System.Drawing.Size(70, 20)
        Me.ShiftChars.Name = "ShiftChars"
        Me.ShiftChars.TabIndex = 2
        '
        'ShiftPntLabel
        '
        Me.ShiftPntLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ShiftPntLabel.AutoSize = True
        Me.ShiftPntLabel.Name = "ShiftPntLabel"
        Me.ShiftPntLabel.TabIndex = 3
        Me.ShiftPntLabel.Text = "Shift points:"
        '
        'ShiftPnts
        '
        Me.ShiftPnts.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShiftPnts.Size = New System.Drawing.Size(70, 20)
        Me.ShiftPnts.Name = "ShiftPnts"
        Me.ShiftPnts.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Point scale:"
        '
        'PntScale
        '
        Me.PntScale.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PntScale.Size = New System.Drawing.Size(70, 20)
        Me.PntScale.Name = "PntScale"
        Me.PntScale.TabIndex = 1
        '
        'Label15
        '
        Me.Label15.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label15.AutoSize = True
        Me.Label15.Name = "Label15"
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "Font scale:"
        '
        'FntScale
        '
        Me.FntScale.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FntScale.Size = New System.Drawing.Size(70, 20)
        Me.FntScale.Name = "FntScale"
        Me.FntScale.TabIndex = 3
        '
        'Label16
        '
        Me.Label16.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label16.AutoSize = True
        Me.Label16.Name = "Label16"
        Me.Label16.TabIndex = 4
        Me.Label16.Text = "Font padding (pt):"
        '
        'FntPadPt
        '
        Me.FntPadPt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FntPadPt.Size = New System.Drawing.Size(70, 20)
        Me.FntPadPt.Name = "FntPadPt"
        Me.FntPadPt.TabIndex = 5
        '
        'FontProp
        '
        Me.FontProp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FontProp.AutoSize = True
        Me.FontProp.Name = "FontProp"
        Me.SizLyo.SetColumnSpan(Me.FontProp, 2)
        Me.FontProp.TabIndex = 6
        Me.FontProp.Text = "Proportional font widths"
        Me.FontProp.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label26.AutoSize = True
        Me.Label26.Name = "Label26"
        Me.Label26.TabIndex = 0
        Me.Label26.Text = "Background colour:"
        '
        'BkgdColor
        '
        Me.BkgdColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BkgdColor.Size = New System.Drawing.Size(70, 20)
        Me.BkgdColor.Name = "BkgdColor"
        Me.BkgdColor.TabIndex = 1
        '
        'Label27
        '
        Me.Label27.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label27.AutoSize = True
        Me.Label27.Name = "Label27"
        Me.Label27.TabIndex = 2
        Me.Label27.Text = "Border width:"
        '
        'BordWidth
        '
        Me.BordWidth.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BordWidth.Size = New System.Drawing.Size(70, 20)
        Me.BordWidth.Name = "BordWidth"
        Me.BordWidth.TabIndex = 3
        '
        'CellBord
        '
        Me.CellBord.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CellBord.AutoSize = True
        Me.CellBord.Name = "CellBord"
        Me.BakLyo.SetColumnSpan(Me.CellBord, 2)
        Me.CellBord.TabIndex = 4
        Me.CellBord.Text = "Draw cell borders"
        Me.CellBord.UseVisualStyleBackColor = True
        '
        'FillData
        '
        Me.FillData.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FillData.AutoSize = True
        Me.FillData.Name = "FillData"
        Me.BakLyo.SetColumnSpan(Me.FillData, 2)
        Me.FillData.TabIndex = 5
        Me.FillData.Text = "Fill cell backgrounds"
        Me.FillData.UseVisualStyleBackColor = True
        '
        'ExcelGrid
        '
        Me.ExcelGrid.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExcelGrid.AutoSize = True
        Me.ExcelGrid.Name = "ExcelGrid"
        Me.BakLyo.SetColumnSpan(Me.ExcelGrid, 2)
        Me.ExcelGrid.TabIndex = 6
        Me.ExcelGrid.Text = "Draw Excel gridlines"
        Me.ExcelGrid.UseVisualStyleBackColor = True
        '
        'WrapCols
        '
        Me.WrapCols.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.WrapCols.AutoSize = True
        Me.WrapCols.Name = "WrapCols"
        Me.ColLyo.SetColumnSpan(Me.WrapCols, 3)
        Me.WrapCols.TabIndex = 0
        Me.WrapCols.Text = "Wrap columns"
        Me.WrapCols.UseVisualStyleBackColor = True
        '
        'WrapDistLbl
        '
        Me.WrapDistLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.WrapDistLbl.AutoSize = True
        Me.WrapDistLbl.Enabled = False
        Me.WrapDistLbl.Name = "WrapDistLbl"
        Me.WrapDistLbl.TabIndex = 1
        Me.WrapDistLbl.Text = "Column height:"
        '
        'WrapDist
        '
        Me.WrapDist.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WrapDist.BackColor = System.Drawing.SystemColors.Control
        Me.WrapDist.Enabled = False
        Me.WrapDist.Size = New System.Drawing.Size(70, 20)
        Me.WrapDist.Name = "WrapDist"
        Me.WrapDist.TabIndex = 2
        '
        'WrapDistPick
        '
        Me.WrapDistPick.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WrapDistPick.Enabled = False
        Me.WrapDistPick.Size = New System.Drawing.Size(75, 23)
        Me.WrapDistPick.Name = "WrapDistPick"
        Me.WrapDistPick.TabIndex = 3
        Me.WrapDistPick.Text = "Pick <"
        Me.WrapDistPick.UseVisualStyleBackColor = True
        '
        'WrapGapLbl
        '
        Me.WrapGapLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.WrapGapLbl.AutoSize = True
        Me.WrapGapLbl.Enabled = False
        Me.WrapGapLbl.Name = "WrapGapLbl"
        Me.WrapGapLbl.TabIndex = 4
        Me.WrapGapLbl.Text = "Column gap:"
        '
        'WrapGap
        '
        Me.WrapGap.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WrapGap.BackColor = System.Drawing.SystemColors.Control
        Me.WrapGap.Enabled = False
        Me.WrapGap.Size = New System.Drawing.Size(70, 20)
        Me.WrapGap.Name = "WrapGap"
        Me.WrapGap.TabIndex = 5
        '
        'WrapGapPick
        '
        Me.WrapGapPick.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WrapGapPick.Enabled = False
        Me.WrapGapPick.Size = New System.Drawing.Size(75, 23)
        Me.WrapGapPick.Name = "WrapGapPick"
        Me.WrapGapPick.TabIndex = 6
        Me.WrapGapPick.Text = "Pick <"
        Me.WrapGapPick.UseVisualStyleBackColor = True
        '
        'ProcShapes
        '
        Me.ProcShapes.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ProcShapes.AutoSize = True
        Me.ProcShapes.Name = "ProcShapes"
        Me.ProcShapes.TabIndex = 0
        Me.ProcShapes.Text = "Shapes"
        Me.ProcShapes.UseVisualStyleBackColor = True
        '
        'ProcCharts
        '
        Me.ProcCharts.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ProcCharts.AutoSize = True
        Me.ProcCharts.Name = "ProcCharts"
        Me.ProcCharts.TabIndex = 1
        Me.ProcCharts.Text = "Charts"
        Me.ProcCharts.UseVisualStyleBackColor = True
        '
        'ProcControls
        '
        Me.ProcControls.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ProcControls.AutoSize = True
        Me.ProcControls.Name = "ProcControls"
        Me.ProcControls.TabIndex = 2
        Me.ProcControls.Text = "Controls"
        Me.ProcControls.UseVisualStyleBackColor = True
        '
        'ProcImages
        '
        Me.ProcImages.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ProcImages.AutoSize = True
        Me.ProcImages.Name = "ProcImages"
        Me.ProcImages.TabIndex = 3
        Me.ProcImages.Text = "Images"
        Me.ProcImages.UseVisualStyleBackColor = True
        '
        'ImgCur
        '
        Me.ImgCur.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ImgCur.AutoSize = True
        Me.ImgCur.Enabled = False
        Me.ImgCur.Name = "ImgCur"
        Me.ImgCur.TabIndex = 4
        Me.ImgCur.Text = "Images at current size"
        Me.ImgCur.UseVisualStyleBackColor = True
        '
        'ImgMax
        '
        Me.ImgMax.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ImgMax.AutoSize = True
        Me.ImgMax.Enabled = False
        Me.ImgMax.Name = "ImgMax"
        Me.ImgMax.TabIndex = 5
        Me.ImgMax.Text = "Images at maximum size"
        Me.ImgMax.UseVisualStyleBackColor = True
        '
        'StaStr
        '
        Me.StaStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StrLbl, Me.StaLab})
        Me.StaStr.Name = "StaStr"
        Me.StaStr.SizingGrip = False
        Me.StaStr.TabIndex = 1
        '
        'StrLbl
        '
        Me.StrLbl.Name = "StrLbl"
        Me.StrLbl.Text = "Style File:"
        '
        'StaLab
        '
        Me.StaLab.Name = "StaLab"
        Me.StaLab.Spring = True
        Me.StaLab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PriStyleMan
        '
        Me.AcceptButton = Me.StySav
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(892, 662)
        Me.Controls.Add(Me.FrmLyo)
        Me.Controls.Add(Me.StaStr)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PriStyleMan"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Style Manager"
        Me.ColLyo.ResumeLayout(False)
        Me.ColLyo.PerformLayout()
        Me.ColFrm.ResumeLayout(False)
        Me.ColFrm.PerformLayout()
        Me.BakLyo.ResumeLayout(False)
        Me.BakLyo.PerformLayout()
        Me.BakFrm.ResumeLayout(False)
        Me.BakFrm.PerformLayout()
        Me.SizLyo.ResumeLayout(False)
        Me.SizLyo.PerformLayout()
        Me.SizFrm.ResumeLayout(False)
        Me.SizFrm.PerformLayout()
        Me.ShtLyo.ResumeLayout(False)
        Me.ShtLyo.PerformLayout()
        Me.SftFrm.ResumeLayout(False)
        Me.SftFrm.PerformLayout()
        Me.ProLyo.ResumeLayout(False)
        Me.ProLyo.PerformLayout()
        Me.ProFrm.ResumeLayout(False)
        Me.ProFrm.PerformLayout()
        Me.LinLyo.ResumeLayout(False)
        Me.LinLyo.PerformLayout()
        Me.LinFrm.ResumeLayout(False)
        Me.LinFrm.PerformLayout()
        Me.FntLyo.ResumeLayout(False)
        Me.FntLyo.PerformLayout()
        Me.FntFrm.ResumeLayout(False)
        Me.FntFrm.PerformLayout()
        Me.LayLyo.ResumeLayout(False)
        Me.LayLyo.PerformLayout()
        Me.LayFrm.ResumeLayout(False)
        Me.LayFrm.PerformLayout()
        Me.InsLyo.ResumeLayout(False)
        Me.InsLyo.PerformLayout()
        Me.InsFrm.ResumeLayout(False)
        Me.InsFrm.PerformLayout()
        Me.RgtLyo.ResumeLayout(False)
        Me.RgtLyo.PerformLayout()
        Me.MidLyo.ResumeLayout(False)
        Me.MidLyo.PerformLayout()
        Me.StyLyo.ResumeLayout(False)
        Me.StyLyo.PerformLayout()
        Me.StyFrm.ResumeLayout(False)
        Me.StyFrm.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.StaStr.ResumeLayout(False)
        Me.StaStr.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
