<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSoldier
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
        Me.tsSoldier = New System.Windows.Forms.ToolStrip()
        Me.txtRegemente = New System.Windows.Forms.TextBox()
        Me.lblRegemente = New System.Windows.Forms.Label()
        Me.lblKompani = New System.Windows.Forms.Label()
        Me.txtKompani = New System.Windows.Forms.TextBox()
        Me.lblRote = New System.Windows.Forms.Label()
        Me.txtRote = New System.Windows.Forms.TextBox()
        Me.lblRoteNr = New System.Windows.Forms.Label()
        Me.txtRoteNr = New System.Windows.Forms.TextBox()
        Me.lblTitel = New System.Windows.Forms.Label()
        Me.txtTitel = New System.Windows.Forms.TextBox()
        Me.lblAntagning = New System.Windows.Forms.Label()
        Me.txtAntagning = New System.Windows.Forms.TextBox()
        Me.lblAvsked = New System.Windows.Forms.Label()
        Me.txtAvsked = New System.Windows.Forms.TextBox()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.SuspendLayout
        '
        'tsSoldier
        '
        Me.tsSoldier.Location = New System.Drawing.Point(0, 0)
        Me.tsSoldier.Name = "tsSoldier"
        Me.tsSoldier.Size = New System.Drawing.Size(374, 25)
        Me.tsSoldier.TabIndex = 0
        Me.tsSoldier.Text = "ToolStrip1"
        '
        'txtRegemente
        '
        Me.txtRegemente.Location = New System.Drawing.Point(136, 48)
        Me.txtRegemente.Name = "txtRegemente"
        Me.txtRegemente.Size = New System.Drawing.Size(177, 20)
        Me.txtRegemente.TabIndex = 1
        '
        'lblRegemente
        '
        Me.lblRegemente.AutoSize = true
        Me.lblRegemente.Location = New System.Drawing.Point(12, 51)
        Me.lblRegemente.Name = "lblRegemente"
        Me.lblRegemente.Size = New System.Drawing.Size(62, 13)
        Me.lblRegemente.TabIndex = 2
        Me.lblRegemente.Text = "Regemente"
        '
        'lblKompani
        '
        Me.lblKompani.AutoSize = true
        Me.lblKompani.Location = New System.Drawing.Point(12, 77)
        Me.lblKompani.Name = "lblKompani"
        Me.lblKompani.Size = New System.Drawing.Size(48, 13)
        Me.lblKompani.TabIndex = 4
        Me.lblKompani.Text = "Kompani"
        '
        'txtKompani
        '
        Me.txtKompani.Location = New System.Drawing.Point(136, 74)
        Me.txtKompani.Name = "txtKompani"
        Me.txtKompani.Size = New System.Drawing.Size(177, 20)
        Me.txtKompani.TabIndex = 3
        '
        'lblRote
        '
        Me.lblRote.AutoSize = true
        Me.lblRote.Location = New System.Drawing.Point(12, 103)
        Me.lblRote.Name = "lblRote"
        Me.lblRote.Size = New System.Drawing.Size(30, 13)
        Me.lblRote.TabIndex = 6
        Me.lblRote.Text = "Rote"
        '
        'txtRote
        '
        Me.txtRote.Location = New System.Drawing.Point(136, 100)
        Me.txtRote.Name = "txtRote"
        Me.txtRote.Size = New System.Drawing.Size(177, 20)
        Me.txtRote.TabIndex = 5
        '
        'lblRoteNr
        '
        Me.lblRoteNr.AutoSize = true
        Me.lblRoteNr.Location = New System.Drawing.Point(12, 129)
        Me.lblRoteNr.Name = "lblRoteNr"
        Me.lblRoteNr.Size = New System.Drawing.Size(67, 13)
        Me.lblRoteNr.TabIndex = 8
        Me.lblRoteNr.Text = "Rotenummer"
        '
        'txtRoteNr
        '
        Me.txtRoteNr.Location = New System.Drawing.Point(136, 126)
        Me.txtRoteNr.Name = "txtRoteNr"
        Me.txtRoteNr.Size = New System.Drawing.Size(177, 20)
        Me.txtRoteNr.TabIndex = 7
        '
        'lblTitel
        '
        Me.lblTitel.AutoSize = true
        Me.lblTitel.Location = New System.Drawing.Point(12, 155)
        Me.lblTitel.Name = "lblTitel"
        Me.lblTitel.Size = New System.Drawing.Size(27, 13)
        Me.lblTitel.TabIndex = 10
        Me.lblTitel.Text = "Titel"
        '
        'txtTitel
        '
        Me.txtTitel.Location = New System.Drawing.Point(136, 152)
        Me.txtTitel.Name = "txtTitel"
        Me.txtTitel.Size = New System.Drawing.Size(177, 20)
        Me.txtTitel.TabIndex = 9
        '
        'lblAntagning
        '
        Me.lblAntagning.AutoSize = true
        Me.lblAntagning.Location = New System.Drawing.Point(12, 181)
        Me.lblAntagning.Name = "lblAntagning"
        Me.lblAntagning.Size = New System.Drawing.Size(55, 13)
        Me.lblAntagning.TabIndex = 12
        Me.lblAntagning.Text = "Antagning"
        '
        'txtAntagning
        '
        Me.txtAntagning.Location = New System.Drawing.Point(136, 178)
        Me.txtAntagning.Name = "txtAntagning"
        Me.txtAntagning.Size = New System.Drawing.Size(177, 20)
        Me.txtAntagning.TabIndex = 11
        '
        'lblAvsked
        '
        Me.lblAvsked.AutoSize = true
        Me.lblAvsked.Location = New System.Drawing.Point(12, 207)
        Me.lblAvsked.Name = "lblAvsked"
        Me.lblAvsked.Size = New System.Drawing.Size(43, 13)
        Me.lblAvsked.TabIndex = 14
        Me.lblAvsked.Text = "Avsked"
        '
        'txtAvsked
        '
        Me.txtAvsked.Location = New System.Drawing.Point(136, 204)
        Me.txtAvsked.Name = "txtAvsked"
        Me.txtAvsked.Size = New System.Drawing.Size(177, 20)
        Me.txtAvsked.TabIndex = 13
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(253, 230)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(60, 30)
        Me.btnNext.TabIndex = 16
        Me.btnNext.Text = ">"
        Me.btnNext.UseVisualStyleBackColor = true
        '
        'btnPrevious
        '
        Me.btnPrevious.Location = New System.Drawing.Point(12, 230)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(60, 30)
        Me.btnPrevious.TabIndex = 15
        Me.btnPrevious.Text = "<"
        Me.btnPrevious.UseVisualStyleBackColor = true
        '
        'frmSoldier
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(374, 310)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnPrevious)
        Me.Controls.Add(Me.lblAvsked)
        Me.Controls.Add(Me.txtAvsked)
        Me.Controls.Add(Me.lblAntagning)
        Me.Controls.Add(Me.txtAntagning)
        Me.Controls.Add(Me.lblTitel)
        Me.Controls.Add(Me.txtTitel)
        Me.Controls.Add(Me.lblRoteNr)
        Me.Controls.Add(Me.txtRoteNr)
        Me.Controls.Add(Me.lblRote)
        Me.Controls.Add(Me.txtRote)
        Me.Controls.Add(Me.lblKompani)
        Me.Controls.Add(Me.txtKompani)
        Me.Controls.Add(Me.lblRegemente)
        Me.Controls.Add(Me.txtRegemente)
        Me.Controls.Add(Me.tsSoldier)
        Me.Name = "frmSoldier"
        Me.Text = "frmSoldier"
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents tsSoldier As System.Windows.Forms.ToolStrip
    Friend WithEvents txtRegemente As System.Windows.Forms.TextBox
    Friend WithEvents lblRegemente As System.Windows.Forms.Label
    Friend WithEvents lblKompani As System.Windows.Forms.Label
    Friend WithEvents txtKompani As System.Windows.Forms.TextBox
    Friend WithEvents lblRote As System.Windows.Forms.Label
    Friend WithEvents txtRote As System.Windows.Forms.TextBox
    Friend WithEvents lblRoteNr As System.Windows.Forms.Label
    Friend WithEvents txtRoteNr As System.Windows.Forms.TextBox
    Friend WithEvents lblTitel As System.Windows.Forms.Label
    Friend WithEvents txtTitel As System.Windows.Forms.TextBox
    Friend WithEvents lblAntagning As System.Windows.Forms.Label
    Friend WithEvents txtAntagning As System.Windows.Forms.TextBox
    Friend WithEvents lblAvsked As System.Windows.Forms.Label
    Friend WithEvents txtAvsked As System.Windows.Forms.TextBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
End Class
