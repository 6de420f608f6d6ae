<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStamtavla
    Inherits System.Windows.Forms.Form

    'Dialogrutan överstiger Dispose för att rensa upp komponentlistan.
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

    'Krävs av Windows Form-designern
    Private components As System.ComponentModel.IContainer

    'OBS! Följande prcocedur krävs av Windows Form-designern
    'Den kan ändras genom att använda Windows Form-designern.  
    'Ändra inte den med kodredigeraren.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cboMaxGen = New System.Windows.Forms.ComboBox()
        Me.lblMaxGen = New System.Windows.Forms.Label()
        Me.chkCreateFile = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(96, 56)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = "Avbryt"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(15, 57)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 16
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cboMaxGen
        '
        Me.cboMaxGen.FormattingEnabled = True
        Me.cboMaxGen.Location = New System.Drawing.Point(157, 6)
        Me.cboMaxGen.Name = "cboMaxGen"
        Me.cboMaxGen.Size = New System.Drawing.Size(70, 21)
        Me.cboMaxGen.TabIndex = 15
        '
        'lblMaxGen
        '
        Me.lblMaxGen.AutoSize = True
        Me.lblMaxGen.Location = New System.Drawing.Point(12, 9)
        Me.lblMaxGen.Name = "lblMaxGen"
        Me.lblMaxGen.Size = New System.Drawing.Size(115, 13)
        Me.lblMaxGen.TabIndex = 14
        Me.lblMaxGen.Text = "Max antal generationer"
        '
        'chkCreateFile
        '
        Me.chkCreateFile.AutoSize = True
        Me.chkCreateFile.Location = New System.Drawing.Point(15, 33)
        Me.chkCreateFile.Name = "chkCreateFile"
        Me.chkCreateFile.Size = New System.Drawing.Size(100, 17)
        Me.chkCreateFile.TabIndex = 18
        Me.chkCreateFile.Text = "Skapa HTML-fil"
        Me.chkCreateFile.UseVisualStyleBackColor = True
        '
        'frmStamtavla
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(246, 91)
        Me.Controls.Add(Me.chkCreateFile)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cboMaxGen)
        Me.Controls.Add(Me.lblMaxGen)
        Me.Name = "frmStamtavla"
        Me.Text = "frmStamtavla"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cboMaxGen As System.Windows.Forms.ComboBox
    Friend WithEvents lblMaxGen As System.Windows.Forms.Label
    Friend WithEvents chkCreateFile As System.Windows.Forms.CheckBox
End Class
