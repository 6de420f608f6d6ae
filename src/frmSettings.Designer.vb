<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
    Inherits System.Windows.Forms.Form

    'Formen överskuggar Dispose för att rensa upp komponentlistan.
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

    'Krävs av Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBS: följande procedur krävs av Windows Form Designer
    'Det går att ändra den med Windows Form Designer.  
    'Ändra den inte med kodredigeraren.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSettings))
        Me.tabSettings = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblFont = New System.Windows.Forms.Label()
        Me.btnFont = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.btnBackgroundColorWife = New System.Windows.Forms.Button()
        Me.btnBackgroundColorHusband = New System.Windows.Forms.Button()
        Me.btnBackgroundColorProband = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.dtpPatronymikon = New System.Windows.Forms.DateTimePicker()
        Me.lblPatronymikon = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.rbClick = New System.Windows.Forms.RadioButton()
        Me.rbDoubleClick = New System.Windows.Forms.RadioButton()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.rbIcons = New System.Windows.Forms.RadioButton()
        Me.rbIndent = New System.Windows.Forms.RadioButton()
        Me.txtUnknownParent = New System.Windows.Forms.TextBox()
        Me.lblUnknownParent = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.chkShowSiblings = New System.Windows.Forms.CheckBox()
        Me.tabSettings.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabSettings
        '
        Me.tabSettings.Controls.Add(Me.TabPage1)
        Me.tabSettings.Controls.Add(Me.TabPage2)
        Me.tabSettings.Controls.Add(Me.TabPage3)
        Me.tabSettings.Controls.Add(Me.TabPage4)
        Me.tabSettings.Location = New System.Drawing.Point(12, 12)
        Me.tabSettings.Name = "tabSettings"
        Me.tabSettings.SelectedIndex = 0
        Me.tabSettings.Size = New System.Drawing.Size(345, 189)
        Me.tabSettings.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblFont)
        Me.TabPage1.Controls.Add(Me.btnFont)
        Me.TabPage1.Controls.Add(Me.btnReset)
        Me.TabPage1.Controls.Add(Me.btnBackgroundColorWife)
        Me.TabPage1.Controls.Add(Me.btnBackgroundColorHusband)
        Me.TabPage1.Controls.Add(Me.btnBackgroundColorProband)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(337, 163)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Font och färg"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblFont
        '
        Me.lblFont.AutoSize = True
        Me.lblFont.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFont.Location = New System.Drawing.Point(145, 11)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Size = New System.Drawing.Size(29, 14)
        Me.lblFont.TabIndex = 5
        Me.lblFont.Text = "Arial"
        '
        'btnFont
        '
        Me.btnFont.Location = New System.Drawing.Point(6, 6)
        Me.btnFont.Name = "btnFont"
        Me.btnFont.Size = New System.Drawing.Size(124, 23)
        Me.btnFont.TabIndex = 4
        Me.btnFont.Text = "Välj font"
        Me.btnFont.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(6, 134)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(318, 23)
        Me.btnReset.TabIndex = 3
        Me.btnReset.Text = "Återställ färger och font"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'btnBackgroundColorWife
        '
        Me.btnBackgroundColorWife.Location = New System.Drawing.Point(6, 95)
        Me.btnBackgroundColorWife.Name = "btnBackgroundColorWife"
        Me.btnBackgroundColorWife.Size = New System.Drawing.Size(318, 23)
        Me.btnBackgroundColorWife.TabIndex = 2
        Me.btnBackgroundColorWife.Text = "Bakgrundsfärg hustru"
        Me.btnBackgroundColorWife.UseVisualStyleBackColor = True
        '
        'btnBackgroundColorHusband
        '
        Me.btnBackgroundColorHusband.Location = New System.Drawing.Point(6, 66)
        Me.btnBackgroundColorHusband.Name = "btnBackgroundColorHusband"
        Me.btnBackgroundColorHusband.Size = New System.Drawing.Size(318, 23)
        Me.btnBackgroundColorHusband.TabIndex = 1
        Me.btnBackgroundColorHusband.Text = "Bakgrundsfärg make"
        Me.btnBackgroundColorHusband.UseVisualStyleBackColor = True
        '
        'btnBackgroundColorProband
        '
        Me.btnBackgroundColorProband.Location = New System.Drawing.Point(6, 37)
        Me.btnBackgroundColorProband.Name = "btnBackgroundColorProband"
        Me.btnBackgroundColorProband.Size = New System.Drawing.Size(318, 23)
        Me.btnBackgroundColorProband.TabIndex = 0
        Me.btnBackgroundColorProband.Text = "Bakgrundsfärg aktuell person"
        Me.btnBackgroundColorProband.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.dtpPatronymikon)
        Me.TabPage2.Controls.Add(Me.lblPatronymikon)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(337, 163)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Datum"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'dtpPatronymikon
        '
        Me.dtpPatronymikon.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpPatronymikon.Location = New System.Drawing.Point(233, 6)
        Me.dtpPatronymikon.Name = "dtpPatronymikon"
        Me.dtpPatronymikon.Size = New System.Drawing.Size(91, 20)
        Me.dtpPatronymikon.TabIndex = 1
        '
        'lblPatronymikon
        '
        Me.lblPatronymikon.Location = New System.Drawing.Point(6, 3)
        Me.lblPatronymikon.Name = "lblPatronymikon"
        Me.lblPatronymikon.Size = New System.Drawing.Size(221, 47)
        Me.lblPatronymikon.TabIndex = 0
        Me.lblPatronymikon.Text = "Datum när patronymikon slutade användas (används vid förslag på efternamn vid inm" & _
    "atning av barn)"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.chkShowSiblings)
        Me.TabPage3.Controls.Add(Me.rbClick)
        Me.TabPage3.Controls.Add(Me.rbDoubleClick)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(337, 163)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Navigering"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'rbClick
        '
        Me.rbClick.AutoSize = True
        Me.rbClick.Location = New System.Drawing.Point(3, 3)
        Me.rbClick.Name = "rbClick"
        Me.rbClick.Size = New System.Drawing.Size(142, 17)
        Me.rbClick.TabIndex = 0
        Me.rbClick.TabStop = True
        Me.rbClick.Text = "Navigera med enkelklick"
        Me.rbClick.UseVisualStyleBackColor = True
        '
        'rbDoubleClick
        '
        Me.rbDoubleClick.AutoSize = True
        Me.rbDoubleClick.Location = New System.Drawing.Point(3, 26)
        Me.rbDoubleClick.Name = "rbDoubleClick"
        Me.rbDoubleClick.Size = New System.Drawing.Size(148, 17)
        Me.rbDoubleClick.TabIndex = 1
        Me.rbDoubleClick.TabStop = True
        Me.rbDoubleClick.Text = "Navigera med dubbelklick"
        Me.rbDoubleClick.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.rbIcons)
        Me.TabPage4.Controls.Add(Me.rbIndent)
        Me.TabPage4.Controls.Add(Me.txtUnknownParent)
        Me.TabPage4.Controls.Add(Me.lblUnknownParent)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(337, 163)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Gemål och barn"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'rbIcons
        '
        Me.rbIcons.AutoSize = True
        Me.rbIcons.Location = New System.Drawing.Point(6, 26)
        Me.rbIcons.Name = "rbIcons"
        Me.rbIcons.Size = New System.Drawing.Size(168, 17)
        Me.rbIcons.TabIndex = 10
        Me.rbIcons.TabStop = True
        Me.rbIcons.Text = "Visa ikoner för gemål och barn"
        Me.rbIcons.UseVisualStyleBackColor = True
        '
        'rbIndent
        '
        Me.rbIndent.AutoSize = True
        Me.rbIndent.Location = New System.Drawing.Point(6, 3)
        Me.rbIndent.Name = "rbIndent"
        Me.rbIndent.Size = New System.Drawing.Size(124, 17)
        Me.rbIndent.TabIndex = 9
        Me.rbIndent.TabStop = True
        Me.rbIndent.Text = "Visa barn med indrag"
        Me.rbIndent.UseVisualStyleBackColor = True
        '
        'txtUnknownParent
        '
        Me.txtUnknownParent.Location = New System.Drawing.Point(160, 62)
        Me.txtUnknownParent.Name = "txtUnknownParent"
        Me.txtUnknownParent.Size = New System.Drawing.Size(165, 20)
        Me.txtUnknownParent.TabIndex = 6
        '
        'lblUnknownParent
        '
        Me.lblUnknownParent.AutoSize = True
        Me.lblUnknownParent.Location = New System.Drawing.Point(3, 65)
        Me.lblUnknownParent.Name = "lblUnknownParent"
        Me.lblUnknownParent.Size = New System.Drawing.Size(151, 13)
        Me.lblUnknownParent.TabIndex = 5
        Me.lblUnknownParent.Text = "Text att visa för okänd förälder"
        '
        'btnCancel
        '
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCancel.Location = New System.Drawing.Point(141, 207)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 42)
        Me.btnCancel.TabIndex = 27
        Me.btnCancel.Text = "Avbryt"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"), System.Drawing.Image)
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnOK.Location = New System.Drawing.Point(16, 207)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 42)
        Me.btnOK.TabIndex = 26
        Me.btnOK.Text = "OK"
        Me.btnOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'chkShowSiblings
        '
        Me.chkShowSiblings.AutoSize = True
        Me.chkShowSiblings.Location = New System.Drawing.Point(3, 61)
        Me.chkShowSiblings.Name = "chkShowSiblings"
        Me.chkShowSiblings.Size = New System.Drawing.Size(172, 17)
        Me.chkShowSiblings.TabIndex = 2
        Me.chkShowSiblings.Text = "Visa rullgardinsmeny för syskon"
        Me.chkShowSiblings.UseVisualStyleBackColor = True
        '
        'frmSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 261)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tabSettings)
        Me.Name = "frmSettings"
        Me.Text = "frmSettings"
        Me.tabSettings.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabSettings As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents btnBackgroundColorProband As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnBackgroundColorHusband As System.Windows.Forms.Button
    Friend WithEvents btnBackgroundColorWife As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents lblFont As System.Windows.Forms.Label
    Friend WithEvents btnFont As System.Windows.Forms.Button
    Friend WithEvents dtpPatronymikon As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblPatronymikon As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents rbDoubleClick As System.Windows.Forms.RadioButton
    Friend WithEvents rbClick As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents txtUnknownParent As System.Windows.Forms.TextBox
    Friend WithEvents lblUnknownParent As System.Windows.Forms.Label
    Friend WithEvents rbIcons As System.Windows.Forms.RadioButton
    Friend WithEvents rbIndent As System.Windows.Forms.RadioButton
    Friend WithEvents chkShowSiblings As System.Windows.Forms.CheckBox
End Class
