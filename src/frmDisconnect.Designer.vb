<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDisconnect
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
        Me.lblProband = New System.Windows.Forms.Label()
        Me.lvwRelatives = New System.Windows.Forms.ListView()
        Me.btnRemoveRelation = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblProband
        '
        Me.lblProband.AutoSize = True
        Me.lblProband.Location = New System.Drawing.Point(12, 9)
        Me.lblProband.Name = "lblProband"
        Me.lblProband.Size = New System.Drawing.Size(47, 13)
        Me.lblProband.TabIndex = 0
        Me.lblProband.Text = "Proband"
        '
        'lvwRelatives
        '
        Me.lvwRelatives.HideSelection = False
        Me.lvwRelatives.Location = New System.Drawing.Point(15, 25)
        Me.lvwRelatives.Name = "lvwRelatives"
        Me.lvwRelatives.Size = New System.Drawing.Size(419, 335)
        Me.lvwRelatives.TabIndex = 1
        Me.lvwRelatives.UseCompatibleStateImageBehavior = False
        '
        'btnRemoveRelation
        '
        Me.btnRemoveRelation.Location = New System.Drawing.Point(440, 25)
        Me.btnRemoveRelation.Name = "btnRemoveRelation"
        Me.btnRemoveRelation.Size = New System.Drawing.Size(192, 36)
        Me.btnRemoveRelation.TabIndex = 2
        Me.btnRemoveRelation.Text = "Ta bort relation"
        Me.btnRemoveRelation.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(440, 67)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(192, 36)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Stäng"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmDisconnect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnRemoveRelation)
        Me.Controls.Add(Me.lvwRelatives)
        Me.Controls.Add(Me.lblProband)
        Me.Name = "frmDisconnect"
        Me.Text = "frmDisconnect"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblProband As Label
    Friend WithEvents lvwRelatives As ListView
    Friend WithEvents btnRemoveRelation As Button
    Friend WithEvents btnCancel As Button
End Class
