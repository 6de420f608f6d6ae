<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPlaces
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPlaces))
        Me.lvwPlace = New System.Windows.Forms.ListView()
        Me.lblEditPlace = New System.Windows.Forms.Label()
        Me.txtEditplace = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.lvwIndividuals = New System.Windows.Forms.ListView()
        Me.lvwFamilies = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'lvwPlace
        '
        Me.lvwPlace.HideSelection = False
        Me.lvwPlace.Location = New System.Drawing.Point(12, 12)
        Me.lvwPlace.Name = "lvwPlace"
        Me.lvwPlace.Size = New System.Drawing.Size(314, 303)
        Me.lvwPlace.TabIndex = 0
        Me.lvwPlace.UseCompatibleStateImageBehavior = False
        '
        'lblEditPlace
        '
        Me.lblEditPlace.AutoSize = True
        Me.lblEditPlace.Location = New System.Drawing.Point(350, 12)
        Me.lblEditPlace.Name = "lblEditPlace"
        Me.lblEditPlace.Size = New System.Drawing.Size(75, 13)
        Me.lblEditPlace.TabIndex = 1
        Me.lblEditPlace.Text = "Redigera plats"
        '
        'txtEditplace
        '
        Me.txtEditplace.Location = New System.Drawing.Point(332, 28)
        Me.txtEditplace.Name = "txtEditplace"
        Me.txtEditplace.Size = New System.Drawing.Size(233, 20)
        Me.txtEditplace.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCancel.Location = New System.Drawing.Point(460, 54)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 42)
        Me.btnCancel.TabIndex = 29
        Me.btnCancel.Text = "Avbryt"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"), System.Drawing.Image)
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnOK.Location = New System.Drawing.Point(332, 54)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 42)
        Me.btnOK.TabIndex = 28
        Me.btnOK.Text = "OK"
        Me.btnOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(12, 318)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(31, 13)
        Me.lblCount.TabIndex = 30
        Me.lblCount.Text = "Antal"
        '
        'lvwIndividuals
        '
        Me.lvwIndividuals.HideSelection = False
        Me.lvwIndividuals.Location = New System.Drawing.Point(332, 102)
        Me.lvwIndividuals.Name = "lvwIndividuals"
        Me.lvwIndividuals.Size = New System.Drawing.Size(233, 103)
        Me.lvwIndividuals.TabIndex = 31
        Me.lvwIndividuals.UseCompatibleStateImageBehavior = False
        '
        'lvwFamilies
        '
        Me.lvwFamilies.HideSelection = False
        Me.lvwFamilies.Location = New System.Drawing.Point(332, 211)
        Me.lvwFamilies.Name = "lvwFamilies"
        Me.lvwFamilies.Size = New System.Drawing.Size(233, 104)
        Me.lvwFamilies.TabIndex = 32
        Me.lvwFamilies.UseCompatibleStateImageBehavior = False
        '
        'frmPlaces
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(577, 351)
        Me.Controls.Add(Me.lvwFamilies)
        Me.Controls.Add(Me.lvwIndividuals)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtEditplace)
        Me.Controls.Add(Me.lblEditPlace)
        Me.Controls.Add(Me.lvwPlace)
        Me.Name = "frmPlaces"
        Me.Text = "frmPlaces"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvwPlace As System.Windows.Forms.ListView
    Friend WithEvents lblEditPlace As System.Windows.Forms.Label
    Friend WithEvents txtEditplace As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents lvwIndividuals As System.Windows.Forms.ListView
    Friend WithEvents lvwFamilies As System.Windows.Forms.ListView
End Class
