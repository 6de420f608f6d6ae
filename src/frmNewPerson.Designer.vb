<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewPerson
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
        Me.rbNewPerson = New System.Windows.Forms.RadioButton()
        Me.rbExistingPerson = New System.Windows.Forms.RadioButton()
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
        Me.cboBirthDate = New System.Windows.Forms.ComboBox()
        Me.txtBirthDate = New System.Windows.Forms.TextBox()
        Me.lblBaptismDate = New System.Windows.Forms.Label()
        Me.cboBaptismDate = New System.Windows.Forms.ComboBox()
        Me.txtBaptismDate = New System.Windows.Forms.TextBox()
        Me.lblBirthPlace = New System.Windows.Forms.Label()
        Me.txtBirthPlace = New System.Windows.Forms.TextBox()
        Me.lblBirthComment = New System.Windows.Forms.Label()
        Me.txtBirthComment = New System.Windows.Forms.TextBox()
        Me.lblBirthSource = New System.Windows.Forms.Label()
        Me.txtBirthSource = New System.Windows.Forms.TextBox()
        Me.Marriage = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboWeddingDate = New System.Windows.Forms.ComboBox()
        Me.txtWeddingDate = New System.Windows.Forms.TextBox()
        Me.lblWeddingPlace = New System.Windows.Forms.Label()
        Me.txtWeddingPlace = New System.Windows.Forms.TextBox()
        Me.lblWeddingComment = New System.Windows.Forms.Label()
        Me.txtWeddingComment = New System.Windows.Forms.TextBox()
        Me.lblWeddingSource = New System.Windows.Forms.Label()
        Me.txtWeddingSource = New System.Windows.Forms.TextBox()
        Me.lblDivorce = New System.Windows.Forms.Label()
        Me.cboDivorceDate = New System.Windows.Forms.ComboBox()
        Me.txtDivorce = New System.Windows.Forms.TextBox()
        Me.lblEngagementDate = New System.Windows.Forms.Label()
        Me.cboEngagementDate = New System.Windows.Forms.ComboBox()
        Me.txtEngagementDate = New System.Windows.Forms.TextBox()
        Me.lblEngagementPlace = New System.Windows.Forms.Label()
        Me.txtEngagementPlace = New System.Windows.Forms.TextBox()
        Me.lblWeddingText = New System.Windows.Forms.Label()
        Me.txtWeddingText = New System.Windows.Forms.TextBox()
        Me.Death = New System.Windows.Forms.TabPage()
        Me.lblDeathDate = New System.Windows.Forms.Label()
        Me.cboDeathDate = New System.Windows.Forms.ComboBox()
        Me.txtDeathDate = New System.Windows.Forms.TextBox()
        Me.lblFuneralDate = New System.Windows.Forms.Label()
        Me.cboFuneralDate = New System.Windows.Forms.ComboBox()
        Me.txtFuneralDate = New System.Windows.Forms.TextBox()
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
        Me.gbMain = New System.Windows.Forms.GroupBox()
        Me.lblSearchFirstName = New System.Windows.Forms.Label()
        Me.txtSearchFirstName = New System.Windows.Forms.TextBox()
        Me.lblSearchLastName = New System.Windows.Forms.Label()
        Me.txtSearchLastName = New System.Windows.Forms.TextBox()
        Me.lblSearchBirthDate = New System.Windows.Forms.Label()
        Me.txtSearchBirthDate = New System.Windows.Forms.TextBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.lvwSearch = New System.Windows.Forms.ListView()
        Me.gbParents = New System.Windows.Forms.GroupBox()
        Me.lvwParents = New System.Windows.Forms.ListView()
        Me.tabMain.SuspendLayout()
        Me.General.SuspendLayout()
        Me.Birth.SuspendLayout()
        Me.Marriage.SuspendLayout()
        Me.Death.SuspendLayout()
        Me.Tags.SuspendLayout()
        Me.gbMain.SuspendLayout()
        Me.gbParents.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsMain
        '
        Me.tsMain.Location = New System.Drawing.Point(0, 0)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(524, 25)
        Me.tsMain.TabIndex = 0
        Me.tsMain.Text = "tsMain"
        '
        'rbNewPerson
        '
        Me.rbNewPerson.AutoSize = True
        Me.rbNewPerson.Checked = True
        Me.rbNewPerson.Location = New System.Drawing.Point(12, 44)
        Me.rbNewPerson.Name = "rbNewPerson"
        Me.rbNewPerson.Size = New System.Drawing.Size(77, 17)
        Me.rbNewPerson.TabIndex = 1
        Me.rbNewPerson.TabStop = True
        Me.rbNewPerson.Text = "Ny person"
        Me.rbNewPerson.UseVisualStyleBackColor = True
        '
        'rbExistingPerson
        '
        Me.rbExistingPerson.AutoSize = True
        Me.rbExistingPerson.Location = New System.Drawing.Point(120, 44)
        Me.rbExistingPerson.Name = "rbExistingPerson"
        Me.rbExistingPerson.Size = New System.Drawing.Size(103, 17)
        Me.rbExistingPerson.TabIndex = 2
        Me.rbExistingPerson.Text = "Befintlig person"
        Me.rbExistingPerson.UseVisualStyleBackColor = True
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.General)
        Me.tabMain.Controls.Add(Me.Birth)
        Me.tabMain.Controls.Add(Me.Marriage)
        Me.tabMain.Controls.Add(Me.Death)
        Me.tabMain.Controls.Add(Me.Tags)
        Me.tabMain.Location = New System.Drawing.Point(12, 66)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(500, 427)
        Me.tabMain.TabIndex = 3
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
        Me.General.Size = New System.Drawing.Size(492, 401)
        Me.General.TabIndex = 0
        Me.General.Text = "Allmänt"
        Me.General.UseVisualStyleBackColor = True
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.Location = New System.Drawing.Point(6, 11)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(46, 13)
        Me.lblFirstName.TabIndex = 0
        Me.lblFirstName.Text = "Förnamn"
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(120, 8)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(348, 20)
        Me.txtFirstName.TabIndex = 1
        '
        'lblLastName
        '
        Me.lblLastName.AutoSize = True
        Me.lblLastName.Location = New System.Drawing.Point(6, 36)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(58, 13)
        Me.lblLastName.TabIndex = 2
        Me.lblLastName.Text = "Efternamn"
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(120, 33)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(348, 20)
        Me.txtLastName.TabIndex = 3
        '
        'lblSex
        '
        Me.lblSex.AutoSize = True
        Me.lblSex.Location = New System.Drawing.Point(6, 61)
        Me.lblSex.Name = "lblSex"
        Me.lblSex.Size = New System.Drawing.Size(22, 13)
        Me.lblSex.TabIndex = 4
        Me.lblSex.Text = "Kön"
        '
        'optMale
        '
        Me.optMale.AutoSize = True
        Me.optMale.Location = New System.Drawing.Point(120, 59)
        Me.optMale.Name = "optMale"
        Me.optMale.Size = New System.Drawing.Size(46, 17)
        Me.optMale.TabIndex = 5
        Me.optMale.Text = "Man"
        Me.optMale.UseVisualStyleBackColor = True
        '
        'optFemale
        '
        Me.optFemale.AutoSize = True
        Me.optFemale.Location = New System.Drawing.Point(190, 59)
        Me.optFemale.Name = "optFemale"
        Me.optFemale.Size = New System.Drawing.Size(57, 17)
        Me.optFemale.TabIndex = 6
        Me.optFemale.Text = "Kvinna"
        Me.optFemale.UseVisualStyleBackColor = True
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(6, 86)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(70, 13)
        Me.lblDescription.TabIndex = 7
        Me.lblDescription.Text = "Beskrivning"
        '
        'txtComment
        '
        Me.txtComment.Multiline = True
        Me.txtComment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComment.Location = New System.Drawing.Point(10, 102)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(472, 279)
        Me.txtComment.TabIndex = 8
        '
        'Birth
        '
        Me.Birth.Controls.Add(Me.lblBirthDate)
        Me.Birth.Controls.Add(Me.cboBirthDate)
        Me.Birth.Controls.Add(Me.txtBirthDate)
        Me.Birth.Controls.Add(Me.lblBaptismDate)
        Me.Birth.Controls.Add(Me.cboBaptismDate)
        Me.Birth.Controls.Add(Me.txtBaptismDate)
        Me.Birth.Controls.Add(Me.lblBirthPlace)
        Me.Birth.Controls.Add(Me.txtBirthPlace)
        Me.Birth.Controls.Add(Me.lblBirthComment)
        Me.Birth.Controls.Add(Me.txtBirthComment)
        Me.Birth.Controls.Add(Me.lblBirthSource)
        Me.Birth.Controls.Add(Me.txtBirthSource)
        Me.Birth.Location = New System.Drawing.Point(4, 22)
        Me.Birth.Name = "Birth"
        Me.Birth.Padding = New System.Windows.Forms.Padding(3)
        Me.Birth.Size = New System.Drawing.Size(492, 401)
        Me.Birth.TabIndex = 1
        Me.Birth.Text = "Födelse"
        Me.Birth.UseVisualStyleBackColor = True
        '
        'lblBirthDate
        '
        Me.lblBirthDate.AutoSize = True
        Me.lblBirthDate.Location = New System.Drawing.Point(6, 11)
        Me.lblBirthDate.Name = "lblBirthDate"
        Me.lblBirthDate.Size = New System.Drawing.Size(76, 13)
        Me.lblBirthDate.TabIndex = 0
        Me.lblBirthDate.Text = "Födelsedatum"
        '
        'cboBirthDate
        '
        Me.cboBirthDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBirthDate.FormattingEnabled = True
        Me.cboBirthDate.Location = New System.Drawing.Point(120, 8)
        Me.cboBirthDate.Name = "cboBirthDate"
        Me.cboBirthDate.Size = New System.Drawing.Size(100, 21)
        Me.cboBirthDate.TabIndex = 1
        '
        'txtBirthDate
        '
        Me.txtBirthDate.Location = New System.Drawing.Point(226, 8)
        Me.txtBirthDate.Name = "txtBirthDate"
        Me.txtBirthDate.Size = New System.Drawing.Size(242, 20)
        Me.txtBirthDate.TabIndex = 2
        '
        'lblBaptismDate
        '
        Me.lblBaptismDate.AutoSize = True
        Me.lblBaptismDate.Location = New System.Drawing.Point(6, 36)
        Me.lblBaptismDate.Name = "lblBaptismDate"
        Me.lblBaptismDate.Size = New System.Drawing.Size(52, 13)
        Me.lblBaptismDate.TabIndex = 3
        Me.lblBaptismDate.Text = "Dopdatum"
        '
        'cboBaptismDate
        '
        Me.cboBaptismDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBaptismDate.FormattingEnabled = True
        Me.cboBaptismDate.Location = New System.Drawing.Point(120, 33)
        Me.cboBaptismDate.Name = "cboBaptismDate"
        Me.cboBaptismDate.Size = New System.Drawing.Size(100, 21)
        Me.cboBaptismDate.TabIndex = 4
        '
        'txtBaptismDate
        '
        Me.txtBaptismDate.Location = New System.Drawing.Point(226, 33)
        Me.txtBaptismDate.Name = "txtBaptismDate"
        Me.txtBaptismDate.Size = New System.Drawing.Size(242, 20)
        Me.txtBaptismDate.TabIndex = 5
        '
        'lblBirthPlace
        '
        Me.lblBirthPlace.AutoSize = True
        Me.lblBirthPlace.Location = New System.Drawing.Point(6, 61)
        Me.lblBirthPlace.Name = "lblBirthPlace"
        Me.lblBirthPlace.Size = New System.Drawing.Size(64, 13)
        Me.lblBirthPlace.TabIndex = 6
        Me.lblBirthPlace.Text = "Födelseort"
        '
        'txtBirthPlace
        '
        Me.txtBirthPlace.Location = New System.Drawing.Point(120, 58)
        Me.txtBirthPlace.Name = "txtBirthPlace"
        Me.txtBirthPlace.Size = New System.Drawing.Size(348, 20)
        Me.txtBirthPlace.TabIndex = 7
        '
        'lblBirthComment
        '
        Me.lblBirthComment.AutoSize = True
        Me.lblBirthComment.Location = New System.Drawing.Point(6, 86)
        Me.lblBirthComment.Name = "lblBirthComment"
        Me.lblBirthComment.Size = New System.Drawing.Size(58, 13)
        Me.lblBirthComment.TabIndex = 8
        Me.lblBirthComment.Text = "Kommentar"
        '
        'txtBirthComment
        '
        Me.txtBirthComment.Location = New System.Drawing.Point(120, 83)
        Me.txtBirthComment.Name = "txtBirthComment"
        Me.txtBirthComment.Size = New System.Drawing.Size(348, 20)
        Me.txtBirthComment.TabIndex = 9
        '
        'lblBirthSource
        '
        Me.lblBirthSource.AutoSize = True
        Me.lblBirthSource.Location = New System.Drawing.Point(6, 111)
        Me.lblBirthSource.Name = "lblBirthSource"
        Me.lblBirthSource.Size = New System.Drawing.Size(34, 13)
        Me.lblBirthSource.TabIndex = 10
        Me.lblBirthSource.Text = "Källa"
        '
        'txtBirthSource
        '
        Me.txtBirthSource.Location = New System.Drawing.Point(120, 108)
        Me.txtBirthSource.Name = "txtBirthSource"
        Me.txtBirthSource.Size = New System.Drawing.Size(348, 20)
        Me.txtBirthSource.TabIndex = 11
        '
        'Marriage
        '
        Me.Marriage.Controls.Add(Me.Label2)
        Me.Marriage.Controls.Add(Me.cboWeddingDate)
        Me.Marriage.Controls.Add(Me.txtWeddingDate)
        Me.Marriage.Controls.Add(Me.lblWeddingPlace)
        Me.Marriage.Controls.Add(Me.txtWeddingPlace)
        Me.Marriage.Controls.Add(Me.lblWeddingComment)
        Me.Marriage.Controls.Add(Me.txtWeddingComment)
        Me.Marriage.Controls.Add(Me.lblWeddingSource)
        Me.Marriage.Controls.Add(Me.txtWeddingSource)
        Me.Marriage.Controls.Add(Me.lblDivorce)
        Me.Marriage.Controls.Add(Me.cboDivorceDate)
        Me.Marriage.Controls.Add(Me.txtDivorce)
        Me.Marriage.Controls.Add(Me.lblEngagementDate)
        Me.Marriage.Controls.Add(Me.cboEngagementDate)
        Me.Marriage.Controls.Add(Me.txtEngagementDate)
        Me.Marriage.Controls.Add(Me.lblEngagementPlace)
        Me.Marriage.Controls.Add(Me.txtEngagementPlace)
        Me.Marriage.Controls.Add(Me.lblWeddingText)
        Me.Marriage.Controls.Add(Me.txtWeddingText)
        Me.Marriage.Location = New System.Drawing.Point(4, 22)
        Me.Marriage.Name = "Marriage"
        Me.Marriage.Padding = New System.Windows.Forms.Padding(3)
        Me.Marriage.Size = New System.Drawing.Size(492, 401)
        Me.Marriage.TabIndex = 2
        Me.Marriage.Text = "Vigsel"
        Me.Marriage.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Vigseldatum"
        '
        'cboWeddingDate
        '
        Me.cboWeddingDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWeddingDate.FormattingEnabled = True
        Me.cboWeddingDate.Location = New System.Drawing.Point(120, 8)
        Me.cboWeddingDate.Name = "cboWeddingDate"
        Me.cboWeddingDate.Size = New System.Drawing.Size(100, 21)
        Me.cboWeddingDate.TabIndex = 1
        '
        'txtWeddingDate
        '
        Me.txtWeddingDate.Location = New System.Drawing.Point(226, 8)
        Me.txtWeddingDate.Name = "txtWeddingDate"
        Me.txtWeddingDate.Size = New System.Drawing.Size(242, 20)
        Me.txtWeddingDate.TabIndex = 2
        '
        'lblWeddingPlace
        '
        Me.lblWeddingPlace.AutoSize = True
        Me.lblWeddingPlace.Location = New System.Drawing.Point(6, 36)
        Me.lblWeddingPlace.Name = "lblWeddingPlace"
        Me.lblWeddingPlace.Size = New System.Drawing.Size(58, 13)
        Me.lblWeddingPlace.TabIndex = 3
        Me.lblWeddingPlace.Text = "Vigselort"
        '
        'txtWeddingPlace
        '
        Me.txtWeddingPlace.Location = New System.Drawing.Point(120, 33)
        Me.txtWeddingPlace.Name = "txtWeddingPlace"
        Me.txtWeddingPlace.Size = New System.Drawing.Size(348, 20)
        Me.txtWeddingPlace.TabIndex = 4
        '
        'lblWeddingComment
        '
        Me.lblWeddingComment.AutoSize = True
        Me.lblWeddingComment.Location = New System.Drawing.Point(6, 61)
        Me.lblWeddingComment.Name = "lblWeddingComment"
        Me.lblWeddingComment.Size = New System.Drawing.Size(58, 13)
        Me.lblWeddingComment.TabIndex = 5
        Me.lblWeddingComment.Text = "Kommentar"
        '
        'txtWeddingComment
        '
        Me.txtWeddingComment.Location = New System.Drawing.Point(120, 58)
        Me.txtWeddingComment.Name = "txtWeddingComment"
        Me.txtWeddingComment.Size = New System.Drawing.Size(348, 20)
        Me.txtWeddingComment.TabIndex = 6
        '
        'lblWeddingSource
        '
        Me.lblWeddingSource.AutoSize = True
        Me.lblWeddingSource.Location = New System.Drawing.Point(6, 86)
        Me.lblWeddingSource.Name = "lblWeddingSource"
        Me.lblWeddingSource.Size = New System.Drawing.Size(34, 13)
        Me.lblWeddingSource.TabIndex = 7
        Me.lblWeddingSource.Text = "Källa"
        '
        'txtWeddingSource
        '
        Me.txtWeddingSource.Location = New System.Drawing.Point(120, 83)
        Me.txtWeddingSource.Name = "txtWeddingSource"
        Me.txtWeddingSource.Size = New System.Drawing.Size(348, 20)
        Me.txtWeddingSource.TabIndex = 8
        '
        'lblDivorce
        '
        Me.lblDivorce.AutoSize = True
        Me.lblDivorce.Location = New System.Drawing.Point(6, 111)
        Me.lblDivorce.Name = "lblDivorce"
        Me.lblDivorce.Size = New System.Drawing.Size(64, 13)
        Me.lblDivorce.TabIndex = 9
        Me.lblDivorce.Text = "Skilsmässa"
        '
        'cboDivorceDate
        '
        Me.cboDivorceDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDivorceDate.FormattingEnabled = True
        Me.cboDivorceDate.Location = New System.Drawing.Point(120, 108)
        Me.cboDivorceDate.Name = "cboDivorceDate"
        Me.cboDivorceDate.Size = New System.Drawing.Size(100, 21)
        Me.cboDivorceDate.TabIndex = 10
        '
        'txtDivorce
        '
        Me.txtDivorce.Location = New System.Drawing.Point(226, 108)
        Me.txtDivorce.Name = "txtDivorce"
        Me.txtDivorce.Size = New System.Drawing.Size(242, 20)
        Me.txtDivorce.TabIndex = 11
        '
        'lblEngagementDate
        '
        Me.lblEngagementDate.AutoSize = True
        Me.lblEngagementDate.Location = New System.Drawing.Point(6, 136)
        Me.lblEngagementDate.Name = "lblEngagementDate"
        Me.lblEngagementDate.Size = New System.Drawing.Size(100, 13)
        Me.lblEngagementDate.TabIndex = 12
        Me.lblEngagementDate.Text = "Förlovningsdatum"
        '
        'cboEngagementDate
        '
        Me.cboEngagementDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEngagementDate.FormattingEnabled = True
        Me.cboEngagementDate.Location = New System.Drawing.Point(120, 133)
        Me.cboEngagementDate.Name = "cboEngagementDate"
        Me.cboEngagementDate.Size = New System.Drawing.Size(100, 21)
        Me.cboEngagementDate.TabIndex = 13
        '
        'txtEngagementDate
        '
        Me.txtEngagementDate.Location = New System.Drawing.Point(226, 133)
        Me.txtEngagementDate.Name = "txtEngagementDate"
        Me.txtEngagementDate.Size = New System.Drawing.Size(242, 20)
        Me.txtEngagementDate.TabIndex = 14
        '
        'lblEngagementPlace
        '
        Me.lblEngagementPlace.AutoSize = True
        Me.lblEngagementPlace.Location = New System.Drawing.Point(6, 161)
        Me.lblEngagementPlace.Name = "lblEngagementPlace"
        Me.lblEngagementPlace.Size = New System.Drawing.Size(88, 13)
        Me.lblEngagementPlace.TabIndex = 15
        Me.lblEngagementPlace.Text = "Förlovningsort"
        '
        'txtEngagementPlace
        '
        Me.txtEngagementPlace.Location = New System.Drawing.Point(120, 158)
        Me.txtEngagementPlace.Name = "txtEngagementPlace"
        Me.txtEngagementPlace.Size = New System.Drawing.Size(348, 20)
        Me.txtEngagementPlace.TabIndex = 16
        '
        'lblWeddingText
        '
        Me.lblWeddingText.AutoSize = True
        Me.lblWeddingText.Location = New System.Drawing.Point(6, 186)
        Me.lblWeddingText.Name = "lblWeddingText"
        Me.lblWeddingText.Size = New System.Drawing.Size(28, 13)
        Me.lblWeddingText.TabIndex = 17
        Me.lblWeddingText.Text = "Text"
        '
        'txtWeddingText
        '
        Me.txtWeddingText.Multiline = True
        Me.txtWeddingText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtWeddingText.Location = New System.Drawing.Point(120, 183)
        Me.txtWeddingText.Name = "txtWeddingText"
        Me.txtWeddingText.Size = New System.Drawing.Size(348, 197)
        Me.txtWeddingText.TabIndex = 18
        '
        'Death
        '
        Me.Death.Controls.Add(Me.lblDeathDate)
        Me.Death.Controls.Add(Me.cboDeathDate)
        Me.Death.Controls.Add(Me.txtDeathDate)
        Me.Death.Controls.Add(Me.lblFuneralDate)
        Me.Death.Controls.Add(Me.cboFuneralDate)
        Me.Death.Controls.Add(Me.txtFuneralDate)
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
        Me.Death.Size = New System.Drawing.Size(492, 401)
        Me.Death.TabIndex = 3
        Me.Death.Text = "Död"
        Me.Death.UseVisualStyleBackColor = True
        '
        'lblDeathDate
        '
        Me.lblDeathDate.AutoSize = True
        Me.lblDeathDate.Location = New System.Drawing.Point(6, 11)
        Me.lblDeathDate.Name = "lblDeathDate"
        Me.lblDeathDate.Size = New System.Drawing.Size(58, 13)
        Me.lblDeathDate.TabIndex = 0
        Me.lblDeathDate.Text = "Dödsdatum"
        '
        'cboDeathDate
        '
        Me.cboDeathDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDeathDate.FormattingEnabled = True
        Me.cboDeathDate.Location = New System.Drawing.Point(120, 8)
        Me.cboDeathDate.Name = "cboDeathDate"
        Me.cboDeathDate.Size = New System.Drawing.Size(100, 21)
        Me.cboDeathDate.TabIndex = 1
        '
        'txtDeathDate
        '
        Me.txtDeathDate.Location = New System.Drawing.Point(226, 8)
        Me.txtDeathDate.Name = "txtDeathDate"
        Me.txtDeathDate.Size = New System.Drawing.Size(242, 20)
        Me.txtDeathDate.TabIndex = 2
        '
        'lblFuneralDate
        '
        Me.lblFuneralDate.AutoSize = True
        Me.lblFuneralDate.Location = New System.Drawing.Point(6, 36)
        Me.lblFuneralDate.Name = "lblFuneralDate"
        Me.lblFuneralDate.Size = New System.Drawing.Size(100, 13)
        Me.lblFuneralDate.TabIndex = 3
        Me.lblFuneralDate.Text = "Begravningsdatum"
        '
        'cboFuneralDate
        '
        Me.cboFuneralDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFuneralDate.FormattingEnabled = True
        Me.cboFuneralDate.Location = New System.Drawing.Point(120, 33)
        Me.cboFuneralDate.Name = "cboFuneralDate"
        Me.cboFuneralDate.Size = New System.Drawing.Size(100, 21)
        Me.cboFuneralDate.TabIndex = 4
        '
        'txtFuneralDate
        '
        Me.txtFuneralDate.Location = New System.Drawing.Point(226, 33)
        Me.txtFuneralDate.Name = "txtFuneralDate"
        Me.txtFuneralDate.Size = New System.Drawing.Size(242, 20)
        Me.txtFuneralDate.TabIndex = 5
        '
        'lblDeathPlace
        '
        Me.lblDeathPlace.AutoSize = True
        Me.lblDeathPlace.Location = New System.Drawing.Point(6, 61)
        Me.lblDeathPlace.Name = "lblDeathPlace"
        Me.lblDeathPlace.Size = New System.Drawing.Size(46, 13)
        Me.lblDeathPlace.TabIndex = 6
        Me.lblDeathPlace.Text = "Dödsort"
        '
        'txtDeathPlace
        '
        Me.txtDeathPlace.Location = New System.Drawing.Point(120, 58)
        Me.txtDeathPlace.Name = "txtDeathPlace"
        Me.txtDeathPlace.Size = New System.Drawing.Size(348, 20)
        Me.txtDeathPlace.TabIndex = 7
        '
        'lblDeathCause
        '
        Me.lblDeathCause.AutoSize = True
        Me.lblDeathCause.Location = New System.Drawing.Point(6, 86)
        Me.lblDeathCause.Name = "lblDeathCause"
        Me.lblDeathCause.Size = New System.Drawing.Size(58, 13)
        Me.lblDeathCause.TabIndex = 8
        Me.lblDeathCause.Text = "Dödsorsak"
        '
        'txtDeathCause
        '
        Me.txtDeathCause.Location = New System.Drawing.Point(120, 83)
        Me.txtDeathCause.Name = "txtDeathCause"
        Me.txtDeathCause.Size = New System.Drawing.Size(348, 20)
        Me.txtDeathCause.TabIndex = 9
        '
        'lblDeathComment
        '
        Me.lblDeathComment.AutoSize = True
        Me.lblDeathComment.Location = New System.Drawing.Point(6, 111)
        Me.lblDeathComment.Name = "lblDeathComment"
        Me.lblDeathComment.Size = New System.Drawing.Size(58, 13)
        Me.lblDeathComment.TabIndex = 10
        Me.lblDeathComment.Text = "Kommentar"
        '
        'txtDeathComment
        '
        Me.txtDeathComment.Location = New System.Drawing.Point(120, 108)
        Me.txtDeathComment.Name = "txtDeathComment"
        Me.txtDeathComment.Size = New System.Drawing.Size(348, 20)
        Me.txtDeathComment.TabIndex = 11
        '
        'lblDeathSource
        '
        Me.lblDeathSource.AutoSize = True
        Me.lblDeathSource.Location = New System.Drawing.Point(6, 136)
        Me.lblDeathSource.Name = "lblDeathSource"
        Me.lblDeathSource.Size = New System.Drawing.Size(34, 13)
        Me.lblDeathSource.TabIndex = 12
        Me.lblDeathSource.Text = "Källa"
        '
        'txtDeathSource
        '
        Me.txtDeathSource.Location = New System.Drawing.Point(120, 133)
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
        Me.Tags.Size = New System.Drawing.Size(492, 401)
        Me.Tags.TabIndex = 4
        Me.Tags.Text = "Taggar"
        Me.Tags.UseVisualStyleBackColor = True
        '
        'lvwTags
        '
        Me.lvwTags.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwTags.HideSelection = False
        Me.lvwTags.Location = New System.Drawing.Point(3, 3)
        Me.lvwTags.Name = "lvwTags"
        Me.lvwTags.Size = New System.Drawing.Size(486, 395)
        Me.lvwTags.TabIndex = 0
        Me.lvwTags.UseCompatibleStateImageBehavior = False
        '
        'gbMain
        '
        Me.gbMain.Controls.Add(Me.lblSearchFirstName)
        Me.gbMain.Controls.Add(Me.txtSearchFirstName)
        Me.gbMain.Controls.Add(Me.lblSearchLastName)
        Me.gbMain.Controls.Add(Me.txtSearchLastName)
        Me.gbMain.Controls.Add(Me.lblSearchBirthDate)
        Me.gbMain.Controls.Add(Me.txtSearchBirthDate)
        Me.gbMain.Controls.Add(Me.btnSearch)
        Me.gbMain.Controls.Add(Me.lvwSearch)
        Me.gbMain.Location = New System.Drawing.Point(12, 66)
        Me.gbMain.Name = "gbMain"
        Me.gbMain.Size = New System.Drawing.Size(500, 427)
        Me.gbMain.TabIndex = 4
        Me.gbMain.TabStop = False
        Me.gbMain.Text = "Sök person"
        Me.gbMain.Visible = False
        '
        'lblSearchFirstName
        '
        Me.lblSearchFirstName.AutoSize = True
        Me.lblSearchFirstName.Location = New System.Drawing.Point(10, 21)
        Me.lblSearchFirstName.Name = "lblSearchFirstName"
        Me.lblSearchFirstName.Size = New System.Drawing.Size(46, 13)
        Me.lblSearchFirstName.TabIndex = 0
        Me.lblSearchFirstName.Text = "Förnamn"
        '
        'txtSearchFirstName
        '
        Me.txtSearchFirstName.Location = New System.Drawing.Point(120, 18)
        Me.txtSearchFirstName.Name = "txtSearchFirstName"
        Me.txtSearchFirstName.Size = New System.Drawing.Size(200, 20)
        Me.txtSearchFirstName.TabIndex = 1
        '
        'lblSearchLastName
        '
        Me.lblSearchLastName.AutoSize = True
        Me.lblSearchLastName.Location = New System.Drawing.Point(10, 46)
        Me.lblSearchLastName.Name = "lblSearchLastName"
        Me.lblSearchLastName.Size = New System.Drawing.Size(58, 13)
        Me.lblSearchLastName.TabIndex = 2
        Me.lblSearchLastName.Text = "Efternamn"
        '
        'txtSearchLastName
        '
        Me.txtSearchLastName.Location = New System.Drawing.Point(120, 43)
        Me.txtSearchLastName.Name = "txtSearchLastName"
        Me.txtSearchLastName.Size = New System.Drawing.Size(200, 20)
        Me.txtSearchLastName.TabIndex = 3
        '
        'lblSearchBirthDate
        '
        Me.lblSearchBirthDate.AutoSize = True
        Me.lblSearchBirthDate.Location = New System.Drawing.Point(10, 71)
        Me.lblSearchBirthDate.Name = "lblSearchBirthDate"
        Me.lblSearchBirthDate.Size = New System.Drawing.Size(58, 13)
        Me.lblSearchBirthDate.TabIndex = 4
        Me.lblSearchBirthDate.Text = "Födelseår"
        '
        'txtSearchBirthDate
        '
        Me.txtSearchBirthDate.Location = New System.Drawing.Point(120, 68)
        Me.txtSearchBirthDate.Name = "txtSearchBirthDate"
        Me.txtSearchBirthDate.Size = New System.Drawing.Size(100, 20)
        Me.txtSearchBirthDate.TabIndex = 5
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(120, 93)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(100, 23)
        Me.btnSearch.TabIndex = 6
        Me.btnSearch.Text = "Sök"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'lvwSearch
        '
        Me.lvwSearch.HideSelection = False
        Me.lvwSearch.Location = New System.Drawing.Point(10, 122)
        Me.lvwSearch.Name = "lvwSearch"
        Me.lvwSearch.Size = New System.Drawing.Size(480, 279)
        Me.lvwSearch.TabIndex = 7
        Me.lvwSearch.UseCompatibleStateImageBehavior = False
        '
        'gbParents
        '
        Me.gbParents.Controls.Add(Me.lvwParents)
        Me.gbParents.Location = New System.Drawing.Point(12, 357)
        Me.gbParents.Name = "gbParents"
        Me.gbParents.Size = New System.Drawing.Size(500, 120)
        Me.gbParents.TabIndex = 5
        Me.gbParents.TabStop = False
        Me.gbParents.Text = "Föräldrar"
        '
        'lvwParents
        '
        Me.lvwParents.Location = New System.Drawing.Point(10, 20)
        Me.lvwParents.Name = "lvwParents"
        Me.lvwParents.Size = New System.Drawing.Size(480, 90)
        Me.lvwParents.TabIndex = 0
        Me.lvwParents.UseCompatibleStateImageBehavior = False
        '
        'frmNewPerson
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(524, 501)
        Me.Controls.Add(Me.gbParents)
        Me.Controls.Add(Me.gbMain)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.rbExistingPerson)
        Me.Controls.Add(Me.rbNewPerson)
        Me.Controls.Add(Me.tsMain)
        Me.Name = "frmNewPerson"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Lägg till person"
        Me.tabMain.ResumeLayout(False)
        Me.General.ResumeLayout(False)
        Me.General.PerformLayout()
        Me.Birth.ResumeLayout(False)
        Me.Birth.PerformLayout()
        Me.Marriage.ResumeLayout(False)
        Me.Marriage.PerformLayout()
        Me.Death.ResumeLayout(False)
        Me.Death.PerformLayout()
        Me.Tags.ResumeLayout(False)
        Me.gbMain.ResumeLayout(False)
        Me.gbMain.PerformLayout()
        Me.gbParents.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents tsMain As ToolStrip
    Friend WithEvents tabMain As TabControl
    Friend WithEvents General As TabPage
    Friend WithEvents Birth As TabPage
    Friend WithEvents Death As TabPage
    Friend WithEvents optFemale As RadioButton
    Friend WithEvents optMale As RadioButton
    Friend WithEvents lblSex As Label
    Friend WithEvents txtLastName As TextBox
    Friend WithEvents lblLastName As Label
    Friend WithEvents txtFirstName As TextBox
    Friend WithEvents lblFirstName As Label
    Friend WithEvents txtBirthSource As TextBox
    Friend WithEvents lblBirthSource As Label
    Friend WithEvents txtBirthComment As TextBox
    Friend WithEvents lblBirthComment As Label
    Friend WithEvents txtBirthPlace As TextBox
    Friend WithEvents lblBirthPlace As Label
    Friend WithEvents txtBaptismDate As TextBox
    Friend WithEvents lblBaptismDate As Label
    Friend WithEvents txtBirthDate As TextBox
    Friend WithEvents lblBirthDate As Label
    Friend WithEvents lblDeathCause As Label
    Friend WithEvents txtDeathCause As TextBox
    Friend WithEvents txtDeathSource As TextBox
    Friend WithEvents lblDeathSource As Label
    Friend WithEvents txtDeathComment As TextBox
    Friend WithEvents lblDeathComment As Label
    Friend WithEvents txtDeathPlace As TextBox
    Friend WithEvents lblDeathPlace As Label
    Friend WithEvents txtFuneralDate As TextBox
    Friend WithEvents lblFuneralDate As Label
    Friend WithEvents txtDeathDate As TextBox
    Friend WithEvents lblDeathDate As Label
    Friend WithEvents txtComment As TextBox
    Friend WithEvents gbMain As GroupBox
    Friend WithEvents rbNewPerson As RadioButton
    Friend WithEvents rbExistingPerson As RadioButton
    Friend WithEvents lblSearchFirstName As Label
    Friend WithEvents txtSearchFirstName As TextBox
    Friend WithEvents lblSearchLastName As Label
    Friend WithEvents txtSearchLastName As TextBox
    Friend WithEvents lblSearchBirthDate As Label
    Friend WithEvents txtSearchBirthDate As TextBox
    Friend WithEvents btnSearch As Button
    Friend WithEvents lvwSearch As ListView
    Friend WithEvents gbParents As GroupBox
    Friend WithEvents lvwParents As ListView
    Friend WithEvents lblDescription As Label
    Friend WithEvents Marriage As TabPage
    Friend WithEvents txtDivorce As TextBox
    Friend WithEvents lblDivorce As Label
    Friend WithEvents lblWeddingText As Label
    Friend WithEvents txtWeddingText As TextBox
    Friend WithEvents txtWeddingSource As TextBox
    Friend WithEvents lblWeddingSource As Label
    Friend WithEvents txtWeddingComment As TextBox
End Class
