Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.IO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SecBulkExport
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
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.AddClr = New System.Windows.Forms.Button()
        Me.SavLst = New System.Windows.Forms.Button()
        Me.TopFrm = New System.Windows.Forms.GroupBox()
        Me.PrcLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.FilCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IncSub = New System.Windows.Forms.CheckBox()
        Me.AddLst = New System.Windows.Forms.Button()
        Me.AddFol = New System.Windows.Forms.Button()
        Me.AddFil = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.TopFrm.SuspendLayout()
        Me.PrcLyo.SuspendLayout()
        CType(Me.PrcGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'AddClr
        '
        Me.AddClr.AutoSize = True
        Me.AddClr.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AddClr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddClr.Location = New System.Drawing.Point(267, 0)
        Me.AddClr.Margin = New System.Windows.Forms.Padding(3, 0, 3, 1)
        Me.AddClr.Name = "AddClr"
        Me.AddClr.Size = New System.Drawing.Size(80, 23)
        Me.AddClr.TabIndex = 1
        Me.AddClr.Text = "Clear"
        Me.AddClr.UseVisualStyleBackColor = True
        '
        'SavLst
        '
        Me.SavLst.AutoSize = True
        Me.SavLst.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SavLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SavLst.Location = New System.Drawing.Point(267, 119)
        Me.SavLst.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.SavLst.Name = "SavLst"
        Me.SavLst.Size = New System.Drawing.Size(80, 23)
        Me.SavLst.TabIndex = 6
        Me.SavLst.Text = "Save List ..."
        Me.SavLst.UseVisualStyleBackColor = True
        '
        'TopFrm
        '
        Me.TopFrm.AutoSize = True
        Me.TopFrm.Controls.Add(Me.PrcLyo)
        Me.TopFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopFrm.Location = New System.Drawing.Point(3, 3)
        Me.TopFrm.Name = "TopFrm"
        Me.TopFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.TopFrm.Size = New System.Drawing.Size(362, 177)
        Me.TopFrm.TabIndex = 0
        Me.TopFrm.TabStop = False
        Me.TopFrm.Text = "Process Files"
        '
        'PrcLyo
        '
        Me.PrcLyo.AutoSize = True
        Me.PrcLyo.ColumnCount = 2
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrcLyo.Controls.Add(Me.SavLst, 1, 5)
        Me.PrcLyo.Controls.Add(Me.PrcGrd, 0, 0)
        Me.PrcLyo.Controls.Add(Me.AddClr, 1, 0)
        Me.PrcLyo.Controls.Add(Me.IncSub, 1, 4)
        Me.PrcLyo.Controls.Add(Me.AddLst, 1, 2)
        Me.PrcLyo.Controls.Add(Me.AddFol, 1, 3)
        Me.PrcLyo.Controls.Add(Me.AddFil, 1, 1)
        Me.PrcLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcLyo.Location = New System.Drawing.Point(6, 19)
        Me.PrcLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.PrcLyo.Name = "PrcLyo"
        Me.PrcLyo.RowCount = 7
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrcLyo.Size = New System.Drawing.Size(350, 152)
        Me.PrcLyo.TabIndex = 24
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowDrop = True
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrcGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FilCol, Me.ResCol})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.PrcGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PrcGrd.Location = New System.Drawing.Point(3, 0)
        Me.PrcGrd.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.PrcGrd.MultiSelect = False
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.ReadOnly = True
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowHeadersWidth = 18
        Me.PrcLyo.SetRowSpan(Me.PrcGrd, 7)
        Me.PrcGrd.RowTemplate.Height = 18
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(258, 152)
        Me.PrcGrd.TabIndex = 7
        '
        'FilCol
        '
        Me.FilCol.FillWeight = 199.2745!
        Me.FilCol.HeaderText = "File Name"
        Me.FilCol.Name = "FilCol"
        Me.FilCol.ReadOnly = True
        '
        'ResCol
        '
        Me.ResCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ResCol.FillWeight = 116.0657!
        Me.ResCol.HeaderText = "Results"
        Me.ResCol.Name = "ResCol"
        Me.ResCol.ReadOnly = True
        Me.ResCol.Width = 67
        '
        'IncSub
        '
        Me.IncSub.AutoSize = True
        Me.IncSub.Dock = System.Windows.Forms.DockStyle.Fill
        Me.IncSub.Location = New System.Drawing.Point(267, 100)
        Me.IncSub.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.IncSub.Name = "IncSub"
        Me.IncSub.Size = New System.Drawing.Size(80, 17)
        Me.IncSub.TabIndex = 5
        Me.IncSub.Text = "Subfolders"
        Me.IncSub.UseVisualStyleBackColor = True
        '
        'AddLst
        '
        Me.AddLst.AutoSize = True
        Me.AddLst.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AddLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddLst.Location = New System.Drawing.Point(267, 50)
        Me.AddLst.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.AddLst.Name = "AddLst"
        Me.AddLst.Size = New System.Drawing.Size(80, 23)
        Me.AddLst.TabIndex = 2
        Me.AddLst.Text = "Add List ..."
        Me.AddLst.UseVisualStyleBackColor = True
        '
        'AddFol
        '
        Me.AddFol.AutoSize = True
        Me.AddFol.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AddFol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddFol.Location = New System.Drawing.Point(267, 75)
        Me.AddFol.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.AddFol.Name = "AddFol"
        Me.AddFol.Size = New System.Drawing.Size(80, 23)
        Me.AddFol.TabIndex = 4
        Me.AddFol.Text = "Add Folder ..."
        Me.AddFol.UseVisualStyleBackColor = True
        '
        'AddFil
        '
        Me.AddFil.AutoSize = True
        Me.AddFil.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AddFil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddFil.Location = New System.Drawing.Point(267, 25)
        Me.AddFil.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.AddFil.Name = "AddFil"
        Me.AddFil.Size = New System.Drawing.Size(80, 23)
        Me.AddFil.TabIndex = 3
        Me.AddFil.Text = "Add Files ..."
        Me.AddFil.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.TopFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(2, 2)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(368, 225)
        Me.FrmLyo.TabIndex = 23
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.BtnLyo.Controls.Add(Me.Cancel, 0, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(56, 186)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(256, 36)
        Me.BtnLyo.TabIndex = 16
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
        Me.Cancel.Location = New System.Drawing.Point(88, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(79, 30)
        Me.Cancel.TabIndex = 2
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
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
        Me.ShoHlp.Location = New System.Drawing.Point(173, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(80, 30)
        Me.ShoHlp.TabIndex = 1
        Me.ShoHlp.Text = "&Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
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
        Me.Accept.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Accept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Accept.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Accept.Size = New System.Drawing.Size(79, 30)
        Me.Accept.TabIndex = 0
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'SecBulkExport
        '
        Me.ClientSize = New System.Drawing.Size(372, 229)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(380, 260)
        Me.Name = "SecBulkExport"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "XL2CAD Bulk Attribute Export"
        Me.TopFrm.ResumeLayout(False)
        Me.TopFrm.PerformLayout()
        Me.PrcLyo.ResumeLayout(False)
        Me.PrcLyo.PerformLayout()
        CType(Me.PrcGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AddClr As Button
    Friend WithEvents SavLst As Button
    Friend WithEvents AddLst As Button
    Friend WithEvents IncSub As CheckBox
    Friend WithEvents AddFil As Button
    Friend WithEvents AddFol As Button
    Friend WithEvents TopFrm As GroupBox
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents PrcGrd As DataGridView
    Friend WithEvents PrcLyo As TableLayoutPanel
    Friend WithEvents FilCol As DataGridViewTextBoxColumn
    Friend WithEvents ResCol As DataGridViewTextBoxColumn
    Friend WithEvents BtnLyo As TableLayoutPanel
    Public WithEvents Cancel As Button
    Public WithEvents ShoHlp As Button
    Public WithEvents Accept As Button
End Class
