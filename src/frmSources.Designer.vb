<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSources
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
        Me.lvwSources = New System.Windows.Forms.ListView()
        Me.lvwIndividuals = New System.Windows.Forms.ListView()
        Me.txtSource = New System.Windows.Forms.TextBox()
        Me.gbSource = New System.Windows.Forms.GroupBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.lvwMarriages = New System.Windows.Forms.ListView()
        Me.lblSources = New System.Windows.Forms.Label()
        Me.lblIndividuals = New System.Windows.Forms.Label()
        Me.lblMarriages = New System.Windows.Forms.Label()
        Me.gbSource.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwSources
        '
        Me.lvwSources.HideSelection = False
        Me.lvwSources.Location = New System.Drawing.Point(12, 29)
        Me.lvwSources.Name = "lvwSources"
        Me.lvwSources.Size = New System.Drawing.Size(240, 136)
        Me.lvwSources.TabIndex = 0
        Me.lvwSources.UseCompatibleStateImageBehavior = False
        '
        'lvwIndividuals
        '
        Me.lvwIndividuals.HideSelection = False
        Me.lvwIndividuals.Location = New System.Drawing.Point(12, 187)
        Me.lvwIndividuals.Name = "lvwIndividuals"
        Me.lvwIndividuals.Size = New System.Drawing.Size(240, 143)
        Me.lvwIndividuals.TabIndex = 1
        Me.lvwIndividuals.UseCompatibleStateImageBehavior = False
        '
        'txtSource
        '
        Me.txtSource.Location = New System.Drawing.Point(6, 19)
        Me.txtSource.Name = "txtSource"
        Me.txtSource.Size = New System.Drawing.Size(228, 20)
        Me.txtSource.TabIndex = 2
        '
        'gbSource
        '
        Me.gbSource.Controls.Add(Me.btnDelete)
        Me.gbSource.Controls.Add(Me.btnSave)
        Me.gbSource.Controls.Add(Me.txtSource)
        Me.gbSource.Location = New System.Drawing.Point(258, 12)
        Me.gbSource.Name = "gbSource"
        Me.gbSource.Size = New System.Drawing.Size(240, 153)
        Me.gbSource.TabIndex = 3
        Me.gbSource.TabStop = False
        Me.gbSource.Text = "Källa"
        '
        'btnDelete
        '
        Me.btnDelete.Enabled = False
        Me.btnDelete.Location = New System.Drawing.Point(87, 45)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 4
        Me.btnDelete.Text = "Radera"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Enabled = False
        Me.btnSave.Location = New System.Drawing.Point(6, 45)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "Spara"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'lvwMarriages
        '
        Me.lvwMarriages.HideSelection = False
        Me.lvwMarriages.Location = New System.Drawing.Point(258, 187)
        Me.lvwMarriages.Name = "lvwMarriages"
        Me.lvwMarriages.Size = New System.Drawing.Size(240, 143)
        Me.lvwMarriages.TabIndex = 4
        Me.lvwMarriages.UseCompatibleStateImageBehavior = False
        '
        'lblSources
        '
        Me.lblSources.AutoSize = True
        Me.lblSources.Location = New System.Drawing.Point(13, 13)
        Me.lblSources.Name = "lblSources"
        Me.lblSources.Size = New System.Drawing.Size(33, 13)
        Me.lblSources.TabIndex = 5
        Me.lblSources.Text = "Källor"
        '
        'lblIndividuals
        '
        Me.lblIndividuals.AutoSize = True
        Me.lblIndividuals.Location = New System.Drawing.Point(13, 171)
        Me.lblIndividuals.Name = "lblIndividuals"
        Me.lblIndividuals.Size = New System.Drawing.Size(49, 13)
        Me.lblIndividuals.TabIndex = 6
        Me.lblIndividuals.Text = "Personer"
        '
        'lblMarriages
        '
        Me.lblMarriages.AutoSize = True
        Me.lblMarriages.Location = New System.Drawing.Point(261, 168)
        Me.lblMarriages.Name = "lblMarriages"
        Me.lblMarriages.Size = New System.Drawing.Size(38, 13)
        Me.lblMarriages.TabIndex = 7
        Me.lblMarriages.Text = "Vigslar"
        '
        'frmSources
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(511, 348)
        Me.Controls.Add(Me.lblMarriages)
        Me.Controls.Add(Me.lblIndividuals)
        Me.Controls.Add(Me.lblSources)
        Me.Controls.Add(Me.lvwMarriages)
        Me.Controls.Add(Me.gbSource)
        Me.Controls.Add(Me.lvwIndividuals)
        Me.Controls.Add(Me.lvwSources)
        Me.Name = "frmSources"
        Me.Text = "frmSources"
        Me.gbSource.ResumeLayout(False)
        Me.gbSource.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvwSources As System.Windows.Forms.ListView
    Friend WithEvents lvwIndividuals As System.Windows.Forms.ListView
    Friend WithEvents txtSource As System.Windows.Forms.TextBox
    Friend WithEvents gbSource As System.Windows.Forms.GroupBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lvwMarriages As System.Windows.Forms.ListView
    Friend WithEvents lblSources As System.Windows.Forms.Label
    Friend WithEvents lblIndividuals As System.Windows.Forms.Label
    Friend WithEvents lblMarriages As System.Windows.Forms.Label
End Class
