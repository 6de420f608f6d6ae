<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrint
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrint))
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.wb = New System.Windows.Forms.WebBrowser()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblIntro = New System.Windows.Forms.Label()
        Me.txtIntro = New System.Windows.Forms.TextBox()
        Me.lblAuthor = New System.Windows.Forms.Label()
        Me.txtAuthor = New System.Windows.Forms.TextBox()
        Me.rbDescendants = New System.Windows.Forms.RadioButton()
        Me.rbAncestors = New System.Windows.Forms.RadioButton()
        Me.numMaxGenerations = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxGenerations = New System.Windows.Forms.Label()
        CType(Me.numMaxGenerations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnPrint
        '
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnPrint.Location = New System.Drawing.Point(12, 49)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 42)
        Me.btnPrint.TabIndex = 0
        Me.btnPrint.Text = "Skriv ut..."
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'wb
        '
        Me.wb.Location = New System.Drawing.Point(12, 224)
        Me.wb.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wb.Name = "wb"
        Me.wb.Size = New System.Drawing.Size(404, 30)
        Me.wb.TabIndex = 1
        Me.wb.Visible = False
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(450, 13)
        Me.lblInfo.TabIndex = 2
        Me.lblInfo.Text = "Denna funktion skriver ut en släktbok med ättlingar eller anor till aktuell person" & _
    " i huvudfönstret."
        '
        'btnCancel
        '
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCancel.Location = New System.Drawing.Point(93, 49)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 42)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Avbryt"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(67, 97)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(346, 20)
        Me.txtTitle.TabIndex = 2
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(9, 100)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(38, 13)
        Me.lblTitle.TabIndex = 4
        Me.lblTitle.Text = "Rubrik"
        '
        'lblIntro
        '
        Me.lblIntro.AutoSize = True
        Me.lblIntro.Location = New System.Drawing.Point(9, 152)
        Me.lblIntro.Name = "lblIntro"
        Me.lblIntro.Size = New System.Drawing.Size(37, 13)
        Me.lblIntro.TabIndex = 6
        Me.lblIntro.Text = "Förord"
        '
        'txtIntro
        '
        Me.txtIntro.Location = New System.Drawing.Point(67, 149)
        Me.txtIntro.Multiline = True
        Me.txtIntro.Name = "txtIntro"
        Me.txtIntro.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtIntro.Size = New System.Drawing.Size(346, 69)
        Me.txtIntro.TabIndex = 4
        '
        'lblAuthor
        '
        Me.lblAuthor.AutoSize = True
        Me.lblAuthor.Location = New System.Drawing.Point(9, 126)
        Me.lblAuthor.Name = "lblAuthor"
        Me.lblAuthor.Size = New System.Drawing.Size(52, 13)
        Me.lblAuthor.TabIndex = 8
        Me.lblAuthor.Text = "Författare"
        '
        'txtAuthor
        '
        Me.txtAuthor.Location = New System.Drawing.Point(67, 123)
        Me.txtAuthor.Name = "txtAuthor"
        Me.txtAuthor.Size = New System.Drawing.Size(346, 20)
        Me.txtAuthor.TabIndex = 3
        '
        'rbDescendants
        '
        Me.rbDescendants.AutoSize = True
        Me.rbDescendants.Location = New System.Drawing.Point(15, 26)
        Me.rbDescendants.Name = "rbDescendants"
        Me.rbDescendants.Size = New System.Drawing.Size(63, 17)
        Me.rbDescendants.TabIndex = 9
        Me.rbDescendants.TabStop = True
        Me.rbDescendants.Text = "Ättlingar"
        Me.rbDescendants.UseVisualStyleBackColor = True
        '
        'rbAncestors
        '
        Me.rbAncestors.AutoSize = True
        Me.rbAncestors.Location = New System.Drawing.Point(93, 26)
        Me.rbAncestors.Name = "rbAncestors"
        Me.rbAncestors.Size = New System.Drawing.Size(47, 17)
        Me.rbAncestors.TabIndex = 10
        Me.rbAncestors.TabStop = True
        Me.rbAncestors.Text = "Anor"
        Me.rbAncestors.UseVisualStyleBackColor = True
        '
        'numMaxGenerations
        '
        Me.numMaxGenerations.Location = New System.Drawing.Point(273, 26)
        Me.numMaxGenerations.Name = "numMaxGenerations"
        Me.numMaxGenerations.Size = New System.Drawing.Size(140, 20)
        Me.numMaxGenerations.TabIndex = 11
        Me.numMaxGenerations.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'lblMaxGenerations
        '
        Me.lblMaxGenerations.AutoSize = True
        Me.lblMaxGenerations.Location = New System.Drawing.Point(146, 28)
        Me.lblMaxGenerations.Name = "lblMaxGenerations"
        Me.lblMaxGenerations.Size = New System.Drawing.Size(121, 13)
        Me.lblMaxGenerations.TabIndex = 12
        Me.lblMaxGenerations.Text = "Max. antal generationer:"
        '
        'frmPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(470, 314)
        Me.Controls.Add(Me.lblMaxGenerations)
        Me.Controls.Add(Me.numMaxGenerations)
        Me.Controls.Add(Me.rbAncestors)
        Me.Controls.Add(Me.rbDescendants)
        Me.Controls.Add(Me.lblAuthor)
        Me.Controls.Add(Me.txtAuthor)
        Me.Controls.Add(Me.lblIntro)
        Me.Controls.Add(Me.txtIntro)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.wb)
        Me.Controls.Add(Me.btnPrint)
        Me.Name = "frmPrint"
        Me.Text = "frmPrint"
        CType(Me.numMaxGenerations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents wb As System.Windows.Forms.WebBrowser
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblIntro As System.Windows.Forms.Label
    Friend WithEvents txtIntro As System.Windows.Forms.TextBox
    Friend WithEvents lblAuthor As System.Windows.Forms.Label
    Friend WithEvents txtAuthor As System.Windows.Forms.TextBox
    Friend WithEvents rbDescendants As System.Windows.Forms.RadioButton
    Friend WithEvents rbAncestors As System.Windows.Forms.RadioButton
    Friend WithEvents numMaxGenerations As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxGenerations As System.Windows.Forms.Label
End Class
