<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMergeDuplicates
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMergeDuplicates))
        Me.txtLastName1 = New System.Windows.Forms.TextBox()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.txtFirstName1 = New System.Windows.Forms.TextBox()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.lblPerson1 = New System.Windows.Forms.Label()
        Me.txtLastName2 = New System.Windows.Forms.TextBox()
        Me.txtFirstName2 = New System.Windows.Forms.TextBox()
        Me.lblPerson2 = New System.Windows.Forms.Label()
        Me.panelFirstName = New System.Windows.Forms.Panel()
        Me.rbFirstName2 = New System.Windows.Forms.RadioButton()
        Me.rbFirstName1 = New System.Windows.Forms.RadioButton()
        Me.panelLastName = New System.Windows.Forms.Panel()
        Me.rbLastName2 = New System.Windows.Forms.RadioButton()
        Me.rbLastName1 = New System.Windows.Forms.RadioButton()
        Me.lblBirthDate = New System.Windows.Forms.Label()
        Me.txtBirthDate1 = New System.Windows.Forms.TextBox()
        Me.panelBirthDate = New System.Windows.Forms.Panel()
        Me.rbBirthDate2 = New System.Windows.Forms.RadioButton()
        Me.rbBirthDate1 = New System.Windows.Forms.RadioButton()
        Me.txtBirthDate2 = New System.Windows.Forms.TextBox()
        Me.lblBirthPlace = New System.Windows.Forms.Label()
        Me.txtBirthPlace1 = New System.Windows.Forms.TextBox()
        Me.panelBirthPlace = New System.Windows.Forms.Panel()
        Me.rbBirthPlace2 = New System.Windows.Forms.RadioButton()
        Me.rbBirthPlace1 = New System.Windows.Forms.RadioButton()
        Me.txtBirthPlace2 = New System.Windows.Forms.TextBox()
        Me.txtDeathPlace2 = New System.Windows.Forms.TextBox()
        Me.panelDeathPlace = New System.Windows.Forms.Panel()
        Me.rbDeathPlace2 = New System.Windows.Forms.RadioButton()
        Me.rbDeathPlace1 = New System.Windows.Forms.RadioButton()
        Me.txtDeathPlace1 = New System.Windows.Forms.TextBox()
        Me.lblDeathPlace = New System.Windows.Forms.Label()
        Me.txtDeathDate2 = New System.Windows.Forms.TextBox()
        Me.panelDeathDate = New System.Windows.Forms.Panel()
        Me.rbDeathDate2 = New System.Windows.Forms.RadioButton()
        Me.rbDeathDate1 = New System.Windows.Forms.RadioButton()
        Me.txtDeathDate1 = New System.Windows.Forms.TextBox()
        Me.lblDeathDate = New System.Windows.Forms.Label()
        Me.btnPerson2 = New System.Windows.Forms.Button()
        Me.btnMerge = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblFather = New System.Windows.Forms.Label()
        Me.txtFather1 = New System.Windows.Forms.TextBox()
        Me.txtFather2 = New System.Windows.Forms.TextBox()
        Me.lblMother = New System.Windows.Forms.Label()
        Me.txtMother1 = New System.Windows.Forms.TextBox()
        Me.txtMother2 = New System.Windows.Forms.TextBox()
        Me.panelFirstName.SuspendLayout()
        Me.panelLastName.SuspendLayout()
        Me.panelBirthDate.SuspendLayout()
        Me.panelBirthPlace.SuspendLayout()
        Me.panelDeathPlace.SuspendLayout()
        Me.panelDeathDate.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtLastName1
        '
        Me.txtLastName1.Location = New System.Drawing.Point(92, 107)
        Me.txtLastName1.Name = "txtLastName1"
        Me.txtLastName1.ReadOnly = True
        Me.txtLastName1.Size = New System.Drawing.Size(240, 20)
        Me.txtLastName1.TabIndex = 28
        '
        'lblLastName
        '
        Me.lblLastName.AutoSize = True
        Me.lblLastName.Location = New System.Drawing.Point(13, 110)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(55, 13)
        Me.lblLastName.TabIndex = 30
        Me.lblLastName.Text = "Efternamn"
        '
        'txtFirstName1
        '
        Me.txtFirstName1.Location = New System.Drawing.Point(92, 82)
        Me.txtFirstName1.Name = "txtFirstName1"
        Me.txtFirstName1.ReadOnly = True
        Me.txtFirstName1.Size = New System.Drawing.Size(240, 20)
        Me.txtFirstName1.TabIndex = 27
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.Location = New System.Drawing.Point(13, 85)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(48, 13)
        Me.lblFirstName.TabIndex = 29
        Me.lblFirstName.Text = "Förnamn"
        '
        'lblPerson1
        '
        Me.lblPerson1.AutoSize = True
        Me.lblPerson1.Location = New System.Drawing.Point(12, 60)
        Me.lblPerson1.Name = "lblPerson1"
        Me.lblPerson1.Size = New System.Drawing.Size(49, 13)
        Me.lblPerson1.TabIndex = 25
        Me.lblPerson1.Text = "Person 1"
        '
        'txtLastName2
        '
        Me.txtLastName2.Location = New System.Drawing.Point(385, 107)
        Me.txtLastName2.Name = "txtLastName2"
        Me.txtLastName2.ReadOnly = True
        Me.txtLastName2.Size = New System.Drawing.Size(240, 20)
        Me.txtLastName2.TabIndex = 32
        '
        'txtFirstName2
        '
        Me.txtFirstName2.Location = New System.Drawing.Point(385, 82)
        Me.txtFirstName2.Name = "txtFirstName2"
        Me.txtFirstName2.ReadOnly = True
        Me.txtFirstName2.Size = New System.Drawing.Size(240, 20)
        Me.txtFirstName2.TabIndex = 31
        '
        'lblPerson2
        '
        Me.lblPerson2.AutoSize = True
        Me.lblPerson2.Location = New System.Drawing.Point(382, 60)
        Me.lblPerson2.Name = "lblPerson2"
        Me.lblPerson2.Size = New System.Drawing.Size(49, 13)
        Me.lblPerson2.TabIndex = 26
        Me.lblPerson2.Text = "Person 2"
        '
        'panelFirstName
        '
        Me.panelFirstName.Controls.Add(Me.rbFirstName2)
        Me.panelFirstName.Controls.Add(Me.rbFirstName1)
        Me.panelFirstName.Location = New System.Drawing.Point(339, 82)
        Me.panelFirstName.Name = "panelFirstName"
        Me.panelFirstName.Size = New System.Drawing.Size(40, 20)
        Me.panelFirstName.TabIndex = 35
        '
        'rbFirstName2
        '
        Me.rbFirstName2.AutoSize = True
        Me.rbFirstName2.Location = New System.Drawing.Point(23, 3)
        Me.rbFirstName2.Name = "rbFirstName2"
        Me.rbFirstName2.Size = New System.Drawing.Size(14, 13)
        Me.rbFirstName2.TabIndex = 1
        Me.rbFirstName2.TabStop = True
        Me.rbFirstName2.UseVisualStyleBackColor = True
        '
        'rbFirstName1
        '
        Me.rbFirstName1.AutoSize = True
        Me.rbFirstName1.Location = New System.Drawing.Point(3, 3)
        Me.rbFirstName1.Name = "rbFirstName1"
        Me.rbFirstName1.Size = New System.Drawing.Size(14, 13)
        Me.rbFirstName1.TabIndex = 0
        Me.rbFirstName1.TabStop = True
        Me.rbFirstName1.UseVisualStyleBackColor = True
        '
        'panelLastName
        '
        Me.panelLastName.Controls.Add(Me.rbLastName2)
        Me.panelLastName.Controls.Add(Me.rbLastName1)
        Me.panelLastName.Location = New System.Drawing.Point(339, 107)
        Me.panelLastName.Name = "panelLastName"
        Me.panelLastName.Size = New System.Drawing.Size(40, 20)
        Me.panelLastName.TabIndex = 36
        '
        'rbLastName2
        '
        Me.rbLastName2.AutoSize = True
        Me.rbLastName2.Location = New System.Drawing.Point(23, 3)
        Me.rbLastName2.Name = "rbLastName2"
        Me.rbLastName2.Size = New System.Drawing.Size(14, 13)
        Me.rbLastName2.TabIndex = 1
        Me.rbLastName2.TabStop = True
        Me.rbLastName2.UseVisualStyleBackColor = True
        '
        'rbLastName1
        '
        Me.rbLastName1.AutoSize = True
        Me.rbLastName1.Location = New System.Drawing.Point(3, 3)
        Me.rbLastName1.Name = "rbLastName1"
        Me.rbLastName1.Size = New System.Drawing.Size(14, 13)
        Me.rbLastName1.TabIndex = 0
        Me.rbLastName1.TabStop = True
        Me.rbLastName1.UseVisualStyleBackColor = True
        '
        'lblBirthDate
        '
        Me.lblBirthDate.AutoSize = True
        Me.lblBirthDate.Location = New System.Drawing.Point(13, 135)
        Me.lblBirthDate.Name = "lblBirthDate"
        Me.lblBirthDate.Size = New System.Drawing.Size(73, 13)
        Me.lblBirthDate.TabIndex = 37
        Me.lblBirthDate.Text = "Födelsedatum"
        '
        'txtBirthDate1
        '
        Me.txtBirthDate1.Location = New System.Drawing.Point(92, 132)
        Me.txtBirthDate1.Name = "txtBirthDate1"
        Me.txtBirthDate1.ReadOnly = True
        Me.txtBirthDate1.Size = New System.Drawing.Size(240, 20)
        Me.txtBirthDate1.TabIndex = 38
        '
        'panelBirthDate
        '
        Me.panelBirthDate.Controls.Add(Me.rbBirthDate2)
        Me.panelBirthDate.Controls.Add(Me.rbBirthDate1)
        Me.panelBirthDate.Location = New System.Drawing.Point(339, 132)
        Me.panelBirthDate.Name = "panelBirthDate"
        Me.panelBirthDate.Size = New System.Drawing.Size(40, 20)
        Me.panelBirthDate.TabIndex = 37
        '
        'rbBirthDate2
        '
        Me.rbBirthDate2.AutoSize = True
        Me.rbBirthDate2.Location = New System.Drawing.Point(23, 3)
        Me.rbBirthDate2.Name = "rbBirthDate2"
        Me.rbBirthDate2.Size = New System.Drawing.Size(14, 13)
        Me.rbBirthDate2.TabIndex = 1
        Me.rbBirthDate2.TabStop = True
        Me.rbBirthDate2.UseVisualStyleBackColor = True
        '
        'rbBirthDate1
        '
        Me.rbBirthDate1.AutoSize = True
        Me.rbBirthDate1.Location = New System.Drawing.Point(3, 3)
        Me.rbBirthDate1.Name = "rbBirthDate1"
        Me.rbBirthDate1.Size = New System.Drawing.Size(14, 13)
        Me.rbBirthDate1.TabIndex = 0
        Me.rbBirthDate1.TabStop = True
        Me.rbBirthDate1.UseVisualStyleBackColor = True
        '
        'txtBirthDate2
        '
        Me.txtBirthDate2.Location = New System.Drawing.Point(385, 133)
        Me.txtBirthDate2.Name = "txtBirthDate2"
        Me.txtBirthDate2.ReadOnly = True
        Me.txtBirthDate2.Size = New System.Drawing.Size(240, 20)
        Me.txtBirthDate2.TabIndex = 39
        '
        'lblBirthPlace
        '
        Me.lblBirthPlace.AutoSize = True
        Me.lblBirthPlace.Location = New System.Drawing.Point(13, 160)
        Me.lblBirthPlace.Name = "lblBirthPlace"
        Me.lblBirthPlace.Size = New System.Drawing.Size(66, 13)
        Me.lblBirthPlace.TabIndex = 40
        Me.lblBirthPlace.Text = "Födelseplats"
        '
        'txtBirthPlace1
        '
        Me.txtBirthPlace1.Location = New System.Drawing.Point(92, 157)
        Me.txtBirthPlace1.Name = "txtBirthPlace1"
        Me.txtBirthPlace1.ReadOnly = True
        Me.txtBirthPlace1.Size = New System.Drawing.Size(240, 20)
        Me.txtBirthPlace1.TabIndex = 41
        '
        'panelBirthPlace
        '
        Me.panelBirthPlace.Controls.Add(Me.rbBirthPlace2)
        Me.panelBirthPlace.Controls.Add(Me.rbBirthPlace1)
        Me.panelBirthPlace.Location = New System.Drawing.Point(339, 157)
        Me.panelBirthPlace.Name = "panelBirthPlace"
        Me.panelBirthPlace.Size = New System.Drawing.Size(40, 20)
        Me.panelBirthPlace.TabIndex = 38
        '
        'rbBirthPlace2
        '
        Me.rbBirthPlace2.AutoSize = True
        Me.rbBirthPlace2.Location = New System.Drawing.Point(23, 3)
        Me.rbBirthPlace2.Name = "rbBirthPlace2"
        Me.rbBirthPlace2.Size = New System.Drawing.Size(14, 13)
        Me.rbBirthPlace2.TabIndex = 1
        Me.rbBirthPlace2.TabStop = True
        Me.rbBirthPlace2.UseVisualStyleBackColor = True
        '
        'rbBirthPlace1
        '
        Me.rbBirthPlace1.AutoSize = True
        Me.rbBirthPlace1.Location = New System.Drawing.Point(3, 3)
        Me.rbBirthPlace1.Name = "rbBirthPlace1"
        Me.rbBirthPlace1.Size = New System.Drawing.Size(14, 13)
        Me.rbBirthPlace1.TabIndex = 0
        Me.rbBirthPlace1.TabStop = True
        Me.rbBirthPlace1.UseVisualStyleBackColor = True
        '
        'txtBirthPlace2
        '
        Me.txtBirthPlace2.Location = New System.Drawing.Point(385, 157)
        Me.txtBirthPlace2.Name = "txtBirthPlace2"
        Me.txtBirthPlace2.ReadOnly = True
        Me.txtBirthPlace2.Size = New System.Drawing.Size(240, 20)
        Me.txtBirthPlace2.TabIndex = 42
        '
        'txtDeathPlace2
        '
        Me.txtDeathPlace2.Location = New System.Drawing.Point(385, 207)
        Me.txtDeathPlace2.Name = "txtDeathPlace2"
        Me.txtDeathPlace2.ReadOnly = True
        Me.txtDeathPlace2.Size = New System.Drawing.Size(240, 20)
        Me.txtDeathPlace2.TabIndex = 50
        '
        'panelDeathPlace
        '
        Me.panelDeathPlace.Controls.Add(Me.rbDeathPlace2)
        Me.panelDeathPlace.Controls.Add(Me.rbDeathPlace1)
        Me.panelDeathPlace.Location = New System.Drawing.Point(339, 207)
        Me.panelDeathPlace.Name = "panelDeathPlace"
        Me.panelDeathPlace.Size = New System.Drawing.Size(40, 20)
        Me.panelDeathPlace.TabIndex = 45
        '
        'rbDeathPlace2
        '
        Me.rbDeathPlace2.AutoSize = True
        Me.rbDeathPlace2.Location = New System.Drawing.Point(23, 3)
        Me.rbDeathPlace2.Name = "rbDeathPlace2"
        Me.rbDeathPlace2.Size = New System.Drawing.Size(14, 13)
        Me.rbDeathPlace2.TabIndex = 1
        Me.rbDeathPlace2.TabStop = True
        Me.rbDeathPlace2.UseVisualStyleBackColor = True
        '
        'rbDeathPlace1
        '
        Me.rbDeathPlace1.AutoSize = True
        Me.rbDeathPlace1.Location = New System.Drawing.Point(3, 3)
        Me.rbDeathPlace1.Name = "rbDeathPlace1"
        Me.rbDeathPlace1.Size = New System.Drawing.Size(14, 13)
        Me.rbDeathPlace1.TabIndex = 0
        Me.rbDeathPlace1.TabStop = True
        Me.rbDeathPlace1.UseVisualStyleBackColor = True
        '
        'txtDeathPlace1
        '
        Me.txtDeathPlace1.Location = New System.Drawing.Point(92, 207)
        Me.txtDeathPlace1.Name = "txtDeathPlace1"
        Me.txtDeathPlace1.ReadOnly = True
        Me.txtDeathPlace1.Size = New System.Drawing.Size(240, 20)
        Me.txtDeathPlace1.TabIndex = 49
        '
        'lblDeathPlace
        '
        Me.lblDeathPlace.AutoSize = True
        Me.lblDeathPlace.Location = New System.Drawing.Point(13, 210)
        Me.lblDeathPlace.Name = "lblDeathPlace"
        Me.lblDeathPlace.Size = New System.Drawing.Size(54, 13)
        Me.lblDeathPlace.TabIndex = 48
        Me.lblDeathPlace.Text = "Dödsplats"
        '
        'txtDeathDate2
        '
        Me.txtDeathDate2.Location = New System.Drawing.Point(385, 182)
        Me.txtDeathDate2.Name = "txtDeathDate2"
        Me.txtDeathDate2.ReadOnly = True
        Me.txtDeathDate2.Size = New System.Drawing.Size(240, 20)
        Me.txtDeathDate2.TabIndex = 47
        '
        'panelDeathDate
        '
        Me.panelDeathDate.Controls.Add(Me.rbDeathDate2)
        Me.panelDeathDate.Controls.Add(Me.rbDeathDate1)
        Me.panelDeathDate.Location = New System.Drawing.Point(339, 182)
        Me.panelDeathDate.Name = "panelDeathDate"
        Me.panelDeathDate.Size = New System.Drawing.Size(40, 20)
        Me.panelDeathDate.TabIndex = 43
        '
        'rbDeathDate2
        '
        Me.rbDeathDate2.AutoSize = True
        Me.rbDeathDate2.Location = New System.Drawing.Point(23, 3)
        Me.rbDeathDate2.Name = "rbDeathDate2"
        Me.rbDeathDate2.Size = New System.Drawing.Size(14, 13)
        Me.rbDeathDate2.TabIndex = 1
        Me.rbDeathDate2.TabStop = True
        Me.rbDeathDate2.UseVisualStyleBackColor = True
        '
        'rbDeathDate1
        '
        Me.rbDeathDate1.AutoSize = True
        Me.rbDeathDate1.Location = New System.Drawing.Point(3, 3)
        Me.rbDeathDate1.Name = "rbDeathDate1"
        Me.rbDeathDate1.Size = New System.Drawing.Size(14, 13)
        Me.rbDeathDate1.TabIndex = 0
        Me.rbDeathDate1.TabStop = True
        Me.rbDeathDate1.UseVisualStyleBackColor = True
        '
        'txtDeathDate1
        '
        Me.txtDeathDate1.Location = New System.Drawing.Point(92, 182)
        Me.txtDeathDate1.Name = "txtDeathDate1"
        Me.txtDeathDate1.ReadOnly = True
        Me.txtDeathDate1.Size = New System.Drawing.Size(240, 20)
        Me.txtDeathDate1.TabIndex = 46
        '
        'lblDeathDate
        '
        Me.lblDeathDate.AutoSize = True
        Me.lblDeathDate.Location = New System.Drawing.Point(13, 185)
        Me.lblDeathDate.Name = "lblDeathDate"
        Me.lblDeathDate.Size = New System.Drawing.Size(61, 13)
        Me.lblDeathDate.TabIndex = 44
        Me.lblDeathDate.Text = "Dödsdatum"
        '
        'btnPerson2
        '
        Me.btnPerson2.Location = New System.Drawing.Point(385, 12)
        Me.btnPerson2.Name = "btnPerson2"
        Me.btnPerson2.Size = New System.Drawing.Size(164, 23)
        Me.btnPerson2.TabIndex = 51
        Me.btnPerson2.Text = "Sök dubblett..."
        Me.btnPerson2.UseVisualStyleBackColor = True
        '
        'btnMerge
        '
        Me.btnMerge.Image = CType(resources.GetObject("btnMerge.Image"), System.Drawing.Image)
        Me.btnMerge.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMerge.Location = New System.Drawing.Point(174, 283)
        Me.btnMerge.Name = "btnMerge"
        Me.btnMerge.Size = New System.Drawing.Size(380, 48)
        Me.btnMerge.TabIndex = 52
        Me.btnMerge.Text = "Slå samman personerna"
        Me.btnMerge.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(174, 337)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(380, 48)
        Me.btnCancel.TabIndex = 53
        Me.btnCancel.Text = "Avbryt"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblFather
        '
        Me.lblFather.AutoSize = True
        Me.lblFather.Location = New System.Drawing.Point(13, 235)
        Me.lblFather.Name = "lblFather"
        Me.lblFather.Size = New System.Drawing.Size(22, 13)
        Me.lblFather.TabIndex = 54
        Me.lblFather.Text = "Far"
        '
        'txtFather1
        '
        Me.txtFather1.Location = New System.Drawing.Point(92, 232)
        Me.txtFather1.Name = "txtFather1"
        Me.txtFather1.ReadOnly = True
        Me.txtFather1.Size = New System.Drawing.Size(240, 20)
        Me.txtFather1.TabIndex = 56
        '
        'txtFather2
        '
        Me.txtFather2.Location = New System.Drawing.Point(385, 232)
        Me.txtFather2.Name = "txtFather2"
        Me.txtFather2.ReadOnly = True
        Me.txtFather2.Size = New System.Drawing.Size(240, 20)
        Me.txtFather2.TabIndex = 57
        '
        'lblMother
        '
        Me.lblMother.AutoSize = True
        Me.lblMother.Location = New System.Drawing.Point(13, 260)
        Me.lblMother.Name = "lblMother"
        Me.lblMother.Size = New System.Drawing.Size(25, 13)
        Me.lblMother.TabIndex = 58
        Me.lblMother.Text = "Mor"
        '
        'txtMother1
        '
        Me.txtMother1.Location = New System.Drawing.Point(92, 257)
        Me.txtMother1.Name = "txtMother1"
        Me.txtMother1.ReadOnly = True
        Me.txtMother1.Size = New System.Drawing.Size(240, 20)
        Me.txtMother1.TabIndex = 59
        '
        'txtMother2
        '
        Me.txtMother2.Location = New System.Drawing.Point(385, 257)
        Me.txtMother2.Name = "txtMother2"
        Me.txtMother2.ReadOnly = True
        Me.txtMother2.Size = New System.Drawing.Size(240, 20)
        Me.txtMother2.TabIndex = 60
        '
        'frmMergeDuplicates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(678, 456)
        Me.Controls.Add(Me.txtMother2)
        Me.Controls.Add(Me.txtMother1)
        Me.Controls.Add(Me.lblMother)
        Me.Controls.Add(Me.txtFather2)
        Me.Controls.Add(Me.txtFather1)
        Me.Controls.Add(Me.lblFather)
        Me.Controls.Add(Me.btnMerge)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnPerson2)
        Me.Controls.Add(Me.txtDeathPlace2)
        Me.Controls.Add(Me.panelDeathPlace)
        Me.Controls.Add(Me.txtDeathPlace1)
        Me.Controls.Add(Me.lblDeathPlace)
        Me.Controls.Add(Me.txtDeathDate2)
        Me.Controls.Add(Me.panelDeathDate)
        Me.Controls.Add(Me.txtDeathDate1)
        Me.Controls.Add(Me.lblDeathDate)
        Me.Controls.Add(Me.txtBirthPlace2)
        Me.Controls.Add(Me.panelBirthPlace)
        Me.Controls.Add(Me.txtBirthPlace1)
        Me.Controls.Add(Me.lblBirthPlace)
        Me.Controls.Add(Me.txtBirthDate2)
        Me.Controls.Add(Me.panelBirthDate)
        Me.Controls.Add(Me.txtBirthDate1)
        Me.Controls.Add(Me.lblBirthDate)
        Me.Controls.Add(Me.panelLastName)
        Me.Controls.Add(Me.panelFirstName)
        Me.Controls.Add(Me.txtLastName1)
        Me.Controls.Add(Me.lblLastName)
        Me.Controls.Add(Me.txtFirstName1)
        Me.Controls.Add(Me.lblFirstName)
        Me.Controls.Add(Me.lblPerson1)
        Me.Controls.Add(Me.txtLastName2)
        Me.Controls.Add(Me.txtFirstName2)
        Me.Controls.Add(Me.lblPerson2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMergeDuplicates"
        Me.Text = "frmMergeDuplicates"
        Me.panelFirstName.ResumeLayout(False)
        Me.panelFirstName.PerformLayout()
        Me.panelLastName.ResumeLayout(False)
        Me.panelLastName.PerformLayout()
        Me.panelBirthDate.ResumeLayout(False)
        Me.panelBirthDate.PerformLayout()
        Me.panelBirthPlace.ResumeLayout(False)
        Me.panelBirthPlace.PerformLayout()
        Me.panelDeathPlace.ResumeLayout(False)
        Me.panelDeathPlace.PerformLayout()
        Me.panelDeathDate.ResumeLayout(False)
        Me.panelDeathDate.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtLastName1 As System.Windows.Forms.TextBox
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents txtFirstName1 As System.Windows.Forms.TextBox
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents lblPerson1 As System.Windows.Forms.Label
    Friend WithEvents txtLastName2 As System.Windows.Forms.TextBox
    Friend WithEvents txtFirstName2 As System.Windows.Forms.TextBox
    Friend WithEvents lblPerson2 As System.Windows.Forms.Label
    Friend WithEvents panelFirstName As System.Windows.Forms.Panel
    Friend WithEvents rbFirstName1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbFirstName2 As System.Windows.Forms.RadioButton
    Friend WithEvents panelLastName As System.Windows.Forms.Panel
    Friend WithEvents rbLastName2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbLastName1 As System.Windows.Forms.RadioButton
    Friend WithEvents lblBirthDate As System.Windows.Forms.Label
    Friend WithEvents txtBirthDate1 As System.Windows.Forms.TextBox
    Friend WithEvents panelBirthDate As System.Windows.Forms.Panel
    Friend WithEvents rbBirthDate2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbBirthDate1 As System.Windows.Forms.RadioButton
    Friend WithEvents txtBirthDate2 As System.Windows.Forms.TextBox
    Friend WithEvents lblBirthPlace As System.Windows.Forms.Label
    Friend WithEvents txtBirthPlace1 As System.Windows.Forms.TextBox
    Friend WithEvents panelBirthPlace As System.Windows.Forms.Panel
    Friend WithEvents rbBirthPlace2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbBirthPlace1 As System.Windows.Forms.RadioButton
    Friend WithEvents txtBirthPlace2 As System.Windows.Forms.TextBox
    Friend WithEvents txtDeathPlace2 As System.Windows.Forms.TextBox
    Friend WithEvents panelDeathPlace As System.Windows.Forms.Panel
    Friend WithEvents rbDeathPlace2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbDeathPlace1 As System.Windows.Forms.RadioButton
    Friend WithEvents txtDeathPlace1 As System.Windows.Forms.TextBox
    Friend WithEvents lblDeathPlace As System.Windows.Forms.Label
    Friend WithEvents txtDeathDate2 As System.Windows.Forms.TextBox
    Friend WithEvents panelDeathDate As System.Windows.Forms.Panel
    Friend WithEvents rbDeathDate2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbDeathDate1 As System.Windows.Forms.RadioButton
    Friend WithEvents txtDeathDate1 As System.Windows.Forms.TextBox
    Friend WithEvents lblDeathDate As System.Windows.Forms.Label
    Friend WithEvents btnPerson2 As System.Windows.Forms.Button
    Friend WithEvents btnMerge As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblFather As System.Windows.Forms.Label
    Friend WithEvents txtFather1 As System.Windows.Forms.TextBox
    Friend WithEvents txtFather2 As System.Windows.Forms.TextBox
    Friend WithEvents lblMother As System.Windows.Forms.Label
    Friend WithEvents txtMother1 As System.Windows.Forms.TextBox
    Friend WithEvents txtMother2 As System.Windows.Forms.TextBox
End Class
