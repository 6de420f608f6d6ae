<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAntabell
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
        Me.gbNumber = New System.Windows.Forms.GroupBox
        Me.optRelation = New System.Windows.Forms.RadioButton
        Me.optStradonitz = New System.Windows.Forms.RadioButton
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.gbAnsedlar = New System.Windows.Forms.GroupBox
        Me.cboMaxGen = New System.Windows.Forms.ComboBox
        Me.lblMaxGen = New System.Windows.Forms.Label
        Me.cboNotis = New System.Windows.Forms.ComboBox
        Me.chkNotis = New System.Windows.Forms.CheckBox
        Me.cboAntalGenerationer = New System.Windows.Forms.ComboBox
        Me.lblAntalGenerationer = New System.Windows.Forms.Label
        Me.chkCreateAntavlor = New System.Windows.Forms.CheckBox
        Me.chkCreateAnsedlar = New System.Windows.Forms.CheckBox
        Me.gbNumber.SuspendLayout()
        Me.gbAnsedlar.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbNumber
        '
        Me.gbNumber.Controls.Add(Me.optRelation)
        Me.gbNumber.Controls.Add(Me.optStradonitz)
        Me.gbNumber.Location = New System.Drawing.Point(12, 12)
        Me.gbNumber.Name = "gbNumber"
        Me.gbNumber.Size = New System.Drawing.Size(260, 70)
        Me.gbNumber.TabIndex = 0
        Me.gbNumber.TabStop = False
        Me.gbNumber.Text = "Numrering"
        '
        'optRelation
        '
        Me.optRelation.AutoSize = True
        Me.optRelation.Location = New System.Drawing.Point(7, 43)
        Me.optRelation.Name = "optRelation"
        Me.optRelation.Size = New System.Drawing.Size(72, 17)
        Me.optRelation.TabIndex = 1
        Me.optRelation.TabStop = True
        Me.optRelation.Text = "Släktskap"
        Me.optRelation.UseVisualStyleBackColor = True
        '
        'optStradonitz
        '
        Me.optStradonitz.AutoSize = True
        Me.optStradonitz.Location = New System.Drawing.Point(7, 20)
        Me.optStradonitz.Name = "optStradonitz"
        Me.optStradonitz.Size = New System.Drawing.Size(72, 17)
        Me.optStradonitz.TabIndex = 0
        Me.optStradonitz.TabStop = True
        Me.optStradonitz.Text = "Stradonitz"
        Me.optStradonitz.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(12, 258)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(93, 257)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Avbryt"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'gbAnsedlar
        '
        Me.gbAnsedlar.Controls.Add(Me.cboMaxGen)
        Me.gbAnsedlar.Controls.Add(Me.lblMaxGen)
        Me.gbAnsedlar.Controls.Add(Me.cboNotis)
        Me.gbAnsedlar.Controls.Add(Me.chkNotis)
        Me.gbAnsedlar.Controls.Add(Me.cboAntalGenerationer)
        Me.gbAnsedlar.Controls.Add(Me.lblAntalGenerationer)
        Me.gbAnsedlar.Controls.Add(Me.chkCreateAntavlor)
        Me.gbAnsedlar.Controls.Add(Me.chkCreateAnsedlar)
        Me.gbAnsedlar.Location = New System.Drawing.Point(12, 88)
        Me.gbAnsedlar.Name = "gbAnsedlar"
        Me.gbAnsedlar.Size = New System.Drawing.Size(260, 164)
        Me.gbAnsedlar.TabIndex = 4
        Me.gbAnsedlar.TabStop = False
        Me.gbAnsedlar.Text = "Ansedlar och antavlor"
        '
        'cboMaxGen
        '
        Me.cboMaxGen.FormattingEnabled = True
        Me.cboMaxGen.Location = New System.Drawing.Point(151, 22)
        Me.cboMaxGen.Name = "cboMaxGen"
        Me.cboMaxGen.Size = New System.Drawing.Size(70, 21)
        Me.cboMaxGen.TabIndex = 9
        '
        'lblMaxGen
        '
        Me.lblMaxGen.AutoSize = True
        Me.lblMaxGen.Location = New System.Drawing.Point(6, 25)
        Me.lblMaxGen.Name = "lblMaxGen"
        Me.lblMaxGen.Size = New System.Drawing.Size(115, 13)
        Me.lblMaxGen.TabIndex = 8
        Me.lblMaxGen.Text = "Max antal generationer"
        '
        'cboNotis
        '
        Me.cboNotis.FormattingEnabled = True
        Me.cboNotis.Location = New System.Drawing.Point(151, 87)
        Me.cboNotis.Name = "cboNotis"
        Me.cboNotis.Size = New System.Drawing.Size(70, 21)
        Me.cboNotis.TabIndex = 7
        '
        'chkNotis
        '
        Me.chkNotis.AutoSize = True
        Me.chkNotis.Location = New System.Drawing.Point(7, 89)
        Me.chkNotis.Name = "chkNotis"
        Me.chkNotis.Size = New System.Drawing.Size(121, 17)
        Me.chkNotis.TabIndex = 6
        Me.chkNotis.Text = "Hämta notis för barn"
        Me.chkNotis.UseVisualStyleBackColor = True
        '
        'cboAntalGenerationer
        '
        Me.cboAntalGenerationer.FormattingEnabled = True
        Me.cboAntalGenerationer.Location = New System.Drawing.Point(151, 129)
        Me.cboAntalGenerationer.Name = "cboAntalGenerationer"
        Me.cboAntalGenerationer.Size = New System.Drawing.Size(70, 21)
        Me.cboAntalGenerationer.TabIndex = 5
        '
        'lblAntalGenerationer
        '
        Me.lblAntalGenerationer.AutoSize = True
        Me.lblAntalGenerationer.Location = New System.Drawing.Point(6, 132)
        Me.lblAntalGenerationer.Name = "lblAntalGenerationer"
        Me.lblAntalGenerationer.Size = New System.Drawing.Size(139, 13)
        Me.lblAntalGenerationer.TabIndex = 4
        Me.lblAntalGenerationer.Text = "Antal generationer i antavlor"
        '
        'chkCreateAntavlor
        '
        Me.chkCreateAntavlor.AutoSize = True
        Me.chkCreateAntavlor.Location = New System.Drawing.Point(6, 112)
        Me.chkCreateAntavlor.Name = "chkCreateAntavlor"
        Me.chkCreateAntavlor.Size = New System.Drawing.Size(149, 17)
        Me.chkCreateAntavlor.TabIndex = 3
        Me.chkCreateAntavlor.Text = "Skapa tillhörande antavlor"
        Me.chkCreateAntavlor.UseVisualStyleBackColor = True
        '
        'chkCreateAnsedlar
        '
        Me.chkCreateAnsedlar.AutoSize = True
        Me.chkCreateAnsedlar.Location = New System.Drawing.Point(7, 66)
        Me.chkCreateAnsedlar.Name = "chkCreateAnsedlar"
        Me.chkCreateAnsedlar.Size = New System.Drawing.Size(202, 17)
        Me.chkCreateAnsedlar.TabIndex = 2
        Me.chkCreateAnsedlar.Text = "Skapa antabell och ansedlar som filer"
        Me.chkCreateAnsedlar.UseVisualStyleBackColor = True
        '
        'frmAntabell
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(295, 292)
        Me.Controls.Add(Me.gbAnsedlar)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.gbNumber)
        Me.Name = "frmAntabell"
        Me.Text = "frmAntabell"
        Me.gbNumber.ResumeLayout(False)
        Me.gbNumber.PerformLayout()
        Me.gbAnsedlar.ResumeLayout(False)
        Me.gbAnsedlar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbNumber As System.Windows.Forms.GroupBox
    Friend WithEvents optStradonitz As System.Windows.Forms.RadioButton
    Friend WithEvents optRelation As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents gbAnsedlar As System.Windows.Forms.GroupBox
    Friend WithEvents chkCreateAnsedlar As System.Windows.Forms.CheckBox
    Friend WithEvents chkCreateAntavlor As System.Windows.Forms.CheckBox
    Friend WithEvents cboAntalGenerationer As System.Windows.Forms.ComboBox
    Friend WithEvents lblAntalGenerationer As System.Windows.Forms.Label
    Friend WithEvents cboNotis As System.Windows.Forms.ComboBox
    Friend WithEvents chkNotis As System.Windows.Forms.CheckBox
    Friend WithEvents cboMaxGen As System.Windows.Forms.ComboBox
    Friend WithEvents lblMaxGen As System.Windows.Forms.Label
End Class
