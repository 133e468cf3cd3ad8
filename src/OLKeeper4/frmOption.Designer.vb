<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOption
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOption))
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.gb0 = New System.Windows.Forms.GroupBox()
        Me.optQuit0 = New System.Windows.Forms.RadioButton()
        Me.optAsk0 = New System.Windows.Forms.RadioButton()
        Me.optMinimize0 = New System.Windows.Forms.RadioButton()
        Me.gb1 = New System.Windows.Forms.GroupBox()
        Me.optQuit1 = New System.Windows.Forms.RadioButton()
        Me.optAsk1 = New System.Windows.Forms.RadioButton()
        Me.optMinimize1 = New System.Windows.Forms.RadioButton()
        Me.gb0.SuspendLayout()
        Me.gb1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(348, 174)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdCancel.Size = New System.Drawing.Size(90, 30)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Tag = ""
        Me.cmdCancel.Text = "Abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(252, 174)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdOK.Size = New System.Drawing.Size(90, 30)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Tag = ""
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'gb0
        '
        Me.gb0.Controls.Add(Me.optQuit0)
        Me.gb0.Controls.Add(Me.optAsk0)
        Me.gb0.Controls.Add(Me.optMinimize0)
        Me.gb0.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gb0.Location = New System.Drawing.Point(12, 12)
        Me.gb0.Name = "gb0"
        Me.gb0.Size = New System.Drawing.Size(426, 66)
        Me.gb0.TabIndex = 0
        Me.gb0.TabStop = False
        Me.gb0.Tag = ""
        Me.gb0.Text = "Bei Klick auf Beenden"
        '
        'optQuit0
        '
        Me.optQuit0.Location = New System.Drawing.Point(286, 31)
        Me.optQuit0.Name = "optQuit0"
        Me.optQuit0.Size = New System.Drawing.Size(134, 18)
        Me.optQuit0.TabIndex = 3
        Me.optQuit0.TabStop = True
        Me.optQuit0.Text = "Outlook beenden"
        Me.optQuit0.UseVisualStyleBackColor = True
        '
        'optAsk0
        '
        Me.optAsk0.Location = New System.Drawing.Point(171, 31)
        Me.optAsk0.Name = "optAsk0"
        Me.optAsk0.Size = New System.Drawing.Size(97, 18)
        Me.optAsk0.TabIndex = 2
        Me.optAsk0.TabStop = True
        Me.optAsk0.Text = "Nachfragen"
        Me.optAsk0.UseVisualStyleBackColor = True
        '
        'optMinimize0
        '
        Me.optMinimize0.Location = New System.Drawing.Point(6, 31)
        Me.optMinimize0.Name = "optMinimize0"
        Me.optMinimize0.Size = New System.Drawing.Size(145, 18)
        Me.optMinimize0.TabIndex = 1
        Me.optMinimize0.TabStop = True
        Me.optMinimize0.Text = "Fenster minimieren"
        Me.optMinimize0.UseVisualStyleBackColor = True
        '
        'gb1
        '
        Me.gb1.Controls.Add(Me.optQuit1)
        Me.gb1.Controls.Add(Me.optAsk1)
        Me.gb1.Controls.Add(Me.optMinimize1)
        Me.gb1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gb1.Location = New System.Drawing.Point(12, 90)
        Me.gb1.Name = "gb1"
        Me.gb1.Size = New System.Drawing.Size(426, 66)
        Me.gb1.TabIndex = 4
        Me.gb1.TabStop = False
        Me.gb1.Tag = ""
        Me.gb1.Text = "Bei Klick aufs Kreuz oben rechts"
        '
        'optQuit1
        '
        Me.optQuit1.Location = New System.Drawing.Point(286, 31)
        Me.optQuit1.Name = "optQuit1"
        Me.optQuit1.Size = New System.Drawing.Size(134, 18)
        Me.optQuit1.TabIndex = 7
        Me.optQuit1.TabStop = True
        Me.optQuit1.Text = "Outlook beenden"
        Me.optQuit1.UseVisualStyleBackColor = True
        '
        'optAsk1
        '
        Me.optAsk1.Location = New System.Drawing.Point(171, 31)
        Me.optAsk1.Name = "optAsk1"
        Me.optAsk1.Size = New System.Drawing.Size(97, 18)
        Me.optAsk1.TabIndex = 6
        Me.optAsk1.TabStop = True
        Me.optAsk1.Text = "Nachfragen"
        Me.optAsk1.UseVisualStyleBackColor = True
        '
        'optMinimize1
        '
        Me.optMinimize1.Location = New System.Drawing.Point(6, 31)
        Me.optMinimize1.Name = "optMinimize1"
        Me.optMinimize1.Size = New System.Drawing.Size(145, 18)
        Me.optMinimize1.TabIndex = 5
        Me.optMinimize1.TabStop = True
        Me.optMinimize1.Text = "Fenster minimieren"
        Me.optMinimize1.UseVisualStyleBackColor = True
        '
        'frmOption
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(451, 208)
        Me.Controls.Add(Me.gb1)
        Me.Controls.Add(Me.gb0)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOption"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = ""
        Me.Text = "Optionen"
        Me.gb0.ResumeLayout(False)
        Me.gb1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents gb0 As System.Windows.Forms.GroupBox
    Friend WithEvents optQuit0 As System.Windows.Forms.RadioButton
    Friend WithEvents optAsk0 As System.Windows.Forms.RadioButton
    Friend WithEvents optMinimize0 As System.Windows.Forms.RadioButton
    Friend WithEvents gb1 As System.Windows.Forms.GroupBox
    Friend WithEvents optQuit1 As System.Windows.Forms.RadioButton
    Friend WithEvents optAsk1 As System.Windows.Forms.RadioButton
    Friend WithEvents optMinimize1 As System.Windows.Forms.RadioButton
End Class
