' Collects a person to add relative to the proband in frmMain, either as a new record typed into
' the tabbed fields or as an existing record picked from a search list. The Load handler reads two
' shared values, frmMain.cmsFamily.Tag and the Relation variable, to set the title, icon, sex, a
' suggested last name and which tabs and groups appear. FormClosed resets both values, so each
' opening must set them first. Resize recomputes the layout from the form size, and the tag list
' is filled the first time its tab is opened.
Imports System.Data.OleDb

Partial Public Class frmNewPerson
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblWeddingComment As Label
    Friend WithEvents txtWeddingPlace As TextBox
    Friend WithEvents lblWeddingPlace As Label
    Friend WithEvents txtWeddingDate As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtEngagementPlace As TextBox
    Friend WithEvents lblEngagementPlace As Label
    Friend WithEvents txtEngagementDate As TextBox
    Friend WithEvents lblEngagementDate As Label
    Friend WithEvents Tags As TabPage
    Friend WithEvents lvwTags As ListView
    ''' <summary>
    ''' The seven date prefix combo boxes are each filled by EnumPrefixDate in the Load handler.
    ''' </summary>
    Friend WithEvents cboBirthDate As ComboBox
    Friend WithEvents cboBaptismDate As ComboBox
    Friend WithEvents cboWeddingDate As ComboBox
    Friend WithEvents cboEngagementDate As ComboBox
    Friend WithEvents cboDivorceDate As ComboBox
    Friend WithEvents cboFuneralDate As ComboBox
    Friend WithEvents cboDeathDate As ComboBox

    ''' <summary>
    ''' Set only when adding a spouse (Gemål), from the proband's stored sex, and then used to
    ''' preselect the opposite sex.
    ''' </summary>
    Private strProbandSex As String

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click

        ' The search uses frmMain's connection string and the three search fields, and the results
        ' are written into lvwSearch.
        Search(frmMain.strConn, txtSearchFirstName.Text, txtSearchLastName.Text, txtSearchBirthDate.Text, lvwSearch)

    End Sub

    Private Sub frmNewPerson_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

        ' Clearing the tag and setting Relation to Ingen means the next opening of this form does
        ' not run in "Clone" mode or reuse the last relation unless the caller sets them again.
        frmMain.cmsFamily.Tag = ""
        Relation = RELATIONS.Ingen

    End Sub

    Private Sub frmNewPerson_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Me.Dispose()

    End Sub

    Private Sub frmNewPerson_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Text = "Lägg till person"

        Dim strConn As String = GetConnectionString(True)

        EnumPrefixDate(cboBirthDate)
        EnumPrefixDate(cboBaptismDate)
        EnumPrefixDate(cboWeddingDate)
        EnumPrefixDate(cboDivorceDate)
        EnumPrefixDate(cboEngagementDate)
        EnumPrefixDate(cboDeathDate)
        EnumPrefixDate(cboFuneralDate)

        With gbMain

            .Left = tabMain.Left

        End With

        With tabMain

            .Font = My.Settings.Font
            .ImageList = frmMain.ils16
            .TabPages("General").ImageKey = "Note"
            .TabPages("Birth").ImageKey = "Star"
            .TabPages("Marriage").ImageKey = "Rings"
            .TabPages("Death").ImageKey = "Cross"
            .TabPages("Tags").ImageKey = "Tag"

        End With

        With tsMain

            .ImageList = frmMain.ils32
            .ImageScalingSize = New Size(32, 32)
            ' Item(0) and Item(1) below reach the buttons just added, so they count on tsMain
            ' holding no other items yet. Save starts disabled.
            .Items.Add(New ToolStripButton("", frmMain.ils32.Images("Save")))
            .Items.Item(0).Name = "Save"
            .Items.Item(0).ToolTipText = "Spara"
            .Items.Item(0).Enabled = False
            .Items.Add(New ToolStripButton("", frmMain.ils32.Images("Exit")))
            .Items.Item(1).Name = "Exit"
            .Items.Item(1).ToolTipText = "Avbryt"

        End With

        ' In "Clone" mode the form adds a child. The existing-or-new choice is locked, the
        ' Marriage tab is dropped, and the fields are filled from the single selected family item.
        If frmMain.cmsFamily.Tag = "Clone" Then

            Me.Text = "Lägg till barn"

            rbExistingPerson.Enabled = False
            rbNewPerson.Enabled = False

            tabMain.TabPages.Remove(Marriage)

            If frmMain.lvwFamily.SelectedItems.Count = 1 Then

                GetInfo(frmMain.strConn, frmMain.lvwFamily.SelectedItems(0).Tag, txtFirstName, txtLastName, optMale, optFemale, txtBirthDate, txtBaptismDate, txtBirthPlace, txtBirthComment, txtBirthSource)

            End If

            ' Relation is set from the sex option. If neither option is checked, Relation keeps
            ' whatever value it had.
            If optFemale.Checked Then

                Relation = RELATIONS.Dotter

            ElseIf optMale.Checked Then

                Relation = RELATIONS.Son

            End If

            ' Jumping past the Select Case keeps the title "Lägg till barn" and the Relation just
            ' set. Because that Relation is Son or Dotter, the parents group below still becomes
            ' visible.
            GoTo SkipRelations

        End If

        Select Case Relation

            Case RELATIONS.Far

                Me.Text = "Lägg till far"
                Me.Icon = My.Resources.Man16

                optMale.Checked = True
                ' The father's last name is suggested from the proband, who is his child here.
                txtLastName.Text = GetLastNameOfChild(strConn, frmMain.lngProband)

                tabMain.TabPages.Remove(Marriage)

            Case RELATIONS.Farfar

                Me.Text = "Lägg till farfar"

                optMale.Checked = True

                tabMain.TabPages.Remove(Marriage)

            Case RELATIONS.Morfar

                Me.Text = "Lägg till morfar"

                optMale.Checked = True

                tabMain.TabPages.Remove(Marriage)

            Case RELATIONS.Son

                Me.Text = "Lägg till son"
                Me.Icon = My.Resources.Boy16

                optMale.Checked = True

                ' A proband ID of 0 or less skips the lookup, and the last name stays empty.
                ' Otherwise the name comes from the proband together with the latest male spouse,
                ' with "M" passed as the parent side.
                If frmMain.lngProband > 0 Then

                    Dim lngSpouseID As Long = GetLatestMaleSpouse(frmMain.strConn, frmMain.lngProband)

                    txtLastName.Text = GetLastNameByParent(frmMain.strConn, frmMain.lngProband, lngSpouseID, "M")

                End If

                tabMain.TabPages.Remove(Marriage)

            Case RELATIONS.Dotter

                Me.Text = "Lägg till dotter"
                Me.Icon = My.Resources.Girl16

                optFemale.Checked = True

                If frmMain.lngProband > 0 Then

                    Dim lngSpouseID As Long = GetLatestMaleSpouse(frmMain.strConn, frmMain.lngProband)

                    txtLastName.Text = GetLastNameByParent(frmMain.strConn, frmMain.lngProband, lngSpouseID, "M")

                End If

                tabMain.TabPages.Remove(Marriage)

            Case RELATIONS.Farmor

                Me.Text = "Lägg till farmor"

                optFemale.Checked = True

                tabMain.TabPages.Remove(Marriage)

            Case RELATIONS.Mor

                Me.Text = "Lägg till mor"
                Me.Icon = My.Resources.Woman16

                optFemale.Checked = True

                tabMain.TabPages.Remove(Marriage)

            Case RELATIONS.Mormor

                Me.Text = "Lägg till mormor"

                optFemale.Checked = True

                tabMain.TabPages.Remove(Marriage)

            Case RELATIONS.Gemål

                Me.Text = "Lägg till gemål"
                Me.Icon = My.Resources.Couple16

                ' If the stored sex is neither "M" nor "F", neither option is preselected.
                strProbandSex = GetSex(strConn, frmMain.lngProband)

                If strProbandSex = "M" Then

                    optFemale.Checked = True

                ElseIf strProbandSex = "F" Then

                    optMale.Checked = True

                End If

        End Select

SkipRelations:

        ' Searching starts disabled whatever mode was chosen above.
        btnSearch.Enabled = False

        With lvwSearch

            .Columns.Add("FirstName", 80)
            .Columns.Add("Efternamn", 80)
            .Columns.Add("Födelsedatum", 80)
            .Columns.Add("Födelseplats", 80)

            .FullRowSelect = True
            .MultiSelect = False
            .View = View.Details

        End With

        With lvwParents

            .Columns.Add("Föräldrar", 300)

            .FullRowSelect = True
            .HideSelection = False
            .MultiSelect = False
            .View = View.Details

        End With

        With lvwTags

            .Columns.Add("Tagg", 300)
            .CheckBoxes = True
            .FullRowSelect = True
            .HideSelection = False
            .MultiSelect = False
            .View = View.Details

        End With

        ' The parent choice is shown only for a son or a daughter, which includes every "Clone"
        ' opening that set Relation.
        gbParents.Visible = Relation = RELATIONS.Son Or Relation = RELATIONS.Dotter

        If gbParents.Visible Then

            ListParentAlternatives(frmMain.strConn, frmMain.lngProband, lvwParents)

        End If

        ' One connection is shared by the three place fields and then closed, if it is open, and
        ' disposed.
        Dim cnCurrent As OleDbConnection = GetConnection()

        AutoComplete(cnCurrent, txtBirthPlace, "Place")
        AutoComplete(cnCurrent, txtWeddingPlace, "Place")
        AutoComplete(cnCurrent, txtDeathPlace, "Place")

        If cnCurrent.State = ConnectionState.Open Then

            cnCurrent.Close()

        End If

        cnCurrent.Dispose()

        ' Setting Width raises Resize, which raises any width under 540 to 540. So unless the form
        ' is minimized, the width ends at 540.
        Me.Width = 399

    End Sub

    ''' <summary>
    ''' The layout is skipped while the form is minimized, and the form is held to a 540 by 540
    ''' minimum. Widths follow tabMain, which is 40 less than the form. At a width of 540, tabMain
    ''' is 500, the name boxes are 348 and the comment box is 472.
    ''' </summary>
    Private Sub frmNewPerson_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize

        If Not Me.WindowState = FormWindowState.Minimized Then

            If Me.Width < 540 Then

                Me.Width = 540

            End If

            If Me.Height < 540 Then

                Me.Height = 540

            End If

            With tabMain

                .Width = Me.Width - 40

            End With

            With gbMain

                .Width = tabMain.Width

            End With

            ' With the parents group shown, tabMain's height also gives up room for gbParents. The
            ' group is then placed 6 pixels below gbMain and made as wide as tabMain.
            If gbParents.Visible Then

                gbMain.Height = tabMain.Height

                tabMain.Height = Me.Height - tsMain.Height - gbParents.Height - 96

                gbParents.Top = gbMain.Top + gbMain.Height + 6
                gbParents.Left = tabMain.Left
                gbParents.Width = tabMain.Width

                lvwParents.Width = gbParents.Width - 20

            Else

                gbMain.Height = tabMain.Height

                tabMain.Height = Me.Height - tsMain.Height - 74

            End If

            With txtFirstName

                .Width = tabMain.Width - 152

            End With

            txtLastName.Width = txtFirstName.Width

            With txtComment

                .Width = tabMain.Width - 28
                .Height = tabMain.Height - 148

            End With

            With txtBirthDate

                ' Date boxes leave room for their prefix combo box plus a 6 pixel gap. The other
                ' date boxes copy this width in a chain, so changing it here resizes them all.
                .Width = txtLastName.Width - cboBirthDate.Width - 6

            End With

            txtBaptismDate.Width = txtBirthDate.Width

            txtBirthPlace.Width = txtLastName.Width
            txtBirthComment.Width = txtBirthPlace.Width
            txtBirthSource.Width = txtBirthComment.Width

            txtWeddingDate.Width = txtBaptismDate.Width
            txtWeddingPlace.Width = txtBirthSource.Width
            txtWeddingComment.Width = txtWeddingPlace.Width
            txtWeddingSource.Width = txtWeddingComment.Width

            txtDivorce.Width = txtWeddingDate.Width
            txtEngagementDate.Width = txtDivorce.Width

            txtEngagementPlace.Width = txtWeddingSource.Width
            txtWeddingText.Width = txtEngagementPlace.Width

            With txtWeddingText

                .Height = gbMain.Height - 230

            End With

            txtDeathDate.Width = txtEngagementDate.Width

            txtFuneralDate.Width = txtDeathDate.Width

            txtDeathPlace.Width = txtWeddingText.Width
            txtDeathCause.Width = txtDeathPlace.Width
            txtDeathComment.Width = txtDeathCause.Width
            txtDeathSource.Width = txtDeathComment.Width

            With lvwSearch

                .Height = gbMain.Height - 148
                .Width = gbMain.Width - 20

            End With

        End If

    End Sub

    Private Sub frmNewPerson_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        txtFirstName.Focus()

    End Sub

    Private Sub lvwSearch_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwSearch.SelectedIndexChanged

        ' Picking a search result may change which fields count as filled, so the same check runs
        ' as for the parent list.
        CheckFields()

    End Sub

    Private Sub lvwParents_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwParents.SelectedIndexChanged
        Dim strLastName As String

        CheckFields()

        If lvwParents.SelectedItems.Count = 1 Then

            ' The selected parent alternative's Tag is passed as the second parent's ID. The
            ' suggested last name replaces the typed one only when it is non-empty and differs, so
            ' an empty lookup never clears the field.
            strLastName = GetLastNameByParent(frmMain.strConn, frmMain.lngProband, lvwParents.SelectedItems(0).Tag, "M")

            If Not String.IsNullOrEmpty(strLastName) AndAlso strLastName <> txtLastName.Text Then

                txtLastName.Text = strLastName

            End If

        End If

    End Sub

    Private Sub rbExistingPerson_CheckedChanged(sender As Object, e As EventArgs) Handles rbExistingPerson.CheckedChanged

        ' Both handlers run the same toggle: the tabbed entry fields show only for a new person
        ' and the search group only for an existing one. The focus then moves to the field that
        ' mode uses first.
        tabMain.Visible = rbNewPerson.Checked
        gbMain.Visible = rbExistingPerson.Checked

        txtSearchFirstName.Focus()

    End Sub

    Private Sub rbNewPerson_CheckedChanged(sender As Object, e As EventArgs) Handles rbNewPerson.CheckedChanged

        tabMain.Visible = rbNewPerson.Checked
        gbMain.Visible = rbExistingPerson.Checked

        txtFirstName.Focus()

    End Sub

    Private Sub tabMain_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabMain.SelectedIndexChanged

        ' Switching tabs puts the focus on the tab's first date or name field.
        Select Case tabMain.SelectedTab.Name

            Case "General"

                txtFirstName.Focus()

            Case "Birth"

                txtBirthDate.Focus()

            Case "Marriage"

                txtWeddingDate.Focus()

            Case "Death"

                txtDeathDate.Focus()

            Case "Tags"

                ' Tags are loaded on the first visit to the tab. If ListTags adds nothing, it runs
                ' again on each later visit.
                If lvwTags.Items.Count = 0 Then

                    ListTags(frmMain.strConn, lvwTags)

                End If

        End Select

    End Sub

End Class
