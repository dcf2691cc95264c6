<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class AppAbout
    Inherits System.Windows.Forms.Form

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel

    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents PrdNam As System.Windows.Forms.Label
    Friend WithEvents FilVer As System.Windows.Forms.Label
    Friend WithEvents ComNam As System.Windows.Forms.Label
    Friend WithEvents CpyWrt As System.Windows.Forms.Label

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'La méthode substituée Dispose du formulaire pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    ' Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    ' Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AppAbout))
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrdDes = New System.Windows.Forms.Label()
        Me.DllDat = New System.Windows.Forms.Label()
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.PrdNam = New System.Windows.Forms.Label()
        Me.FilVer = New System.Windows.Forms.Label()
        Me.CpyWrt = New System.Windows.Forms.Label()
        Me.ComNam = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.FrmLyo.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.PrdDes, 1, 5)
        Me.FrmLyo.Controls.Add(Me.DllDat, 1, 2)
        Me.FrmLyo.Controls.Add(Me.LogoPictureBox, 0, 0)
        Me.FrmLyo.Controls.Add(Me.PrdNam, 1, 0)
        Me.FrmLyo.Controls.Add(Me.FilVer, 1, 1)
        Me.FrmLyo.Controls.Add(Me.CpyWrt, 1, 3)
        Me.FrmLyo.Controls.Add(Me.ComNam, 1, 4)
        Me.FrmLyo.Controls.Add(Me.OKButton, 1, 6)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(6, 6)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 6
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(354, 176)
        Me.FrmLyo.TabIndex = 0
        '
        'PrdDes
        '
        Me.PrdDes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrdDes.Location = New System.Drawing.Point(138, 118)
        Me.PrdDes.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.PrdDes.MaximumSize = New System.Drawing.Size(0, 17)
        Me.PrdDes.Name = "PrdDes"
        Me.PrdDes.Size = New System.Drawing.Size(213, 17)
        Me.PrdDes.TabIndex = 2
        Me.PrdDes.Text = "Description"
        Me.PrdDes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DllDat
        '
        Me.DllDat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DllDat.Location = New System.Drawing.Point(138, 49)
        Me.DllDat.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.DllDat.MaximumSize = New System.Drawing.Size(0, 17)
        Me.DllDat.Name = "DllDat"
        Me.DllDat.Size = New System.Drawing.Size(213, 17)
        Me.DllDat.TabIndex = 1
        Me.DllDat.Text = "DateTime"
        Me.DllDat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LogoPictureBox.Image = CType(resources.GetObject("LogoPictureBox.Image"), System.Drawing.Image)
        Me.LogoPictureBox.Location = New System.Drawing.Point(3, 3)
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.FrmLyo.SetRowSpan(Me.LogoPictureBox, 6)
        Me.LogoPictureBox.Size = New System.Drawing.Size(126, 140)
        Me.LogoPictureBox.TabIndex = 0
        Me.LogoPictureBox.TabStop = False
        '
        'PrdNam
        '
        Me.PrdNam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrdNam.Location = New System.Drawing.Point(138, 3)
        Me.PrdNam.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.PrdNam.MaximumSize = New System.Drawing.Size(0, 17)
        Me.PrdNam.Name = "PrdNam"
        Me.PrdNam.Size = New System.Drawing.Size(213, 17)
        Me.PrdNam.TabIndex = 0
        Me.PrdNam.Text = "Product Name"
        Me.PrdNam.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FilVer
        '
        Me.FilVer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilVer.Location = New System.Drawing.Point(138, 26)
        Me.FilVer.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.FilVer.MaximumSize = New System.Drawing.Size(0, 17)
        Me.FilVer.Name = "FilVer"
        Me.FilVer.Size = New System.Drawing.Size(213, 17)
        Me.FilVer.TabIndex = 0
        Me.FilVer.Text = "Version"
        Me.FilVer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CpyWrt
        '
        Me.CpyWrt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CpyWrt.Location = New System.Drawing.Point(138, 72)
        Me.CpyWrt.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.CpyWrt.MaximumSize = New System.Drawing.Size(0, 17)
        Me.CpyWrt.Name = "CpyWrt"
        Me.CpyWrt.Size = New System.Drawing.Size(213, 17)
        Me.CpyWrt.TabIndex = 0
        Me.CpyWrt.Text = "Copyright"
        Me.CpyWrt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComNam
        '
        Me.ComNam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComNam.Location = New System.Drawing.Point(138, 95)
        Me.ComNam.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.ComNam.MaximumSize = New System.Drawing.Size(0, 17)
        Me.ComNam.Name = "ComNam"
        Me.ComNam.Size = New System.Drawing.Size(213, 17)
        Me.ComNam.TabIndex = 0
        Me.ComNam.Text = "Company Name"
        Me.ComNam.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OKButton.Location = New System.Drawing.Point(135, 149)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "&OK"
        '
        'AppAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.OKButton
        Me.ClientSize = New System.Drawing.Size(560, 188)
        Me.Controls.Add(Me.FrmLyo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AppAbout"
        Me.Padding = New System.Windows.Forms.Padding(6)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About ..."
        Me.FrmLyo.ResumeLayout(False)
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DllDat As System.Windows.Forms.Label
    Friend WithEvents PrdDes As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button

End Class
