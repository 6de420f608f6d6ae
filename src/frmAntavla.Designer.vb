<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAntavla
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
        Me.cboMaxGen = New System.Windows.Forms.ComboBox()
        Me.lblMaxGen = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.rbBlackWhite = New System.Windows.Forms.RadioButton()
        Me.rbColor = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'cboMaxGen
        '
        Me.cboMaxGen.FormattingEnabled = True
        Me.cboMaxGen.Location = New System.Drawing.Point(157, 6)
        Me.cboMaxGen.Name = "cboMaxGen"
        Me.cboMaxGen.Size = New System.Drawing.Size(70, 21)
        Me.cboMaxGen.TabIndex = 11
        '
        'lblMaxGen
        '
        Me.lblMaxGen.AutoSize = True
        Me.lblMaxGen.Location = New System.Drawing.Point(12, 9)
        Me.lblMaxGen.Name = "lblMaxGen"
        Me.lblMaxGen.Size = New System.Drawing.Size(115, 13)
        Me.lblMaxGen.TabIndex = 10
        Me.lblMaxGen.Text = "Max antal generationer"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(96, 62)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 13
        Me.cmdCancel.Text = "Avbryt"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(15, 63)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 12
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'rbBlackWhite
        '
        Me.rbBlackWhite.AutoSize = True
        Me.rbBlackWhite.Checked = True
        Me.rbBlackWhite.Location = New System.Drawing.Point(15, 40)
        Me.rbBlackWhite.Name = "rbBlackWhite"
        Me.rbBlackWhite.Size = New System.Drawing.Size(66, 17)
        Me.rbBlackWhite.TabIndex = 15
        Me.rbBlackWhite.TabStop = True
        Me.rbBlackWhite.Text = "Svart/vit"
        Me.rbBlackWhite.UseVisualStyleBackColor = True
        '
        'rbColor
        '
        Me.rbColor.AutoSize = True
        Me.rbColor.Location = New System.Drawing.Point(111, 40)
        Me.rbColor.Name = "rbColor"
        Me.rbColor.Size = New System.Drawing.Size(46, 17)
        Me.rbColor.TabIndex = 16
        Me.rbColor.TabStop = True
        Me.rbColor.Text = "Färg"
        Me.rbColor.UseVisualStyleBackColor = True
        '
        'frmAntavla
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(255, 97)
        Me.Controls.Add(Me.rbColor)
        Me.Controls.Add(Me.rbBlackWhite)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cboMaxGen)
        Me.Controls.Add(Me.lblMaxGen)
        Me.Name = "frmAntavla"
        Me.Text = "frmAntavla"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cboMaxGen As ComboBox
    Friend WithEvents lblMaxGen As Label
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents rbBlackWhite As RadioButton
    Friend WithEvents rbColor As RadioButton
End Class
