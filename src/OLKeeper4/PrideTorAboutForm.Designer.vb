<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrideTorAboutForm
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrideTorAboutForm))
        Me.img = New System.Windows.Forms.PictureBox()
        Me.lblProductName = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.lblLegal = New System.Windows.Forms.Label()
        Me.lblEula = New System.Windows.Forms.Label()
        Me.txtEula = New System.Windows.Forms.TextBox()
        CType(Me.img, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'img
        '
        Me.img.Cursor = System.Windows.Forms.Cursors.Hand
        Me.img.Image = CType(resources.GetObject("img.Image"), System.Drawing.Image)
        Me.img.Location = New System.Drawing.Point(8, 9)
        Me.img.Name = "img"
        Me.img.Size = New System.Drawing.Size(90, 36)
        Me.img.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.img.TabIndex = 0
        Me.img.TabStop = False
        '
        'lblProductName
        '
        Me.lblProductName.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProductName.ForeColor = System.Drawing.Color.Brown
        Me.lblProductName.Location = New System.Drawing.Point(108, 9)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.Size = New System.Drawing.Size(349, 36)
        Me.lblProductName.TabIndex = 0
        Me.lblProductName.Text = "Category-Manager 4.0 Enterprise (4.0.1000.1000) 32-bit"
        Me.lblProductName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblProductName.UseMnemonic = False
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdClose.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.Location = New System.Drawing.Point(363, 309)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdClose.Size = New System.Drawing.Size(90, 30)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Tag = ""
        Me.cmdClose.Text = "&OK"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'lblLegal
        '
        Me.lblLegal.Font = New System.Drawing.Font("Verdana", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLegal.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.lblLegal.Location = New System.Drawing.Point(8, 246)
        Me.lblLegal.Name = "lblLegal"
        Me.lblLegal.Size = New System.Drawing.Size(445, 60)
        Me.lblLegal.TabIndex = 3
        Me.lblLegal.Text = resources.GetString("lblLegal.Text")
        Me.lblLegal.UseMnemonic = False
        '
        'lblEula
        '
        Me.lblEula.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEula.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.lblEula.Location = New System.Drawing.Point(8, 69)
        Me.lblEula.Name = "lblEula"
        Me.lblEula.Size = New System.Drawing.Size(240, 13)
        Me.lblEula.TabIndex = 1
        Me.lblEula.Text = "Software License Terms"
        Me.lblEula.UseMnemonic = False
        '
        'txtEula
        '
        Me.txtEula.BackColor = System.Drawing.Color.White
        Me.txtEula.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEula.Location = New System.Drawing.Point(8, 85)
        Me.txtEula.Multiline = True
        Me.txtEula.Name = "txtEula"
        Me.txtEula.ReadOnly = True
        Me.txtEula.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtEula.Size = New System.Drawing.Size(445, 147)
        Me.txtEula.TabIndex = 2
        '
        'PrideTorAboutForm
        '
        Me.AcceptButton = Me.cmdClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(461, 341)
        Me.Controls.Add(Me.txtEula)
        Me.Controls.Add(Me.lblEula)
        Me.Controls.Add(Me.lblLegal)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblProductName)
        Me.Controls.Add(Me.img)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "PrideTorAboutForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = ""
        Me.Text = "frmAbout"
        Me.TopMost = True
        CType(Me.img, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents img As System.Windows.Forms.PictureBox
    Friend WithEvents lblProductName As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lblLegal As System.Windows.Forms.Label
    Friend WithEvents lblEula As System.Windows.Forms.Label
    Friend WithEvents txtEula As System.Windows.Forms.TextBox

End Class
