<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImages
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pb = New Windows.Forms.PictureBox()
        Me.tsImages = New Windows.Forms.ToolStrip()
        Me.btnPrevious = New Windows.Forms.Button()
        Me.btnNext = New Windows.Forms.Button()
        Me.lblFile = New Windows.Forms.Label()
        Me.txtImageCaption = New Windows.Forms.TextBox()
        CType(Me.pb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout
        '
        'pb
        '
        Me.pb.Location = New System.Drawing.Point(78, 48)
        Me.pb.Name = "pb"
        Me.pb.Size = New System.Drawing.Size(644, 330)
        Me.pb.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pb.TabIndex = 0
        Me.pb.TabStop = false
        '
        'tsImages
        '
        Me.tsImages.Location = New System.Drawing.Point(0, 0)
        Me.tsImages.Name = "tsImages"
        Me.tsImages.Size = New System.Drawing.Size(800, 25)
        Me.tsImages.TabIndex = 1
        Me.tsImages.Text = "tsImages"
        '
        'btnPrevious
        '
        Me.btnPrevious.Location = New System.Drawing.Point(12, 48)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(60, 30)
        Me.btnPrevious.TabIndex = 2
        Me.btnPrevious.Text = "<"
        Me.btnPrevious.UseVisualStyleBackColor = true
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(728, 48)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(60, 30)
        Me.btnNext.TabIndex = 3
        Me.btnNext.Text = ">"
        Me.btnNext.UseVisualStyleBackColor = true
        '
        'lblFile
        '
        Me.lblFile.Location = New System.Drawing.Point(75, 381)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(100, 13)
        Me.lblFile.TabIndex = 5
        Me.lblFile.Text = "Filnamn"
        Me.lblFile.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtImageCaption
        '
        Me.txtImageCaption.Location = New System.Drawing.Point(78, 397)
        Me.txtImageCaption.Name = "txtImageCaption"
        Me.txtImageCaption.Size = New System.Drawing.Size(100, 20)
        Me.txtImageCaption.TabIndex = 6
        Me.txtImageCaption.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frmImages
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.txtImageCaption)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnPrevious)
        Me.Controls.Add(Me.tsImages)
        Me.Controls.Add(Me.pb)
        Me.Name = "frmImages"
        Me.Text = "frmImages"
        CType(Me.pb,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents pb As Windows.Forms.PictureBox
    Friend WithEvents tsImages As Windows.Forms.ToolStrip
    Friend WithEvents btnPrevious As Windows.Forms.Button
    Friend WithEvents btnNext As Windows.Forms.Button
    Friend WithEvents lblFile As Windows.Forms.Label
    Friend WithEvents txtImageCaption As Windows.Forms.TextBox
End Class
