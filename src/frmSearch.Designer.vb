<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearch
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
        Me.tabSearch = New System.Windows.Forms.TabControl()
        Me.tpPerson = New System.Windows.Forms.TabPage()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.lblBirthDate = New System.Windows.Forms.Label()
        Me.txtBirthDate = New System.Windows.Forms.TextBox()
        Me.lblBirthPlace = New System.Windows.Forms.Label()
        Me.txtBirthPlace = New System.Windows.Forms.TextBox()
        Me.lblDeathDate = New System.Windows.Forms.Label()
        Me.txtDeathDate = New System.Windows.Forms.TextBox()
        Me.lblDeathPlace = New System.Windows.Forms.Label()
        Me.txtDeathPlace = New System.Windows.Forms.TextBox()
        Me.btnSearchPerson = New System.Windows.Forms.Button()
        Me.lblCountPerson = New System.Windows.Forms.Label()
        Me.lvwPersons = New System.Windows.Forms.ListView()
        Me.tpRelatives = New System.Windows.Forms.TabPage()
        Me.lblProband = New System.Windows.Forms.Label()
        Me.btnSearchRelatives = New System.Windows.Forms.Button()
        Me.lblCountRelatives = New System.Windows.Forms.Label()
        Me.lvwRelatives = New System.Windows.Forms.ListView()
        Me.tpRelation = New System.Windows.Forms.TabPage()
        Me.lblPerson1 = New System.Windows.Forms.Label()
        Me.lblFirstName1 = New System.Windows.Forms.Label()
        Me.txtFirstName1 = New System.Windows.Forms.TextBox()
        Me.lblLastName1 = New System.Windows.Forms.Label()
        Me.txtLastName1 = New System.Windows.Forms.TextBox()
        Me.btnSearch1 = New System.Windows.Forms.Button()
        Me.lvwRelation1 = New System.Windows.Forms.ListView()
        Me.lblPerson2 = New System.Windows.Forms.Label()
        Me.lblFirstName2 = New System.Windows.Forms.Label()
        Me.txtFirstName2 = New System.Windows.Forms.TextBox()
        Me.lblLastName2 = New System.Windows.Forms.Label()
        Me.txtLastName2 = New System.Windows.Forms.TextBox()
        Me.btnSearch2 = New System.Windows.Forms.Button()
        Me.lvwRelation2 = New System.Windows.Forms.ListView()
        Me.btnSearchRelation = New System.Windows.Forms.Button()
        Me.lblRelation = New System.Windows.Forms.Label()
        Me.lvwRelation = New System.Windows.Forms.ListView()
        Me.tpSoldier = New System.Windows.Forms.TabPage()
        Me.btnSearchSoldiers = New System.Windows.Forms.Button()
        Me.lblCountSoldiers = New System.Windows.Forms.Label()
        Me.lvwSoldiers = New System.Windows.Forms.ListView()
        Me.tabSearch.SuspendLayout()
        Me.tpPerson.SuspendLayout()
        Me.tpRelatives.SuspendLayout()
        Me.tpRelation.SuspendLayout()
        Me.tpSoldier.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabSearch
        '
        Me.tabSearch.Controls.Add(Me.tpPerson)
        Me.tabSearch.Controls.Add(Me.tpRelatives)
        Me.tabSearch.Controls.Add(Me.tpRelation)
        Me.tabSearch.Controls.Add(Me.tpSoldier)
        Me.tabSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabSearch.Location = New System.Drawing.Point(0, 0)
        Me.tabSearch.Name = "tabSearch"
        Me.tabSearch.SelectedIndex = 0
        Me.tabSearch.Size = New System.Drawing.Size(704, 481)
        Me.tabSearch.TabIndex = 0
        '
        'tpPerson
        '
        Me.tpPerson.Controls.Add(Me.lblFirstName)
        Me.tpPerson.Controls.Add(Me.txtFirstName)
        Me.tpPerson.Controls.Add(Me.lblLastName)
        Me.tpPerson.Controls.Add(Me.txtLastName)
        Me.tpPerson.Controls.Add(Me.lblBirthDate)
        Me.tpPerson.Controls.Add(Me.txtBirthDate)
        Me.tpPerson.Controls.Add(Me.lblBirthPlace)
        Me.tpPerson.Controls.Add(Me.txtBirthPlace)
        Me.tpPerson.Controls.Add(Me.lblDeathDate)
        Me.tpPerson.Controls.Add(Me.txtDeathDate)
        Me.tpPerson.Controls.Add(Me.lblDeathPlace)
        Me.tpPerson.Controls.Add(Me.txtDeathPlace)
        Me.tpPerson.Controls.Add(Me.btnSearchPerson)
        Me.tpPerson.Controls.Add(Me.lblCountPerson)
        Me.tpPerson.Controls.Add(Me.lvwPersons)
        Me.tpPerson.Location = New System.Drawing.Point(4, 23)
        Me.tpPerson.Name = "tpPerson"
        Me.tpPerson.Padding = New System.Windows.Forms.Padding(3)
        Me.tpPerson.Size = New System.Drawing.Size(696, 454)
        Me.tpPerson.TabIndex = 0
        Me.tpPerson.Text = "Sök person"
        Me.tpPerson.UseVisualStyleBackColor = True
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.Location = New System.Drawing.Point(12, 15)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.TabIndex = 0
        Me.lblFirstName.Text = "Förnamn"
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(100, 12)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(200, 20)
        Me.txtFirstName.TabIndex = 1
        '
        'lblLastName
        '
        Me.lblLastName.AutoSize = True
        Me.lblLastName.Location = New System.Drawing.Point(12, 41)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.TabIndex = 2
        Me.lblLastName.Text = "Efternamn"
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(100, 38)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(200, 20)
        Me.txtLastName.TabIndex = 3
        '
        'lblBirthDate
        '
        Me.lblBirthDate.AutoSize = True
        Me.lblBirthDate.Location = New System.Drawing.Point(12, 67)
        Me.lblBirthDate.Name = "lblBirthDate"
        Me.lblBirthDate.TabIndex = 4
        Me.lblBirthDate.Text = "Födelsedatum"
        '
        'txtBirthDate
        '
        Me.txtBirthDate.Location = New System.Drawing.Point(100, 64)
        Me.txtBirthDate.Name = "txtBirthDate"
        Me.txtBirthDate.Size = New System.Drawing.Size(200, 20)
        Me.txtBirthDate.TabIndex = 5
        '
        'lblBirthPlace
        '
        Me.lblBirthPlace.AutoSize = True
        Me.lblBirthPlace.Location = New System.Drawing.Point(330, 15)
        Me.lblBirthPlace.Name = "lblBirthPlace"
        Me.lblBirthPlace.TabIndex = 6
        Me.lblBirthPlace.Text = "Födelseort"
        '
        'txtBirthPlace
        '
        Me.txtBirthPlace.Location = New System.Drawing.Point(418, 12)
        Me.txtBirthPlace.Name = "txtBirthPlace"
        Me.txtBirthPlace.Size = New System.Drawing.Size(200, 20)
        Me.txtBirthPlace.TabIndex = 7
        '
        'lblDeathDate
        '
        Me.lblDeathDate.AutoSize = True
        Me.lblDeathDate.Location = New System.Drawing.Point(330, 41)
        Me.lblDeathDate.Name = "lblDeathDate"
        Me.lblDeathDate.TabIndex = 8
        Me.lblDeathDate.Text = "Dödsdatum"
        '
        'txtDeathDate
        '
        Me.txtDeathDate.Location = New System.Drawing.Point(418, 38)
        Me.txtDeathDate.Name = "txtDeathDate"
        Me.txtDeathDate.Size = New System.Drawing.Size(200, 20)
        Me.txtDeathDate.TabIndex = 9
        '
        'lblDeathPlace
        '
        Me.lblDeathPlace.AutoSize = True
        Me.lblDeathPlace.Location = New System.Drawing.Point(330, 67)
        Me.lblDeathPlace.Name = "lblDeathPlace"
        Me.lblDeathPlace.TabIndex = 10
        Me.lblDeathPlace.Text = "Dödsort"
        '
        'txtDeathPlace
        '
        Me.txtDeathPlace.Location = New System.Drawing.Point(418, 64)
        Me.txtDeathPlace.Name = "txtDeathPlace"
        Me.txtDeathPlace.Size = New System.Drawing.Size(200, 20)
        Me.txtDeathPlace.TabIndex = 11
        '
        'btnSearchPerson
        '
        Me.btnSearchPerson.Location = New System.Drawing.Point(12, 94)
        Me.btnSearchPerson.Name = "btnSearchPerson"
        Me.btnSearchPerson.Size = New System.Drawing.Size(100, 25)
        Me.btnSearchPerson.TabIndex = 12
        Me.btnSearchPerson.Text = "Sök"
        Me.btnSearchPerson.UseVisualStyleBackColor = True
        '
        'lblCountPerson
        '
        Me.lblCountPerson.AutoSize = True
        Me.lblCountPerson.Location = New System.Drawing.Point(124, 100)
        Me.lblCountPerson.Name = "lblCountPerson"
        Me.lblCountPerson.TabIndex = 13
        Me.lblCountPerson.Text = "Träffar:"
        '
        'lvwPersons
        '
        Me.lvwPersons.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwPersons.HideSelection = False
        Me.lvwPersons.Location = New System.Drawing.Point(12, 128)
        Me.lvwPersons.Name = "lvwPersons"
        Me.lvwPersons.Size = New System.Drawing.Size(672, 314)
        Me.lvwPersons.TabIndex = 14
        Me.lvwPersons.UseCompatibleStateImageBehavior = False
        '
        'tpRelatives
        '
        Me.tpRelatives.Controls.Add(Me.lblProband)
        Me.tpRelatives.Controls.Add(Me.btnSearchRelatives)
        Me.tpRelatives.Controls.Add(Me.lblCountRelatives)
        Me.tpRelatives.Controls.Add(Me.lvwRelatives)
        Me.tpRelatives.Location = New System.Drawing.Point(4, 23)
        Me.tpRelatives.Name = "tpRelatives"
        Me.tpRelatives.Padding = New System.Windows.Forms.Padding(3)
        Me.tpRelatives.Size = New System.Drawing.Size(696, 454)
        Me.tpRelatives.TabIndex = 1
        Me.tpRelatives.Text = "Sök släktingar"
        Me.tpRelatives.UseVisualStyleBackColor = True
        '
        'lblProband
        '
        Me.lblProband.AutoSize = True
        Me.lblProband.Location = New System.Drawing.Point(12, 15)
        Me.lblProband.Name = "lblProband"
        Me.lblProband.TabIndex = 0
        Me.lblProband.Text = "Syskon, kusiner, sysslingar, bryllingar och pysslingar till"
        '
        'btnSearchRelatives
        '
        Me.btnSearchRelatives.Location = New System.Drawing.Point(12, 40)
        Me.btnSearchRelatives.Name = "btnSearchRelatives"
        Me.btnSearchRelatives.Size = New System.Drawing.Size(100, 25)
        Me.btnSearchRelatives.TabIndex = 1
        Me.btnSearchRelatives.Text = "Sök"
        Me.btnSearchRelatives.UseVisualStyleBackColor = True
        '
        'lblCountRelatives
        '
        Me.lblCountRelatives.AutoSize = True
        Me.lblCountRelatives.Location = New System.Drawing.Point(124, 46)
        Me.lblCountRelatives.Name = "lblCountRelatives"
        Me.lblCountRelatives.TabIndex = 2
        Me.lblCountRelatives.Text = "Träffar:"
        '
        'lvwRelatives
        '
        Me.lvwRelatives.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwRelatives.HideSelection = False
        Me.lvwRelatives.Location = New System.Drawing.Point(12, 74)
        Me.lvwRelatives.Name = "lvwRelatives"
        Me.lvwRelatives.Size = New System.Drawing.Size(672, 368)
        Me.lvwRelatives.TabIndex = 3
        Me.lvwRelatives.UseCompatibleStateImageBehavior = False
        '
        'tpRelation
        '
        Me.tpRelation.Controls.Add(Me.lblPerson1)
        Me.tpRelation.Controls.Add(Me.lblFirstName1)
        Me.tpRelation.Controls.Add(Me.txtFirstName1)
        Me.tpRelation.Controls.Add(Me.lblLastName1)
        Me.tpRelation.Controls.Add(Me.txtLastName1)
        Me.tpRelation.Controls.Add(Me.btnSearch1)
        Me.tpRelation.Controls.Add(Me.lvwRelation1)
        Me.tpRelation.Controls.Add(Me.lblPerson2)
        Me.tpRelation.Controls.Add(Me.lblFirstName2)
        Me.tpRelation.Controls.Add(Me.txtFirstName2)
        Me.tpRelation.Controls.Add(Me.lblLastName2)
        Me.tpRelation.Controls.Add(Me.txtLastName2)
        Me.tpRelation.Controls.Add(Me.btnSearch2)
        Me.tpRelation.Controls.Add(Me.lvwRelation2)
        Me.tpRelation.Controls.Add(Me.btnSearchRelation)
        Me.tpRelation.Controls.Add(Me.lblRelation)
        Me.tpRelation.Controls.Add(Me.lvwRelation)
        Me.tpRelation.Location = New System.Drawing.Point(4, 23)
        Me.tpRelation.Name = "tpRelation"
        Me.tpRelation.Padding = New System.Windows.Forms.Padding(3)
        Me.tpRelation.Size = New System.Drawing.Size(696, 454)
        Me.tpRelation.TabIndex = 2
        Me.tpRelation.Text = "Sök relation"
        Me.tpRelation.UseVisualStyleBackColor = True
        '
        'lblPerson1
        '
        Me.lblPerson1.AutoSize = True
        Me.lblPerson1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblPerson1.Location = New System.Drawing.Point(12, 10)
        Me.lblPerson1.Name = "lblPerson1"
        Me.lblPerson1.TabIndex = 0
        Me.lblPerson1.Text = "Person 1"
        '
        'lblFirstName1
        '
        Me.lblFirstName1.AutoSize = True
        Me.lblFirstName1.Location = New System.Drawing.Point(12, 33)
        Me.lblFirstName1.Name = "lblFirstName1"
        Me.lblFirstName1.TabIndex = 1
        Me.lblFirstName1.Text = "Förnamn"
        '
        'txtFirstName1
        '
        Me.txtFirstName1.Location = New System.Drawing.Point(80, 30)
        Me.txtFirstName1.Name = "txtFirstName1"
        Me.txtFirstName1.Size = New System.Drawing.Size(150, 20)
        Me.txtFirstName1.TabIndex = 2
        '
        'lblLastName1
        '
        Me.lblLastName1.AutoSize = True
        Me.lblLastName1.Location = New System.Drawing.Point(12, 59)
        Me.lblLastName1.Name = "lblLastName1"
        Me.lblLastName1.TabIndex = 3
        Me.lblLastName1.Text = "Efternamn"
        '
        'txtLastName1
        '
        Me.txtLastName1.Location = New System.Drawing.Point(80, 56)
        Me.txtLastName1.Name = "txtLastName1"
        Me.txtLastName1.Size = New System.Drawing.Size(150, 20)
        Me.txtLastName1.TabIndex = 4
        '
        'btnSearch1
        '
        Me.btnSearch1.Location = New System.Drawing.Point(240, 54)
        Me.btnSearch1.Name = "btnSearch1"
        Me.btnSearch1.Size = New System.Drawing.Size(90, 25)
        Me.btnSearch1.TabIndex = 5
        Me.btnSearch1.Text = "Sök"
        Me.btnSearch1.UseVisualStyleBackColor = True
        '
        'lvwRelation1
        '
        Me.lvwRelation1.HideSelection = False
        Me.lvwRelation1.Location = New System.Drawing.Point(12, 86)
        Me.lvwRelation1.Name = "lvwRelation1"
        Me.lvwRelation1.Size = New System.Drawing.Size(330, 120)
        Me.lvwRelation1.TabIndex = 6
        Me.lvwRelation1.UseCompatibleStateImageBehavior = False
        '
        'lblPerson2
        '
        Me.lblPerson2.AutoSize = True
        Me.lblPerson2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblPerson2.Location = New System.Drawing.Point(354, 10)
        Me.lblPerson2.Name = "lblPerson2"
        Me.lblPerson2.TabIndex = 7
        Me.lblPerson2.Text = "Person 2"
        '
        'lblFirstName2
        '
        Me.lblFirstName2.AutoSize = True
        Me.lblFirstName2.Location = New System.Drawing.Point(354, 33)
        Me.lblFirstName2.Name = "lblFirstName2"
        Me.lblFirstName2.TabIndex = 8
        Me.lblFirstName2.Text = "Förnamn"
        '
        'txtFirstName2
        '
        Me.txtFirstName2.Location = New System.Drawing.Point(422, 30)
        Me.txtFirstName2.Name = "txtFirstName2"
        Me.txtFirstName2.Size = New System.Drawing.Size(150, 20)
        Me.txtFirstName2.TabIndex = 9
        '
        'lblLastName2
        '
        Me.lblLastName2.AutoSize = True
        Me.lblLastName2.Location = New System.Drawing.Point(354, 59)
        Me.lblLastName2.Name = "lblLastName2"
        Me.lblLastName2.TabIndex = 10
        Me.lblLastName2.Text = "Efternamn"
        '
        'txtLastName2
        '
        Me.txtLastName2.Location = New System.Drawing.Point(422, 56)
        Me.txtLastName2.Name = "txtLastName2"
        Me.txtLastName2.Size = New System.Drawing.Size(150, 20)
        Me.txtLastName2.TabIndex = 11
        '
        'btnSearch2
        '
        Me.btnSearch2.Location = New System.Drawing.Point(582, 54)
        Me.btnSearch2.Name = "btnSearch2"
        Me.btnSearch2.Size = New System.Drawing.Size(90, 25)
        Me.btnSearch2.TabIndex = 12
        Me.btnSearch2.Text = "Sök"
        Me.btnSearch2.UseVisualStyleBackColor = True
        '
        'lvwRelation2
        '
        Me.lvwRelation2.HideSelection = False
        Me.lvwRelation2.Location = New System.Drawing.Point(354, 86)
        Me.lvwRelation2.Name = "lvwRelation2"
        Me.lvwRelation2.Size = New System.Drawing.Size(330, 120)
        Me.lvwRelation2.TabIndex = 13
        Me.lvwRelation2.UseCompatibleStateImageBehavior = False
        '
        'btnSearchRelation
        '
        Me.btnSearchRelation.Location = New System.Drawing.Point(12, 214)
        Me.btnSearchRelation.Name = "btnSearchRelation"
        Me.btnSearchRelation.Size = New System.Drawing.Size(150, 25)
        Me.btnSearchRelation.TabIndex = 14
        Me.btnSearchRelation.Text = "Sök relation"
        Me.btnSearchRelation.UseVisualStyleBackColor = True
        '
        'lblRelation
        '
        Me.lblRelation.AutoSize = True
        Me.lblRelation.Location = New System.Drawing.Point(174, 220)
        Me.lblRelation.Name = "lblRelation"
        Me.lblRelation.TabIndex = 15
        Me.lblRelation.Text = "Välj en person i varje lista."
        '
        'lvwRelation
        '
        Me.lvwRelation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwRelation.HideSelection = False
        Me.lvwRelation.Location = New System.Drawing.Point(12, 248)
        Me.lvwRelation.Name = "lvwRelation"
        Me.lvwRelation.Size = New System.Drawing.Size(672, 194)
        Me.lvwRelation.TabIndex = 16
        Me.lvwRelation.UseCompatibleStateImageBehavior = False
        '
        'tpSoldier
        '
        Me.tpSoldier.Controls.Add(Me.btnSearchSoldiers)
        Me.tpSoldier.Controls.Add(Me.lblCountSoldiers)
        Me.tpSoldier.Controls.Add(Me.lvwSoldiers)
        Me.tpSoldier.Location = New System.Drawing.Point(4, 23)
        Me.tpSoldier.Name = "tpSoldier"
        Me.tpSoldier.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSoldier.Size = New System.Drawing.Size(696, 454)
        Me.tpSoldier.TabIndex = 3
        Me.tpSoldier.Text = "Sök soldat"
        Me.tpSoldier.UseVisualStyleBackColor = True
        '
        'btnSearchSoldiers
        '
        Me.btnSearchSoldiers.Location = New System.Drawing.Point(12, 12)
        Me.btnSearchSoldiers.Name = "btnSearchSoldiers"
        Me.btnSearchSoldiers.Size = New System.Drawing.Size(100, 25)
        Me.btnSearchSoldiers.TabIndex = 0
        Me.btnSearchSoldiers.Text = "Sök"
        Me.btnSearchSoldiers.UseVisualStyleBackColor = True
        '
        'lblCountSoldiers
        '
        Me.lblCountSoldiers.AutoSize = True
        Me.lblCountSoldiers.Location = New System.Drawing.Point(124, 18)
        Me.lblCountSoldiers.Name = "lblCountSoldiers"
        Me.lblCountSoldiers.TabIndex = 1
        Me.lblCountSoldiers.Text = "Träffar:"
        '
        'lvwSoldiers
        '
        Me.lvwSoldiers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwSoldiers.HideSelection = False
        Me.lvwSoldiers.Location = New System.Drawing.Point(12, 46)
        Me.lvwSoldiers.Name = "lvwSoldiers"
        Me.lvwSoldiers.Size = New System.Drawing.Size(672, 396)
        Me.lvwSoldiers.TabIndex = 2
        Me.lvwSoldiers.UseCompatibleStateImageBehavior = False
        '
        'frmSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 481)
        Me.Controls.Add(Me.tabSearch)
        Me.MinimumSize = New System.Drawing.Size(720, 520)
        Me.Name = "frmSearch"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmSearch"
        Me.tabSearch.ResumeLayout(False)
        Me.tpPerson.ResumeLayout(False)
        Me.tpPerson.PerformLayout()
        Me.tpRelatives.ResumeLayout(False)
        Me.tpRelatives.PerformLayout()
        Me.tpRelation.ResumeLayout(False)
        Me.tpRelation.PerformLayout()
        Me.tpSoldier.ResumeLayout(False)
        Me.tpSoldier.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabSearch As TabControl
    Friend WithEvents tpPerson As TabPage
    Friend WithEvents lblFirstName As Label
    Friend WithEvents txtFirstName As TextBox
    Friend WithEvents lblLastName As Label
    Friend WithEvents txtLastName As TextBox
    Friend WithEvents lblBirthDate As Label
    Friend WithEvents txtBirthDate As TextBox
    Friend WithEvents lblBirthPlace As Label
    Friend WithEvents txtBirthPlace As TextBox
    Friend WithEvents lblDeathDate As Label
    Friend WithEvents txtDeathDate As TextBox
    Friend WithEvents lblDeathPlace As Label
    Friend WithEvents txtDeathPlace As TextBox
    Friend WithEvents btnSearchPerson As Button
    Friend WithEvents lblCountPerson As Label
    Friend WithEvents lvwPersons As ListView
    Friend WithEvents tpRelatives As TabPage
    Friend WithEvents lblProband As Label
    Friend WithEvents btnSearchRelatives As Button
    Friend WithEvents lblCountRelatives As Label
    Friend WithEvents lvwRelatives As ListView
    Friend WithEvents tpRelation As TabPage
    Friend WithEvents lblPerson1 As Label
    Friend WithEvents lblFirstName1 As Label
    Friend WithEvents txtFirstName1 As TextBox
    Friend WithEvents lblLastName1 As Label
    Friend WithEvents txtLastName1 As TextBox
    Friend WithEvents btnSearch1 As Button
    Friend WithEvents lvwRelation1 As ListView
    Friend WithEvents lblPerson2 As Label
    Friend WithEvents lblFirstName2 As Label
    Friend WithEvents txtFirstName2 As TextBox
    Friend WithEvents lblLastName2 As Label
    Friend WithEvents txtLastName2 As TextBox
    Friend WithEvents btnSearch2 As Button
    Friend WithEvents lvwRelation2 As ListView
    Friend WithEvents btnSearchRelation As Button
    Friend WithEvents lblRelation As Label
    Friend WithEvents lvwRelation As ListView
    Friend WithEvents tpSoldier As TabPage
    Friend WithEvents btnSearchSoldiers As Button
    Friend WithEvents lblCountSoldiers As Label
    Friend WithEvents lvwSoldiers As ListView
End Class
