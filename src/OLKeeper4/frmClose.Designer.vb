<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClose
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmClose))
        Me.cmdQuit = New System.Windows.Forms.Button()
        Me.cmdMinimize = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lbl = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdQuit
        '
        Me.cmdQuit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdQuit.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdQuit.Location = New System.Drawing.Point(110, 57)
        Me.cmdQuit.Name = "cmdQuit"
        Me.cmdQuit.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdQuit.Size = New System.Drawing.Size(90, 30)
        Me.cmdQuit.TabIndex = 2
        Me.cmdQuit.Tag = ""
        Me.cmdQuit.Text = "Beenden"
        Me.cmdQuit.UseVisualStyleBackColor = True
        '
        'cmdMinimize
        '
        Me.cmdMinimize.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMinimize.Location = New System.Drawing.Point(8, 57)
        Me.cmdMinimize.Name = "cmdMinimize"
        Me.cmdMinimize.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdMinimize.Size = New System.Drawing.Size(90, 30)
        Me.cmdMinimize.TabIndex = 1
        Me.cmdMinimize.Tag = ""
        Me.cmdMinimize.Text = "Minimieren"
        Me.cmdMinimize.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(210, 57)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdCancel.Size = New System.Drawing.Size(90, 30)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Tag = ""
        Me.cmdCancel.Text = "Abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lbl
        '
        Me.lbl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl.Location = New System.Drawing.Point(12, 9)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(282, 25)
        Me.lbl.TabIndex = 0
        Me.lbl.Text = "Do you want to close Outlook?"
        Me.lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmClose
        '
        Me.AcceptButton = Me.cmdMinimize
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(308, 92)
        Me.Controls.Add(Me.lbl)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdQuit)
        Me.Controls.Add(Me.cmdMinimize)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmClose"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = ""
        Me.Text = "Optionen"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdQuit As System.Windows.Forms.Button
    Friend WithEvents cmdMinimize As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lbl As System.Windows.Forms.Label
End Class
