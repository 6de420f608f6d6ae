<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLineage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLineage))
        Me.lblGeneration = New System.Windows.Forms.Label()
        Me.btnLineage = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblGeneration
        '
        Me.lblGeneration.AutoSize = True
        Me.lblGeneration.Location = New System.Drawing.Point(12, 111)
        Me.lblGeneration.Name = "lblGeneration"
        Me.lblGeneration.Size = New System.Drawing.Size(59, 13)
        Me.lblGeneration.TabIndex = 0
        Me.lblGeneration.Text = "Generation"
        '
        'btnLineage
        '
        Me.btnLineage.Image = CType(resources.GetObject("btnLineage.Image"), System.Drawing.Image)
        Me.btnLineage.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnLineage.Location = New System.Drawing.Point(12, 53)
        Me.btnLineage.Name = "btnLineage"
        Me.btnLineage.Size = New System.Drawing.Size(159, 39)
        Me.btnLineage.TabIndex = 1
        Me.btnLineage.Text = "Skapa eget led"
        Me.btnLineage.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnLineage.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(369, 41)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Eget led skapas för vald person i huvudfönstret. Det egna ledet syns genom att bar" & _
    "n blir fetstilta."
        '
        'btnClose
        '
        Me.btnClose.Image = My.Resources.Resources.Exit16
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnClose.Location = New System.Drawing.Point(177, 53)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(159, 39)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Stäng"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmLineage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(393, 158)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnLineage)
        Me.Controls.Add(Me.lblGeneration)
        Me.Name = "frmLineage"
        Me.Text = "frmLineage"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblGeneration As System.Windows.Forms.Label
    Friend WithEvents btnLineage As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
