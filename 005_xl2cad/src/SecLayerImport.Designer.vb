<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SecLayerImport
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
        Me.Accept = New System.Windows.Forms.Button()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelName = New System.Windows.Forms.Label()
        Me.LayDes = New System.Windows.Forms.ComboBox()
        Me.LayPst = New System.Windows.Forms.ComboBox()
        Me.LayPlt = New System.Windows.Forms.ComboBox()
        Me.LayTrn = New System.Windows.Forms.ComboBox()
        Me.LabelOn = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LayLwt = New System.Windows.Forms.ComboBox()
        Me.LayLtp = New System.Windows.Forms.ComboBox()
        Me.LayCol = New System.Windows.Forms.ComboBox()
        Me.LayLok = New System.Windows.Forms.ComboBox()
        Me.LayFrz = New System.Windows.Forms.ComboBox()
        Me.LayOnn = New System.Windows.Forms.ComboBox()
        Me.LayNam = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelFreeze = New System.Windows.Forms.Label()
        Me.LabelLock = New System.Windows.Forms.Label()
        Me.LabelColor = New System.Windows.Forms.Label()
        Me.LabelLtype = New System.Windows.Forms.Label()
        Me.LabelLwt = New System.Windows.Forms.Label()
        Me.LabelPlot = New System.Windows.Forms.Label()
        Me.LabelDesc = New System.Windows.Forms.Label()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.SprFrm = New System.Windows.Forms.GroupBox()
        Me.SprLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.RefLnk = New System.Windows.Forms.Button()
        Me.TotCols = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TotRows = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ProcSheet = New System.Windows.Forms.Label()
        Me.ProcFile = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.SprFrm.SuspendLayout()
        Me.SprLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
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
        Me.Accept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Accept.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Accept.Size = New System.Drawing.Size(82, 28)
        Me.Accept.TabIndex = 2
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmFrm.BackColor = System.Drawing.SystemColors.Control
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.PrmFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PrmFrm.Location = New System.Drawing.Point(3, 68)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 3)
        Me.PrmFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrmFrm.Size = New System.Drawing.Size(298, 325)
        Me.PrmFrm.TabIndex = 1
        Me.PrmFrm.TabStop = False
        Me.PrmFrm.Text = "Layer Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmLyo.ColumnCount = 2
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.Controls.Add(Me.LabelName, 0, 0)
        Me.PrmLyo.Controls.Add(Me.LayDes, 1, 10)
        Me.PrmLyo.Controls.Add(Me.LayPst, 1, 8)
        Me.PrmLyo.Controls.Add(Me.LayPlt, 1, 9)
        Me.PrmLyo.Controls.Add(Me.LayTrn, 1, 7)
        Me.PrmLyo.Controls.Add(Me.LabelOn, 0, 1)
        Me.PrmLyo.Controls.Add(Me.Label2, 0, 7)
        Me.PrmLyo.Controls.Add(Me.LayLwt, 1, 6)
        Me.PrmLyo.Controls.Add(Me.LayLtp, 1, 5)
        Me.PrmLyo.Controls.Add(Me.LayCol, 1, 4)
        Me.PrmLyo.Controls.Add(Me.LayLok, 1, 3)
        Me.PrmLyo.Controls.Add(Me.LayFrz, 1, 2)
        Me.PrmLyo.Controls.Add(Me.LayOnn, 1, 1)
        Me.PrmLyo.Controls.Add(Me.LayNam, 1, 0)
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 8)
        Me.PrmLyo.Controls.Add(Me.LabelFreeze, 0, 2)
        Me.PrmLyo.Controls.Add(Me.LabelLock, 0, 3)
        Me.PrmLyo.Controls.Add(Me.LabelColor, 0, 4)
        Me.PrmLyo.Controls.Add(Me.LabelLtype, 0, 5)
        Me.PrmLyo.Controls.Add(Me.LabelLwt, 0, 6)
        Me.PrmLyo.Controls.Add(Me.LabelPlot, 0, 9)
        Me.PrmLyo.Controls.Add(Me.LabelDesc, 0, 10)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(6, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 11
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.Size = New System.Drawing.Size(286, 306)
        Me.PrmLyo.TabIndex = 22
        '
        'LabelName
        '
        Me.LabelName.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelName.AutoSize = True
        Me.LabelName.BackColor = System.Drawing.SystemColors.Control
        Me.LabelName.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LabelName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelName.Location = New System.Drawing.Point(40, 7)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelName.Size = New System.Drawing.Size(38, 13)
        Me.LabelName.TabIndex = 9
        Me.LabelName.Text = "Name:"
        Me.LabelName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LayDes
        '
        Me.LayDes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayDes.BackColor = System.Drawing.SystemColors.Window
        Me.LayDes.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayDes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LayDes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayDes.Location = New System.Drawing.Point(84, 273)
        Me.LayDes.Name = "LayDes"
        Me.LayDes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayDes.Size = New System.Drawing.Size(199, 21)
        Me.LayDes.TabIndex = 8
        '
        'LayPst
        '
        Me.LayPst.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayPst.BackColor = System.Drawing.SystemColors.Window
        Me.LayPst.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayPst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LayPst.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayPst.Location = New System.Drawing.Point(84, 219)
        Me.LayPst.Name = "LayPst"
        Me.LayPst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayPst.Size = New System.Drawing.Size(199, 21)
        Me.LayPst.TabIndex = 18
        '
        'LayPlt
        '
        Me.LayPlt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayPlt.BackColor = System.Drawing.SystemColors.Window
        Me.LayPlt.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayPlt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LayPlt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayPlt.Location = New System.Drawing.Point(84, 246)
        Me.LayPlt.Name = "LayPlt"
        Me.LayPlt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayPlt.Size = New System.Drawing.Size(199, 21)
        Me.LayPlt.TabIndex = 7
        '
        'LayTrn
        '
        Me.LayTrn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayTrn.BackColor = System.Drawing.SystemColors.Window
        Me.LayTrn.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayTrn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LayTrn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayTrn.Location = New System.Drawing.Point(84, 192)
        Me.LayTrn.Name = "LayTrn"
        Me.LayTrn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayTrn.Size = New System.Drawing.Size(199, 21)
        Me.LayTrn.TabIndex = 20
        '
        'LabelOn
        '
        Me.LabelOn.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelOn.AutoSize = True
        Me.LabelOn.BackColor = System.Drawing.SystemColors.Control
        Me.LabelOn.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelOn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LabelOn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelOn.Location = New System.Drawing.Point(54, 34)
        Me.LabelOn.Name = "LabelOn"
        Me.LabelOn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelOn.Size = New System.Drawing.Size(24, 13)
        Me.LabelOn.TabIndex = 10
        Me.LabelOn.Text = "On:"
        Me.LabelOn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(3, 196)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(75, 13)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Transparency:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LayLwt
        '
        Me.LayLwt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayLwt.BackColor = System.Drawing.SystemColors.Window
        Me.LayLwt.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayLwt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LayLwt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayLwt.Location = New System.Drawing.Point(84, 165)
        Me.LayLwt.Name = "LayLwt"
        Me.LayLwt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayLwt.Size = New System.Drawing.Size(199, 21)
        Me.LayLwt.TabIndex = 6
        '
        'LayLtp
        '
        Me.LayLtp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayLtp.BackColor = System.Drawing.SystemColors.Window
        Me.LayLtp.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayLtp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LayLtp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayLtp.Location = New System.Drawing.Point(84, 138)
        Me.LayLtp.Name = "LayLtp"
        Me.LayLtp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayLtp.Size = New System.Drawing.Size(199, 21)
        Me.LayLtp.TabIndex = 5
        '
        'LayCol
        '
        Me.LayCol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayCol.BackColor = System.Drawing.SystemColors.Window
        Me.LayCol.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayCol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LayCol.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayCol.Location = New System.Drawing.Point(84, 111)
        Me.LayCol.Name = "LayCol"
        Me.LayCol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayCol.Size = New System.Drawing.Size(199, 21)
        Me.LayCol.TabIndex = 4
        '
        'LayLok
        '
        Me.LayLok.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayLok.BackColor = System.Drawing.SystemColors.Window
        Me.LayLok.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayLok.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LayLok.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayLok.Location = New System.Drawing.Point(84, 84)
        Me.LayLok.Name = "LayLok"
        Me.LayLok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayLok.Size = New System.Drawing.Size(199, 21)
        Me.LayLok.TabIndex = 3
        '
        'LayFrz
        '
        Me.LayFrz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayFrz.BackColor = System.Drawing.SystemColors.Window
        Me.LayFrz.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayFrz.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LayFrz.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayFrz.Location = New System.Drawing.Point(84, 57)
        Me.LayFrz.Name = "LayFrz"
        Me.LayFrz.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayFrz.Size = New System.Drawing.Size(199, 21)
        Me.LayFrz.TabIndex = 2
        '
        'LayOnn
        '
        Me.LayOnn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayOnn.BackColor = System.Drawing.SystemColors.Window
        Me.LayOnn.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayOnn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LayOnn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayOnn.Location = New System.Drawing.Point(84, 30)
        Me.LayOnn.Name = "LayOnn"
        Me.LayOnn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayOnn.Size = New System.Drawing.Size(199, 21)
        Me.LayOnn.TabIndex = 1
        '
        'LayNam
        '
        Me.LayNam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayNam.BackColor = System.Drawing.SystemColors.Window
        Me.LayNam.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayNam.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LayNam.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayNam.Location = New System.Drawing.Point(84, 3)
        Me.LayNam.Name = "LayNam"
        Me.LayNam.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayNam.Size = New System.Drawing.Size(199, 21)
        Me.LayNam.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(27, 223)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "PlotStyle:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelFreeze
        '
        Me.LabelFreeze.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelFreeze.AutoSize = True
        Me.LabelFreeze.BackColor = System.Drawing.SystemColors.Control
        Me.LabelFreeze.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelFreeze.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LabelFreeze.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelFreeze.Location = New System.Drawing.Point(36, 61)
        Me.LabelFreeze.Name = "LabelFreeze"
        Me.LabelFreeze.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelFreeze.Size = New System.Drawing.Size(42, 13)
        Me.LabelFreeze.TabIndex = 11
        Me.LabelFreeze.Text = "Freeze:"
        Me.LabelFreeze.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLock
        '
        Me.LabelLock.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelLock.AutoSize = True
        Me.LabelLock.BackColor = System.Drawing.SystemColors.Control
        Me.LabelLock.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelLock.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LabelLock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelLock.Location = New System.Drawing.Point(44, 88)
        Me.LabelLock.Name = "LabelLock"
        Me.LabelLock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelLock.Size = New System.Drawing.Size(34, 13)
        Me.LabelLock.TabIndex = 12
        Me.LabelLock.Text = "Lock:"
        Me.LabelLock.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelColor
        '
        Me.LabelColor.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelColor.AutoSize = True
        Me.LabelColor.BackColor = System.Drawing.SystemColors.Control
        Me.LabelColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LabelColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelColor.Location = New System.Drawing.Point(44, 115)
        Me.LabelColor.Name = "LabelColor"
        Me.LabelColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelColor.Size = New System.Drawing.Size(34, 13)
        Me.LabelColor.TabIndex = 13
        Me.LabelColor.Text = "Color:"
        Me.LabelColor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLtype
        '
        Me.LabelLtype.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelLtype.AutoSize = True
        Me.LabelLtype.BackColor = System.Drawing.SystemColors.Control
        Me.LabelLtype.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelLtype.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LabelLtype.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelLtype.Location = New System.Drawing.Point(28, 142)
        Me.LabelLtype.Name = "LabelLtype"
        Me.LabelLtype.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelLtype.Size = New System.Drawing.Size(50, 13)
        Me.LabelLtype.TabIndex = 14
        Me.LabelLtype.Text = "Linetype:"
        Me.LabelLtype.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLwt
        '
        Me.LabelLwt.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelLwt.AutoSize = True
        Me.LabelLwt.BackColor = System.Drawing.SystemColors.Control
        Me.LabelLwt.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelLwt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LabelLwt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelLwt.Location = New System.Drawing.Point(17, 169)
        Me.LabelLwt.Name = "LabelLwt"
        Me.LabelLwt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelLwt.Size = New System.Drawing.Size(61, 13)
        Me.LabelLwt.TabIndex = 15
        Me.LabelLwt.Text = "Lineweight:"
        Me.LabelLwt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPlot
        '
        Me.LabelPlot.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelPlot.AutoSize = True
        Me.LabelPlot.BackColor = System.Drawing.SystemColors.Control
        Me.LabelPlot.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelPlot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LabelPlot.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPlot.Location = New System.Drawing.Point(50, 250)
        Me.LabelPlot.Name = "LabelPlot"
        Me.LabelPlot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelPlot.Size = New System.Drawing.Size(28, 13)
        Me.LabelPlot.TabIndex = 17
        Me.LabelPlot.Text = "Plot:"
        Me.LabelPlot.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelDesc
        '
        Me.LabelDesc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelDesc.AutoSize = True
        Me.LabelDesc.BackColor = System.Drawing.SystemColors.Control
        Me.LabelDesc.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LabelDesc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelDesc.Location = New System.Drawing.Point(15, 276)
        Me.LabelDesc.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.LabelDesc.Name = "LabelDesc"
        Me.LabelDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelDesc.Size = New System.Drawing.Size(63, 13)
        Me.LabelDesc.TabIndex = 16
        Me.LabelDesc.Text = "Description:"
        Me.LabelDesc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        Me.Cancel.Location = New System.Drawing.Point(91, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(82, 28)
        Me.Cancel.TabIndex = 3
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'SprFrm
        '
        Me.SprFrm.AutoSize = False
        Me.SprFrm.BackColor = System.Drawing.SystemColors.Control
        Me.SprFrm.Controls.Add(Me.SprLyo)
        Me.SprFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SprFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SprFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SprFrm.Location = New System.Drawing.Point(3, 3)
        Me.SprFrm.Name = "SprFrm"
        Me.SprFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SprFrm.Size = New System.Drawing.Size(298, 59)
        Me.SprFrm.TabIndex = 0
        Me.SprFrm.TabStop = False
        Me.SprFrm.Text = "Active Spreadsheet"
        '
        'SprLyo
        '
        Me.SprLyo.AutoSize = True
        Me.SprLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SprLyo.ColumnCount = 7
        Me.SprLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SprLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SprLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SprLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SprLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.SprLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SprLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.SprLyo.Controls.Add(Me.RefLnk, 0, 0)
        Me.SprLyo.Controls.Add(Me.TotCols, 6, 1)
        Me.SprLyo.Controls.Add(Me.Label9, 5, 1)
        Me.SprLyo.Controls.Add(Me.TotRows, 4, 1)
        Me.SprLyo.Controls.Add(Me.Label8, 3, 1)
        Me.SprLyo.Controls.Add(Me.ProcSheet, 2, 1)
        Me.SprLyo.Controls.Add(Me.ProcFile, 2, 0)
        Me.SprLyo.Controls.Add(Me.Label6, 1, 1)
        Me.SprLyo.Controls.Add(Me.Label7, 1, 0)
        Me.SprLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SprLyo.Location = New System.Drawing.Point(3, 16)
        Me.SprLyo.Name = "SprLyo"
        Me.SprLyo.RowCount = 2
        Me.SprLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SprLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SprLyo.Size = New System.Drawing.Size(292, 40)
        Me.SprLyo.TabIndex = 31
        '
        'RefLnk
        '
        Me.RefLnk.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RefLnk.AutoSize = True
        Me.RefLnk.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.RefLnk.BackColor = System.Drawing.SystemColors.Control
        Me.RefLnk.Cursor = System.Windows.Forms.Cursors.Default
        Me.RefLnk.Font = New System.Drawing.Font("Wingdings", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.RefLnk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RefLnk.Location = New System.Drawing.Point(3, 3)
        Me.RefLnk.Name = "RefLnk"
        Me.RefLnk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SprLyo.SetRowSpan(Me.RefLnk, 2)
        Me.RefLnk.Size = New System.Drawing.Size(35, 34)
        Me.RefLnk.TabIndex = 99
        Me.RefLnk.TabStop = False
        Me.RefLnk.Text = ""
        Me.RefLnk.UseVisualStyleBackColor = True
        '
        'TotCols
        '
        Me.TotCols.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TotCols.AutoSize = True
        Me.TotCols.BackColor = System.Drawing.SystemColors.Control
        Me.TotCols.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TotCols.Cursor = System.Windows.Forms.Cursors.Default
        Me.TotCols.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TotCols.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TotCols.Location = New System.Drawing.Point(255, 22)
        Me.TotCols.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TotCols.Name = "TotCols"
        Me.TotCols.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotCols.Size = New System.Drawing.Size(34, 15)
        Me.TotCols.TabIndex = 29
        Me.TotCols.Text = "."
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(219, 23)
        Me.Label9.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(30, 13)
        Me.Label9.TabIndex = 28
        Me.Label9.Text = "Cols:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TotRows
        '
        Me.TotRows.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TotRows.AutoSize = True
        Me.TotRows.BackColor = System.Drawing.SystemColors.Control
        Me.TotRows.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TotRows.Cursor = System.Windows.Forms.Cursors.Default
        Me.TotRows.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TotRows.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TotRows.Location = New System.Drawing.Point(179, 22)
        Me.TotRows.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TotRows.Name = "TotRows"
        Me.TotRows.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotRows.Size = New System.Drawing.Size(34, 15)
        Me.TotRows.TabIndex = 27
        Me.TotRows.Text = "."
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(136, 23)
        Me.Label8.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(37, 13)
        Me.Label8.TabIndex = 26
        Me.Label8.Text = "Rows:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ProcSheet
        '
        Me.ProcSheet.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProcSheet.AutoSize = True
        Me.ProcSheet.BackColor = System.Drawing.SystemColors.Control
        Me.ProcSheet.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ProcSheet.Cursor = System.Windows.Forms.Cursors.Default
        Me.ProcSheet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ProcSheet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ProcSheet.Location = New System.Drawing.Point(88, 22)
        Me.ProcSheet.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.ProcSheet.Name = "ProcSheet"
        Me.ProcSheet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ProcSheet.Size = New System.Drawing.Size(42, 15)
        Me.ProcSheet.TabIndex = 25
        Me.ProcSheet.Text = "."
        '
        'ProcFile
        '
        Me.ProcFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProcFile.AutoSize = True
        Me.ProcFile.BackColor = System.Drawing.SystemColors.Control
        Me.ProcFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SprLyo.SetColumnSpan(Me.ProcFile, 5)
        Me.ProcFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.ProcFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ProcFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ProcFile.Location = New System.Drawing.Point(88, 2)
        Me.ProcFile.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.ProcFile.Name = "ProcFile"
        Me.ProcFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ProcFile.Size = New System.Drawing.Size(201, 15)
        Me.ProcFile.TabIndex = 24
        Me.ProcFile.Text = "."
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(44, 23)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(38, 13)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Sheet:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(56, 3)
        Me.Label7.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(26, 13)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "File:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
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
        Me.ShoHlp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShoHlp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShoHlp.Location = New System.Drawing.Point(179, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(82, 28)
        Me.ShoHlp.TabIndex = 4
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(20, 399)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(264, 34)
        Me.BtnLyo.TabIndex = 5
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.SprFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(304, 436)
        Me.FrmLyo.TabIndex = 6
        '
        'SecLayerImport
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = False
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(304, 436)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(320, 475)
        Me.Name = "SecLayerImport"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "XL2CAD Layer Import"
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.SprFrm.ResumeLayout(False)
        Me.SprFrm.PerformLayout()
        Me.SprLyo.ResumeLayout(False)
        Me.SprLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Public WithEvents LayNam As System.Windows.Forms.ComboBox
    Public WithEvents LayOnn As System.Windows.Forms.ComboBox
    Public WithEvents LayFrz As System.Windows.Forms.ComboBox
    Public WithEvents LayLok As System.Windows.Forms.ComboBox
    Public WithEvents LayCol As System.Windows.Forms.ComboBox
    Public WithEvents LayLtp As System.Windows.Forms.ComboBox
    Public WithEvents LayLwt As System.Windows.Forms.ComboBox
    Public WithEvents LayDes As System.Windows.Forms.ComboBox
    Public WithEvents LayPlt As System.Windows.Forms.ComboBox
    Public WithEvents LabelName As System.Windows.Forms.Label
    Public WithEvents LabelOn As System.Windows.Forms.Label
    Public WithEvents LabelFreeze As System.Windows.Forms.Label
    Public WithEvents LabelLock As System.Windows.Forms.Label
    Public WithEvents LabelColor As System.Windows.Forms.Label
    Public WithEvents LabelLtype As System.Windows.Forms.Label
    Public WithEvents LabelLwt As System.Windows.Forms.Label
    Public WithEvents LabelDesc As System.Windows.Forms.Label
    Public WithEvents LabelPlot As System.Windows.Forms.Label
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents SprFrm As System.Windows.Forms.GroupBox
    Public WithEvents RefLnk As System.Windows.Forms.Button
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents ProcFile As System.Windows.Forms.Label
    Public WithEvents ProcSheet As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents TotRows As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents TotCols As System.Windows.Forms.Label
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents LayTrn As System.Windows.Forms.ComboBox
    Public WithEvents LayPst As System.Windows.Forms.ComboBox
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SprLyo As System.Windows.Forms.TableLayoutPanel
End Class
