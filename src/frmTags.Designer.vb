<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTags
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTags))
        Me.lvwTags = New System.Windows.Forms.ListView()
        Me.tsTags = New System.Windows.Forms.ToolStrip()
        Me.SuspendLayout()
        '
        'lvwTags
        '
        Me.lvwTags.HideSelection = False
        Me.lvwTags.Location = New System.Drawing.Point(12, 28)
        Me.lvwTags.Name = "lvwTags"
        Me.lvwTags.Size = New System.Drawing.Size(314, 264)
        Me.lvwTags.TabIndex = 30
        Me.lvwTags.UseCompatibleStateImageBehavior = False
        '
        'tsTags
        '
        Me.tsTags.Location = New System.Drawing.Point(0, 0)
        Me.tsTags.Name = "tsTags"
        Me.tsTags.Size = New System.Drawing.Size(570, 25)
        Me.tsTags.TabIndex = 31
        Me.tsTags.Text = "tsTags"
        '
        'frmTags
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(570, 329)
        Me.Controls.Add(Me.tsTags)
        Me.Controls.Add(Me.lvwTags)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTags"
        Me.Text = "frmTags"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lvwTags As System.Windows.Forms.ListView
    Friend WithEvents tsTags As System.Windows.Forms.ToolStrip
End Class
