<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrideTorLicenseForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrideTorLicenseForm))
        Me.img = New System.Windows.Forms.PictureBox()
        Me.lblLicense = New System.Windows.Forms.Label()
        Me.lblProductVersion = New System.Windows.Forms.Label()
        Me.lblProductName = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pnLicensee = New System.Windows.Forms.Panel()
        Me.lblLicensee = New System.Windows.Forms.Label()
        Me.txtLicensee = New System.Windows.Forms.TextBox()
        Me.cmdBuy = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdInstall = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.pnMsg = New System.Windows.Forms.Panel()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.OpenFile = New System.Windows.Forms.OpenFileDialog()
        CType(Me.img, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnLicensee.SuspendLayout()
        Me.pnMsg.SuspendLayout()
        Me.SuspendLayout()
        '
        'img
        '
        Me.img.Cursor = System.Windows.Forms.Cursors.Hand
        Me.img.Image = CType(resources.GetObject("img.Image"), System.Drawing.Image)
        Me.img.Location = New System.Drawing.Point(11, 12)
        Me.img.Name = "img"
        Me.img.Size = New System.Drawing.Size(90, 36)
        Me.img.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.img.TabIndex = 16
        Me.img.TabStop = False
        '
        'lblLicense
        '
        Me.lblLicense.Font = New System.Drawing.Font("Verdana", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicense.ForeColor = System.Drawing.Color.Brown
        Me.lblLicense.Location = New System.Drawing.Point(107, 54)
        Me.lblLicense.Name = "lblLicense"
        Me.lblLicense.Size = New System.Drawing.Size(282, 16)
        Me.lblLicense.TabIndex = 18
        Me.lblLicense.Text = "Anzahl Lizenzen: 2"
        Me.lblLicense.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblLicense.UseMnemonic = False
        '
        'lblProductVersion
        '
        Me.lblProductVersion.Font = New System.Drawing.Font("Verdana", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProductVersion.ForeColor = System.Drawing.Color.Brown
        Me.lblProductVersion.Location = New System.Drawing.Point(107, 32)
        Me.lblProductVersion.Name = "lblProductVersion"
        Me.lblProductVersion.Size = New System.Drawing.Size(282, 16)
        Me.lblProductVersion.TabIndex = 17
        Me.lblProductVersion.Text = "Version: 4.0.1000.1000 (32-bit)"
        Me.lblProductVersion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblProductVersion.UseMnemonic = False
        '
        'lblProductName
        '
        Me.lblProductName.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProductName.ForeColor = System.Drawing.Color.Brown
        Me.lblProductName.Location = New System.Drawing.Point(107, 15)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.Size = New System.Drawing.Size(282, 17)
        Me.lblProductName.TabIndex = 15
        Me.lblProductName.Text = "Category-Manager 4.0 Enterprise"
        Me.lblProductName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblProductName.UseMnemonic = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Gainsboro
        Me.PictureBox1.Location = New System.Drawing.Point(11, 76)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(380, 2)
        Me.PictureBox1.TabIndex = 19
        Me.PictureBox1.TabStop = False
        '
        'pnLicensee
        '
        Me.pnLicensee.Controls.Add(Me.lblLicensee)
        Me.pnLicensee.Controls.Add(Me.txtLicensee)
        Me.pnLicensee.Location = New System.Drawing.Point(12, 86)
        Me.pnLicensee.Name = "pnLicensee"
        Me.pnLicensee.Size = New System.Drawing.Size(380, 90)
        Me.pnLicensee.TabIndex = 20
        '
        'lblLicensee
        '
        Me.lblLicensee.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblLicensee.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicensee.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblLicensee.Location = New System.Drawing.Point(0, 0)
        Me.lblLicensee.Name = "lblLicensee"
        Me.lblLicensee.Size = New System.Drawing.Size(186, 14)
        Me.lblLicensee.TabIndex = 13
        Me.lblLicensee.Text = "Diese Software ist lizenziert für:"
        Me.lblLicensee.UseMnemonic = False
        '
        'txtLicensee
        '
        Me.txtLicensee.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtLicensee.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicensee.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtLicensee.Location = New System.Drawing.Point(0, 20)
        Me.txtLicensee.Multiline = True
        Me.txtLicensee.Name = "txtLicensee"
        Me.txtLicensee.ReadOnly = True
        Me.txtLicensee.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLicensee.Size = New System.Drawing.Size(380, 68)
        Me.txtLicensee.TabIndex = 14
        '
        'cmdBuy
        '
        Me.cmdBuy.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdBuy.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdBuy.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBuy.Location = New System.Drawing.Point(12, 191)
        Me.cmdBuy.Name = "cmdBuy"
        Me.cmdBuy.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdBuy.Size = New System.Drawing.Size(90, 30)
        Me.cmdBuy.TabIndex = 16
        Me.cmdBuy.Tag = ""
        Me.cmdBuy.Text = "&Kaufen"
        Me.cmdBuy.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdClose.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.Location = New System.Drawing.Point(301, 191)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdClose.Size = New System.Drawing.Size(90, 30)
        Me.cmdClose.TabIndex = 19
        Me.cmdClose.Tag = ""
        Me.cmdClose.Text = "&Schließen"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdInstall
        '
        Me.cmdInstall.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdInstall.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInstall.Location = New System.Drawing.Point(108, 191)
        Me.cmdInstall.Name = "cmdInstall"
        Me.cmdInstall.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdInstall.Size = New System.Drawing.Size(90, 30)
        Me.cmdInstall.TabIndex = 17
        Me.cmdInstall.Tag = ""
        Me.cmdInstall.Text = "&Installieren"
        Me.cmdInstall.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdHelp.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdHelp.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(204, 191)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdHelp.Size = New System.Drawing.Size(90, 30)
        Me.cmdHelp.TabIndex = 18
        Me.cmdHelp.Tag = ""
        Me.cmdHelp.Text = "&Hilfe"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'pnMsg
        '
        Me.pnMsg.Controls.Add(Me.lblMsg)
        Me.pnMsg.Location = New System.Drawing.Point(12, 86)
        Me.pnMsg.Name = "pnMsg"
        Me.pnMsg.Padding = New System.Windows.Forms.Padding(1)
        Me.pnMsg.Size = New System.Drawing.Size(380, 90)
        Me.pnMsg.TabIndex = 23
        '
        'lblMsg
        '
        Me.lblMsg.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblMsg.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsg.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblMsg.Location = New System.Drawing.Point(2, 0)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(376, 88)
        Me.lblMsg.TabIndex = 14
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblMsg.UseMnemonic = False
        '
        'OpenFile
        '
        Me.OpenFile.FileName = "OpenFileDialog1"
        '
        'PrideTorLicenseForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(403, 229)
        Me.Controls.Add(Me.pnMsg)
        Me.Controls.Add(Me.cmdBuy)
        Me.Controls.Add(Me.pnLicensee)
        Me.Controls.Add(Me.img)
        Me.Controls.Add(Me.lblLicense)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdInstall)
        Me.Controls.Add(Me.lblProductVersion)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.lblProductName)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "PrideTorLicenseForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = ""
        Me.Text = "Category-Manager - Lizenzverwaltung"
        Me.TopMost = True
        CType(Me.img, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnLicensee.ResumeLayout(False)
        Me.pnLicensee.PerformLayout()
        Me.pnMsg.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents img As System.Windows.Forms.PictureBox
    Friend WithEvents lblLicense As System.Windows.Forms.Label
    Friend WithEvents lblProductVersion As System.Windows.Forms.Label
    Friend WithEvents lblProductName As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents pnLicensee As System.Windows.Forms.Panel
    Friend WithEvents lblLicensee As System.Windows.Forms.Label
    Friend WithEvents txtLicensee As System.Windows.Forms.TextBox
    Friend WithEvents cmdBuy As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdInstall As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents pnMsg As System.Windows.Forms.Panel
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents OpenFile As System.Windows.Forms.OpenFileDialog

End Class
