<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStamtabell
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
        Me.chkCreateFile = New System.Windows.Forms.CheckBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.chkIncludeDescription = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkCreateFile
        '
        Me.chkCreateFile.AutoSize = True
        Me.chkCreateFile.Location = New System.Drawing.Point(12, 12)
        Me.chkCreateFile.Name = "chkCreateFile"
        Me.chkCreateFile.Size = New System.Drawing.Size(100, 17)
        Me.chkCreateFile.TabIndex = 0
        Me.chkCreateFile.Text = "Skapa HTML-fil"
        Me.chkCreateFile.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(93, 57)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Avbryt"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(12, 58)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'chkIncludeDescription
        '
        Me.chkIncludeDescription.AutoSize = True
        Me.chkIncludeDescription.Location = New System.Drawing.Point(12, 35)
        Me.chkIncludeDescription.Name = "chkIncludeDescription"
        Me.chkIncludeDescription.Size = New System.Drawing.Size(135, 17)
        Me.chkIncludeDescription.TabIndex = 6
        Me.chkIncludeDescription.Text = "Inkludera anteckningar"
        Me.chkIncludeDescription.UseVisualStyleBackColor = True
        '
        'frmStamtabell
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(225, 96)
        Me.Controls.Add(Me.chkIncludeDescription)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkCreateFile)
        Me.Name = "frmStamtabell"
        Me.Text = "frmStamtabell"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkCreateFile As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkIncludeDescription As System.Windows.Forms.CheckBox
End Class
