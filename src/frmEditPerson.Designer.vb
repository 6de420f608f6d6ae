<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditPerson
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
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.General = New System.Windows.Forms.TabPage()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.lblSex = New System.Windows.Forms.Label()
        Me.optMale = New System.Windows.Forms.RadioButton()
        Me.optFemale = New System.Windows.Forms.RadioButton()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.Birth = New System.Windows.Forms.TabPage()
        Me.lblBirthDate = New System.Windows.Forms.Label()
        Me.txtBirthDate = New System.Windows.Forms.TextBox()
        Me.cboBirthDate = New System.Windows.Forms.ComboBox()
        Me.lblBaptismDate = New System.Windows.Forms.Label()
        Me.txtBaptismDate = New System.Windows.Forms.TextBox()
        Me.cboBaptismDate = New System.Windows.Forms.ComboBox()
        Me.lblBirthPlace = New System.Windows.Forms.Label()
        Me.txtBirthPlace = New System.Windows.Forms.TextBox()
        Me.lblBirthComment = New System.Windows.Forms.Label()
        Me.txtBirthComment = New System.Windows.Forms.TextBox()
        Me.lblBirthSource = New System.Windows.Forms.Label()
        Me.txtBirthSource = New System.Windows.Forms.TextBox()
        Me.Death = New System.Windows.Forms.TabPage()
        Me.lblDeathDate = New System.Windows.Forms.Label()
        Me.txtDeathDate = New System.Windows.Forms.TextBox()
        Me.cboDeathDate = New System.Windows.Forms.ComboBox()
        Me.lblFuneralDate = New System.Windows.Forms.Label()
        Me.txtFuneralDate = New System.Windows.Forms.TextBox()
        Me.cboFuneralDate = New System.Windows.Forms.ComboBox()
        Me.lblDeathPlace = New System.Windows.Forms.Label()
        Me.txtDeathPlace = New System.Windows.Forms.TextBox()
        Me.lblDeathCause = New System.Windows.Forms.Label()
        Me.txtDeathCause = New System.Windows.Forms.TextBox()
        Me.lblDeathComment = New System.Windows.Forms.Label()
        Me.txtDeathComment = New System.Windows.Forms.TextBox()
        Me.lblDeathSource = New System.Windows.Forms.Label()
        Me.txtDeathSource = New System.Windows.Forms.TextBox()
        Me.Tags = New System.Windows.Forms.TabPage()
        Me.lvwTags = New System.Windows.Forms.ListView()
        Me.tabMain.SuspendLayout()
        Me.General.SuspendLayout()
        Me.Birth.SuspendLayout()
        Me.Death.SuspendLayout()
        Me.Tags.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsMain
        '
        Me.tsMain.Location = New System.Drawing.Point(0, 0)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(524, 25)
        Me.tsMain.TabIndex = 0
        '
        'tabMain
        '
        Me.tabMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabMain.Controls.Add(Me.General)
        Me.tabMain.Controls.Add(Me.Birth)
        Me.tabMain.Controls.Add(Me.Death)
        Me.tabMain.Controls.Add(Me.Tags)
        Me.tabMain.Location = New System.Drawing.Point(12, 48)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(500, 441)
        Me.tabMain.TabIndex = 1
        '
        'General
        '
        Me.General.Controls.Add(Me.lblFirstName)
        Me.General.Controls.Add(Me.txtFirstName)
        Me.General.Controls.Add(Me.lblLastName)
        Me.General.Controls.Add(Me.txtLastName)
        Me.General.Controls.Add(Me.lblSex)
        Me.General.Controls.Add(Me.optMale)
        Me.General.Controls.Add(Me.optFemale)
        Me.General.Controls.Add(Me.lblDescription)
        Me.General.Controls.Add(Me.txtComment)
        Me.General.Location = New System.Drawing.Point(4, 22)
        Me.General.Name = "General"
        Me.General.Padding = New System.Windows.Forms.Padding(3)
        Me.General.Size = New System.Drawing.Size(492, 415)
        Me.General.TabIndex = 0
        Me.General.Text = "Allmänt"
        Me.General.UseVisualStyleBackColor = True
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.Location = New System.Drawing.Point(6, 12)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(49, 13)
        Me.lblFirstName.TabIndex = 0
        Me.lblFirstName.Text = "Förnamn"
        '
        'txtFirstName
        '
        Me.txtFirstName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFirstName.Location = New System.Drawing.Point(136, 9)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(348, 20)
        Me.txtFirstName.TabIndex = 1
        '
        'lblLastName
        '
        Me.lblLastName.AutoSize = True
        Me.lblLastName.Location = New System.Drawing.Point(6, 38)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(55, 13)
        Me.lblLastName.TabIndex = 2
        Me.lblLastName.Text = "Efternamn"
        '
        'txtLastName
        '
        Me.txtLastName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLastName.Location = New System.Drawing.Point(136, 35)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(348, 20)
        Me.txtLastName.TabIndex = 3
        '
        'lblSex
        '
        Me.lblSex.AutoSize = True
        Me.lblSex.Location = New System.Drawing.Point(6, 64)
        Me.lblSex.Name = "lblSex"
        Me.lblSex.Size = New System.Drawing.Size(26, 13)
        Me.lblSex.TabIndex = 4
        Me.lblSex.Text = "Kön"
        '
        'optMale
        '
        Me.optMale.AutoSize = True
        Me.optMale.Location = New System.Drawing.Point(136, 62)
        Me.optMale.Name = "optMale"
        Me.optMale.Size = New System.Drawing.Size(46, 17)
        Me.optMale.TabIndex = 5
        Me.optMale.TabStop = True
        Me.optMale.Text = "Man"
        Me.optMale.UseVisualStyleBackColor = True
        '
        'optFemale
        '
        Me.optFemale.AutoSize = True
        Me.optFemale.Location = New System.Drawing.Point(196, 62)
        Me.optFemale.Name = "optFemale"
        Me.optFemale.Size = New System.Drawing.Size(57, 17)
        Me.optFemale.TabIndex = 6
        Me.optFemale.TabStop = True
        Me.optFemale.Text = "Kvinna"
        Me.optFemale.UseVisualStyleBackColor = True
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(6, 94)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(66, 13)
        Me.lblDescription.TabIndex = 7
        Me.lblDescription.Text = "Anteckningar"
        '
        'txtComment
        '
        Me.txtComment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComment.Location = New System.Drawing.Point(6, 112)
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComment.Size = New System.Drawing.Size(478, 295)
        Me.txtComment.TabIndex = 8
        '
        'Birth
        '
        Me.Birth.Controls.Add(Me.lblBirthDate)
        Me.Birth.Controls.Add(Me.txtBirthDate)
        Me.Birth.Controls.Add(Me.cboBirthDate)
        Me.Birth.Controls.Add(Me.lblBaptismDate)
        Me.Birth.Controls.Add(Me.txtBaptismDate)
        Me.Birth.Controls.Add(Me.cboBaptismDate)
        Me.Birth.Controls.Add(Me.lblBirthPlace)
        Me.Birth.Controls.Add(Me.txtBirthPlace)
        Me.Birth.Controls.Add(Me.lblBirthComment)
        Me.Birth.Controls.Add(Me.txtBirthComment)
        Me.Birth.Controls.Add(Me.lblBirthSource)
        Me.Birth.Controls.Add(Me.txtBirthSource)
        Me.Birth.Location = New System.Drawing.Point(4, 22)
        Me.Birth.Name = "Birth"
        Me.Birth.Padding = New System.Windows.Forms.Padding(3)
        Me.Birth.Size = New System.Drawing.Size(492, 415)
        Me.Birth.TabIndex = 1
        Me.Birth.Text = "Födelse"
        Me.Birth.UseVisualStyleBackColor = True
        '
        'lblBirthDate
        '
        Me.lblBirthDate.AutoSize = True
        Me.lblBirthDate.Location = New System.Drawing.Point(6, 12)
        Me.lblBirthDate.Name = "lblBirthDate"
        Me.lblBirthDate.Size = New System.Drawing.Size(68, 13)
        Me.lblBirthDate.TabIndex = 0
        Me.lblBirthDate.Text = "Födelsedatum"
        '
        'txtBirthDate
        '
        Me.txtBirthDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBirthDate.Location = New System.Drawing.Point(136, 9)
        Me.txtBirthDate.Name = "txtBirthDate"
        Me.txtBirthDate.Size = New System.Drawing.Size(242, 20)
        Me.txtBirthDate.TabIndex = 1
        '
        'cboBirthDate
        '
        Me.cboBirthDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboBirthDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBirthDate.Location = New System.Drawing.Point(384, 9)
        Me.cboBirthDate.Name = "cboBirthDate"
        Me.cboBirthDate.Size = New System.Drawing.Size(100, 21)
        Me.cboBirthDate.TabIndex = 2
        '
        'lblBaptismDate
        '
        Me.lblBaptismDate.AutoSize = True
        Me.lblBaptismDate.Location = New System.Drawing.Point(6, 38)
        Me.lblBaptismDate.Name = "lblBaptismDate"
        Me.lblBaptismDate.Size = New System.Drawing.Size(52, 13)
        Me.lblBaptismDate.TabIndex = 3
        Me.lblBaptismDate.Text = "Dopdatum"
        '
        'txtBaptismDate
        '
        Me.txtBaptismDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBaptismDate.Location = New System.Drawing.Point(136, 35)
        Me.txtBaptismDate.Name = "txtBaptismDate"
        Me.txtBaptismDate.Size = New System.Drawing.Size(242, 20)
        Me.txtBaptismDate.TabIndex = 4
        '
        'cboBaptismDate
        '
        Me.cboBaptismDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboBaptismDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBaptismDate.Location = New System.Drawing.Point(384, 35)
        Me.cboBaptismDate.Name = "cboBaptismDate"
        Me.cboBaptismDate.Size = New System.Drawing.Size(100, 21)
        Me.cboBaptismDate.TabIndex = 5
        '
        'lblBirthPlace
        '
        Me.lblBirthPlace.AutoSize = True
        Me.lblBirthPlace.Location = New System.Drawing.Point(6, 64)
        Me.lblBirthPlace.Name = "lblBirthPlace"
        Me.lblBirthPlace.Size = New System.Drawing.Size(55, 13)
        Me.lblBirthPlace.TabIndex = 6
        Me.lblBirthPlace.Text = "Födelseort"
        '
        'txtBirthPlace
        '
        Me.txtBirthPlace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBirthPlace.Location = New System.Drawing.Point(136, 61)
        Me.txtBirthPlace.Name = "txtBirthPlace"
        Me.txtBirthPlace.Size = New System.Drawing.Size(348, 20)
        Me.txtBirthPlace.TabIndex = 7
        '
        'lblBirthComment
        '
        Me.lblBirthComment.AutoSize = True
        Me.lblBirthComment.Location = New System.Drawing.Point(6, 90)
        Me.lblBirthComment.Name = "lblBirthComment"
        Me.lblBirthComment.Size = New System.Drawing.Size(60, 13)
        Me.lblBirthComment.TabIndex = 8
        Me.lblBirthComment.Text = "Kommentar"
        '
        'txtBirthComment
        '
        Me.txtBirthComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBirthComment.Location = New System.Drawing.Point(136, 87)
        Me.txtBirthComment.Name = "txtBirthComment"
        Me.txtBirthComment.Size = New System.Drawing.Size(348, 20)
        Me.txtBirthComment.TabIndex = 9
        '
        'lblBirthSource
        '
        Me.lblBirthSource.AutoSize = True
        Me.lblBirthSource.Location = New System.Drawing.Point(6, 116)
        Me.lblBirthSource.Name = "lblBirthSource"
        Me.lblBirthSource.Size = New System.Drawing.Size(33, 13)
        Me.lblBirthSource.TabIndex = 10
        Me.lblBirthSource.Text = "Källa"
        '
        'txtBirthSource
        '
        Me.txtBirthSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBirthSource.Location = New System.Drawing.Point(136, 113)
        Me.txtBirthSource.Name = "txtBirthSource"
        Me.txtBirthSource.Size = New System.Drawing.Size(348, 20)
        Me.txtBirthSource.TabIndex = 11
        '
        'Death
        '
        Me.Death.Controls.Add(Me.lblDeathDate)
        Me.Death.Controls.Add(Me.txtDeathDate)
        Me.Death.Controls.Add(Me.cboDeathDate)
        Me.Death.Controls.Add(Me.lblFuneralDate)
        Me.Death.Controls.Add(Me.txtFuneralDate)
        Me.Death.Controls.Add(Me.cboFuneralDate)
        Me.Death.Controls.Add(Me.lblDeathPlace)
        Me.Death.Controls.Add(Me.txtDeathPlace)
        Me.Death.Controls.Add(Me.lblDeathCause)
        Me.Death.Controls.Add(Me.txtDeathCause)
        Me.Death.Controls.Add(Me.lblDeathComment)
        Me.Death.Controls.Add(Me.txtDeathComment)
        Me.Death.Controls.Add(Me.lblDeathSource)
        Me.Death.Controls.Add(Me.txtDeathSource)
        Me.Death.Location = New System.Drawing.Point(4, 22)
        Me.Death.Name = "Death"
        Me.Death.Padding = New System.Windows.Forms.Padding(3)
        Me.Death.Size = New System.Drawing.Size(492, 415)
        Me.Death.TabIndex = 2
        Me.Death.Text = "Död"
        Me.Death.UseVisualStyleBackColor = True
        '
        'lblDeathDate
        '
        Me.lblDeathDate.AutoSize = True
        Me.lblDeathDate.Location = New System.Drawing.Point(6, 12)
        Me.lblDeathDate.Name = "lblDeathDate"
        Me.lblDeathDate.Size = New System.Drawing.Size(57, 13)
        Me.lblDeathDate.TabIndex = 0
        Me.lblDeathDate.Text = "Dödsdatum"
        '
        'txtDeathDate
        '
        Me.txtDeathDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDeathDate.Location = New System.Drawing.Point(136, 9)
        Me.txtDeathDate.Name = "txtDeathDate"
        Me.txtDeathDate.Size = New System.Drawing.Size(242, 20)
        Me.txtDeathDate.TabIndex = 1
        '
        'cboDeathDate
        '
        Me.cboDeathDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboDeathDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDeathDate.Location = New System.Drawing.Point(384, 9)
        Me.cboDeathDate.Name = "cboDeathDate"
        Me.cboDeathDate.Size = New System.Drawing.Size(100, 21)
        Me.cboDeathDate.TabIndex = 2
        '
        'lblFuneralDate
        '
        Me.lblFuneralDate.AutoSize = True
        Me.lblFuneralDate.Location = New System.Drawing.Point(6, 38)
        Me.lblFuneralDate.Name = "lblFuneralDate"
        Me.lblFuneralDate.Size = New System.Drawing.Size(88, 13)
        Me.lblFuneralDate.TabIndex = 3
        Me.lblFuneralDate.Text = "Begravningsdatum"
        '
        'txtFuneralDate
        '
        Me.txtFuneralDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFuneralDate.Location = New System.Drawing.Point(136, 35)
        Me.txtFuneralDate.Name = "txtFuneralDate"
        Me.txtFuneralDate.Size = New System.Drawing.Size(242, 20)
        Me.txtFuneralDate.TabIndex = 4
        '
        'cboFuneralDate
        '
        Me.cboFuneralDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboFuneralDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFuneralDate.Location = New System.Drawing.Point(384, 35)
        Me.cboFuneralDate.Name = "cboFuneralDate"
        Me.cboFuneralDate.Size = New System.Drawing.Size(100, 21)
        Me.cboFuneralDate.TabIndex = 5
        '
        'lblDeathPlace
        '
        Me.lblDeathPlace.AutoSize = True
        Me.lblDeathPlace.Location = New System.Drawing.Point(6, 64)
        Me.lblDeathPlace.Name = "lblDeathPlace"
        Me.lblDeathPlace.Size = New System.Drawing.Size(44, 13)
        Me.lblDeathPlace.TabIndex = 6
        Me.lblDeathPlace.Text = "Dödsort"
        '
        'txtDeathPlace
        '
        Me.txtDeathPlace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDeathPlace.Location = New System.Drawing.Point(136, 61)
        Me.txtDeathPlace.Name = "txtDeathPlace"
        Me.txtDeathPlace.Size = New System.Drawing.Size(348, 20)
        Me.txtDeathPlace.TabIndex = 7
        '
        'lblDeathCause
        '
        Me.lblDeathCause.AutoSize = True
        Me.lblDeathCause.Location = New System.Drawing.Point(6, 90)
        Me.lblDeathCause.Name = "lblDeathCause"
        Me.lblDeathCause.Size = New System.Drawing.Size(54, 13)
        Me.lblDeathCause.TabIndex = 8
        Me.lblDeathCause.Text = "Dödsorsak"
        '
        'txtDeathCause
        '
        Me.txtDeathCause.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDeathCause.Location = New System.Drawing.Point(136, 87)
        Me.txtDeathCause.Name = "txtDeathCause"
        Me.txtDeathCause.Size = New System.Drawing.Size(348, 20)
        Me.txtDeathCause.TabIndex = 9
        '
        'lblDeathComment
        '
        Me.lblDeathComment.AutoSize = True
        Me.lblDeathComment.Location = New System.Drawing.Point(6, 116)
        Me.lblDeathComment.Name = "lblDeathComment"
        Me.lblDeathComment.Size = New System.Drawing.Size(60, 13)
        Me.lblDeathComment.TabIndex = 10
        Me.lblDeathComment.Text = "Kommentar"
        '
        'txtDeathComment
        '
        Me.txtDeathComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDeathComment.Location = New System.Drawing.Point(136, 113)
        Me.txtDeathComment.Name = "txtDeathComment"
        Me.txtDeathComment.Size = New System.Drawing.Size(348, 20)
        Me.txtDeathComment.TabIndex = 11
        '
        'lblDeathSource
        '
        Me.lblDeathSource.AutoSize = True
        Me.lblDeathSource.Location = New System.Drawing.Point(6, 142)
        Me.lblDeathSource.Name = "lblDeathSource"
        Me.lblDeathSource.Size = New System.Drawing.Size(33, 13)
        Me.lblDeathSource.TabIndex = 12
        Me.lblDeathSource.Text = "Källa"
        '
        'txtDeathSource
        '
        Me.txtDeathSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDeathSource.Location = New System.Drawing.Point(136, 139)
        Me.txtDeathSource.Name = "txtDeathSource"
        Me.txtDeathSource.Size = New System.Drawing.Size(348, 20)
        Me.txtDeathSource.TabIndex = 13
        '
        'Tags
        '
        Me.Tags.Controls.Add(Me.lvwTags)
        Me.Tags.Location = New System.Drawing.Point(4, 22)
        Me.Tags.Name = "Tags"
        Me.Tags.Padding = New System.Windows.Forms.Padding(3)
        Me.Tags.Size = New System.Drawing.Size(492, 415)
        Me.Tags.TabIndex = 3
        Me.Tags.Text = "Taggar"
        Me.Tags.UseVisualStyleBackColor = True
        '
        'lvwTags
        '
        Me.lvwTags.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwTags.Location = New System.Drawing.Point(3, 3)
        Me.lvwTags.Name = "lvwTags"
        Me.lvwTags.Size = New System.Drawing.Size(486, 409)
        Me.lvwTags.TabIndex = 0
        Me.lvwTags.UseCompatibleStateImageBehavior = False
        '
        'frmEditPerson
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(524, 501)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.tsMain)
        Me.MinimumSize = New System.Drawing.Size(540, 540)
        Me.Name = "frmEditPerson"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmEditPerson"
        Me.tabMain.ResumeLayout(False)
        Me.General.ResumeLayout(False)
        Me.General.PerformLayout()
        Me.Birth.ResumeLayout(False)
        Me.Birth.PerformLayout()
        Me.Death.ResumeLayout(False)
        Me.Death.PerformLayout()
        Me.Tags.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents General As System.Windows.Forms.TabPage
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents lblSex As System.Windows.Forms.Label
    Friend WithEvents optMale As System.Windows.Forms.RadioButton
    Friend WithEvents optFemale As System.Windows.Forms.RadioButton
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents Birth As System.Windows.Forms.TabPage
    Friend WithEvents lblBirthDate As System.Windows.Forms.Label
    Friend WithEvents txtBirthDate As System.Windows.Forms.TextBox
    Friend WithEvents cboBirthDate As System.Windows.Forms.ComboBox
    Friend WithEvents lblBaptismDate As System.Windows.Forms.Label
    Friend WithEvents txtBaptismDate As System.Windows.Forms.TextBox
    Friend WithEvents cboBaptismDate As System.Windows.Forms.ComboBox
    Friend WithEvents lblBirthPlace As System.Windows.Forms.Label
    Friend WithEvents txtBirthPlace As System.Windows.Forms.TextBox
    Friend WithEvents lblBirthComment As System.Windows.Forms.Label
    Friend WithEvents txtBirthComment As System.Windows.Forms.TextBox
    Friend WithEvents lblBirthSource As System.Windows.Forms.Label
    Friend WithEvents txtBirthSource As System.Windows.Forms.TextBox
    Friend WithEvents Death As System.Windows.Forms.TabPage
    Friend WithEvents lblDeathDate As System.Windows.Forms.Label
    Friend WithEvents txtDeathDate As System.Windows.Forms.TextBox
    Friend WithEvents cboDeathDate As System.Windows.Forms.ComboBox
    Friend WithEvents lblFuneralDate As System.Windows.Forms.Label
    Friend WithEvents txtFuneralDate As System.Windows.Forms.TextBox
    Friend WithEvents cboFuneralDate As System.Windows.Forms.ComboBox
    Friend WithEvents lblDeathPlace As System.Windows.Forms.Label
    Friend WithEvents txtDeathPlace As System.Windows.Forms.TextBox
    Friend WithEvents lblDeathCause As System.Windows.Forms.Label
    Friend WithEvents txtDeathCause As System.Windows.Forms.TextBox
    Friend WithEvents lblDeathComment As System.Windows.Forms.Label
    Friend WithEvents txtDeathComment As System.Windows.Forms.TextBox
    Friend WithEvents lblDeathSource As System.Windows.Forms.Label
    Friend WithEvents txtDeathSource As System.Windows.Forms.TextBox
    Friend WithEvents Tags As System.Windows.Forms.TabPage
    Friend WithEvents lvwTags As System.Windows.Forms.ListView
End Class
