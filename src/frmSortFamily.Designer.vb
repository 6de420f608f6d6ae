<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSortFamily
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
        Me.lvwFamily = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'lvwFamily
        '
        Me.lvwFamily.HideSelection = False
        Me.lvwFamily.Location = New System.Drawing.Point(12, 12)
        Me.lvwFamily.Name = "lvwFamily"
        Me.lvwFamily.Size = New System.Drawing.Size(827, 271)
        Me.lvwFamily.TabIndex = 0
        Me.lvwFamily.UseCompatibleStateImageBehavior = False
        '
        'frmSortFamily
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(867, 450)
        Me.Controls.Add(Me.lvwFamily)
        Me.Name = "frmSortFamily"
        Me.Text = "frmSortChildren"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvwFamily As System.Windows.Forms.ListView
End Class
