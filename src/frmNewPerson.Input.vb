' Collects the details for a person who is being added next to the current proband, then either
' inserts that person or links an existing person found by search. A Save click runs a chain of
' checks: duplicates, date order, year plausibility and spouse gender. Each check can clear a
' continue flag through a yes/no prompt, and only a flag still set at the end leads to AddPerson
' or AddRelation and a reload of the main form. Every edit in an input or search box re-runs
' CheckFields, and Enter in a search box clicks the search button. The form relies on shared state
' from the main form and module: frmMain.strConn, frmMain.lngProband, the shared Relation value
' and frmMain.cmsFamily.Tag.
Partial Public Class frmNewPerson
    Inherits System.Windows.Forms.Form

#Region "Form Controls"
    ''' <summary>
    ''' Dispatches on the clicked item's Name. "Save" validates and stores the input, "Exit"
    ''' discards it, and both clear frmMain.cmsFamily.Tag and close the form.
    ''' </summary>
    Private Sub tsMain_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsMain.ItemClicked
        Select Case e.ClickedItem.Name
            Case "Save"
                ' Every check below can only set this flag to False; nothing sets it back to True,
                ' so one No answer is enough to skip the save.
                Dim blnContinue As Boolean = True
                ' Check for duplicates
                Dim strDupl As String = FindDuplicates(frmMain.strConn, Me.txtFirstName.Text, Me.txtLastName.Text, Me.txtBirthDate.Text, Me.txtBirthPlace.Text)
                ' An empty string from FindDuplicates means no match. Any text is shown as is,
                ' with a question appended.
                If Len(strDupl) > 0 Then
                    ' A No here only clears the flag. The date prompts below still appear, and the
                    ' save is skipped at the end.
                    If MsgBox(strDupl & vbCrLf & vbCrLf & "Vill du fortsätta?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                        blnContinue = False
                    End If
                End If
                ' These copies are used only for the checks. AddPerson later receives the raw text
                ' joined with the combo box text, not these padded values.
                Dim strBirthDate As String = Me.txtBirthDate.Text
                Dim strDeathDate As String = Me.txtDeathDate.Text
                ' A bare four-digit year cannot pass IsDate, so it is padded to the first of
                ' January. For example, "1850" becomes "1850-01-01", while "ca 1850" is not
                ' numeric and stays unchanged, so it fails IsDate.
                If Len(Me.txtBirthDate.Text) = 4 AndAlso IsNumeric(Me.txtBirthDate.Text) Then
                    ' Only year specified, add month and date for date evaluation purposes
                    strBirthDate = strBirthDate & "-01-01"
                End If
                ' This is the same year padding as for the birth date, so "1902" is checked as
                ' "1902-01-01".
                If Len(Me.txtDeathDate.Text) = 4 AndAlso IsNumeric(Me.txtDeathDate.Text) Then
                    ' Only year specified, add month and date for date evaluation purposes
                    strDeathDate = strDeathDate & "-01-01"
                End If
                ' Check the dates
                If IsDate(strBirthDate) Or IsDate(strDeathDate) Then
                    ' The order check needs both dates. With only one valid date, the code skips
                    ' straight to the year plausibility check.
                    If IsDate(strBirthDate) And IsDate(strDeathDate) Then
                        ' Check date sequence
                        Dim lngNoOfDays As Long = DateDiff(DateInterval.Day, CDate(strDeathDate), CDate(strBirthDate))
                        ' DateDiff counts days from death to birth, so a positive result means the
                        ' birth comes after the death. For example, birth 1900-01-01 and death
                        ' 1850-01-01 gives about 18262 days, which is positive, so the user is
                        ' asked.
                        If lngNoOfDays > 0 AndAlso MsgBox("Födelsedatumet måste komma före datumet då personen avlidit. Vill du fortsätta ändå?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                            blnContinue = False
                        End If
                    End If
                    ' Check average year of birth v death
                    Dim strYearCheck As String = YearCheck(frmMain.strConn, frmMain.lngProband, modGeneral.Relation, strBirthDate, strDeathDate)
                    ' YearCheck gets the proband, the shared relation and the padded dates, and
                    ' returns a message or an empty string. This check runs only when at least one
                    ' date parsed.
                    If Len(strYearCheck) > 0 Then
                        If MsgBox(strYearCheck & vbCrLf & vbCrLf & "Vill du fortsätta?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                            blnContinue = False
                        End If
                    End If
                End If
                ' Check spouse gender versus proband
                If blnContinue Then
                    ' And binds tighter than Or, so this reads as (proband male and new person
                    ' male) or (proband female and new person female). That result is then
                    ' combined with the spouse relation, so only a same-sex spouse is refused.
                    If (strProbandSex = "M" And optMale.Checked Or _
                          strProbandSex = "F" And optFemale.Checked) And Relation = RELATIONS.Gemål Then
                        ' This check has no continue option. Unlike the other warnings, it always
                        ' blocks the save.
                        MsgBox("Gemålet måste vara av motsatt kön. I släktforskning är det blodsband som gäller.", vbOKOnly + vbInformation, "Fel kön")
                        blnContinue = False
                    End If
                End If

                ' OK to save ?
                If blnContinue Then

                    ' The radio button picks the path. Checked means a new record built from the
                    ' input fields; otherwise the person selected in the search results is linked.
                    If rbNewPerson.Checked Then
                        ' If neither gender option is checked, the value stays empty, and
                        ' AddPerson then stores DBNull for the gender.
                        Dim strSex As String = ""
                        ' Find gender of the person
                        If optMale.Checked Then
                            strSex = "M"
                        Else
                            If optFemale.Checked Then
                                strSex = "F"
                            End If
                        End If

                        ' If person is son or daughter to proband check is there is a spouse specified
                        If (Relation = RELATIONS.Son Or Relation = RELATIONS.Dotter) And Me.lvwParents.SelectedItems.Count = 1 Then
                            ' For a son or daughter with exactly one entry chosen in the parents
                            ' list, that entry's Tag is passed as the other parent. AddPerson
                            ' hands it on to AddRelation.
                            AddPerson(frmMain.strConn,
                                      frmMain.lngProband,
                                      Relation,
                                      Me.txtFirstName.Text,
                                      Me.txtLastName.Text,
                                      strSex,
                                      Me.txtBirthDate.Text & " " & Me.cboBirthDate.Text,
                                      Me.txtBaptismDate.Text & " " & Me.cboBaptismDate.Text,
                                      Me.txtBirthPlace.Text,
                                      Me.txtBirthComment.Text,
                                      Me.txtBirthSource.Text,
                                      Me.txtDeathDate.Text & " " & Me.cboDeathDate.Text,
                                      Me.txtFuneralDate.Text & " " & Me.cboFuneralDate.Text,
                                      Me.txtDeathPlace.Text,
                                      Me.txtDeathCause.Text,
                                      Me.txtDeathComment.Text,
                                      Me.txtDeathSource.Text,
                                      Me.txtComment.Text,
                                      Me.lvwParents.SelectedItems(0).Tag)
                        Else
                            ' If no other parent is chosen, or the relation is not son or
                            ' daughter, the optional other-parent argument keeps its default of 0.
                            AddPerson(frmMain.strConn,
                                      frmMain.lngProband,
                                      Relation,
                                      Me.txtFirstName.Text,
                                      Me.txtLastName.Text,
                                      strSex,
                                      Me.txtBirthDate.Text & " " & Me.cboBirthDate.Text,
                                      Me.txtBaptismDate.Text & " " & Me.cboBaptismDate.Text,
                                      Me.txtBirthPlace.Text,
                                      Me.txtBirthComment.Text,
                                      Me.txtBirthSource.Text,
                                      Me.txtDeathDate.Text & " " & Me.cboDeathDate.Text,
                                      Me.txtFuneralDate.Text & " " & Me.cboFuneralDate.Text,
                                      Me.txtDeathPlace.Text,
                                      Me.txtDeathCause.Text,
                                      Me.txtDeathComment.Text,
                                      Me.txtDeathSource.Text,
                                      Me.txtComment.Text)
                        End If
                    Else
                        ' Without exactly one selected search hit, nothing is linked. The proband
                        ' is still reloaded and the form still closes.
                        If Me.lvwSearch.SelectedItems.Count = 1 Then
                            If Relation = RELATIONS.Son Or Relation = RELATIONS.Dotter Then
                                ' GetParents returns descriptive text, and the branches below test
                                ' it for fixed phrases: "en förälder" for one parent and "två
                                ' föräldrar" for two. An empty string means the person has no
                                ' recorded parents.
                                Dim strParents As String = GetParents(frmMain.strConn, Me.lvwSearch.SelectedItems(0).Tag)
                                ' With one recorded parent, the user may add the proband as the
                                ' second one. The existing parent comes from GetParent and is
                                ' passed as the other parent.
                                If InStr(strParents, "en förälder") > 0 Then
                                    Dim strQuestion As String = strParents & vbCrLf & "Vill du även koppla ihop " & GetName(frmMain.strConn, frmMain.lngProband) & " som förälder till " & Me.lvwSearch.SelectedItems(0).Text & "?"
                                    If MsgBox(strQuestion, vbYesNo + vbInformation) = MsgBoxResult.Yes Then
                                        ' Nothing is linked if the user answers No.
                                        AddRelation(frmMain.strConn, frmMain.lngProband, Me.lvwSearch.SelectedItems(0).Tag, Relation, GetParent(frmMain.strConn, Me.lvwSearch.SelectedItems(0).Tag))
                                    End If
                                ElseIf InStr(strParents, "två föräldrar") <> 0 Then
                                    ' A person with two recorded parents is not linked, and the
                                    ' user is only told so.
                                    MsgBox(Me.lvwSearch.SelectedItems(0).Text & " har redan två föräldrar.", vbOKOnly + vbInformation)
                                ElseIf Len(strParents) = 0 Then
                                    ' With no recorded parents, the parent chosen in the parents
                                    ' list becomes the other parent. With no choice, 0 is passed
                                    ' instead.
                                    If Me.lvwParents.SelectedItems.Count = 1 Then
                                        ' The selected parents-list entry's Tag is passed as the
                                        ' other parent.
                                        AddRelation(frmMain.strConn, frmMain.lngProband, Me.lvwSearch.SelectedItems(0).Tag, Relation, Me.lvwParents.SelectedItems(0).Tag)
                                    Else
                                        ' With no parents-list choice, 0 is passed as the other
                                        ' parent.
                                        AddRelation(frmMain.strConn, frmMain.lngProband, Me.lvwSearch.SelectedItems(0).Tag, Relation, 0)
                                    End If
                                End If
                            ElseIf Relation = RELATIONS.Far Or Relation = RELATIONS.Mor Then
                                ' Add as a parent
                                AddRelation(frmMain.strConn, frmMain.lngProband, Me.lvwSearch.SelectedItems(0).Tag, Relation, 0)
                            ElseIf Relation = RELATIONS.Gemål Then
                                ' Add as a spouse
                                AddRelation(frmMain.strConn, frmMain.lngProband, Me.lvwSearch.SelectedItems(0).Tag, Relation, 0)
                            End If
                        End If
                    End If
                    ' Load listview
                    frmMain.GetProband(frmMain.lngProband, True)
                End If
                ' The form closes after Save whether or not the flag allowed storing. Unlike Exit,
                ' Save leaves the shared Relation value as it is.
                frmMain.cmsFamily.Tag = ""
                Me.Dispose()
                Me.Close()
            Case "Exit"
                ' Exit also resets the shared Relation to Ingen, so the next use of the form
                ' starts without a relation.
                frmMain.cmsFamily.Tag = ""
                Relation = RELATIONS.Ingen
                Me.Dispose()
                Me.Close()
        End Select

    End Sub
#End Region

#Region "Person"

#Region "Name"
#Region "FirstName"
    ''' <summary>
    ''' Each text change in the input fields re-runs CheckFields. The handlers below all follow this
    ''' pattern.
    ''' </summary>
    Private Sub txtFirstName_TextChanged(sender As Object, e As System.EventArgs) Handles txtFirstName.TextChanged
        CheckFields()
    End Sub

    Private Sub txtLastName_TextChanged(sender As Object, e As System.EventArgs) Handles txtLastName.TextChanged
        CheckFields()
    End Sub


#End Region
#End Region
#Region "Birth"
    Private Sub txtBirthDate_TextChanged(sender As Object, e As System.EventArgs) Handles txtBirthDate.TextChanged
        CheckFields()
    End Sub

    Private Sub txtBirthComment_TextChanged(sender As Object, e As System.EventArgs) Handles txtBirthComment.TextChanged
        CheckFields()
    End Sub

    Private Sub txtBirthParish_TextChanged(sender As Object, e As System.EventArgs)
        CheckFields()
    End Sub

    Private Sub txtBirthPlace_TextChanged(sender As Object, e As System.EventArgs) Handles txtBirthPlace.TextChanged
        CheckFields()
    End Sub

    Private Sub txtBirthSource_TextChanged(sender As Object, e As System.EventArgs) Handles txtBirthSource.TextChanged
        CheckFields()
    End Sub

#End Region
#Region "Baptize"

    Private Sub txtBaptismDate_TextChanged(sender As Object, e As System.EventArgs) Handles txtBaptismDate.TextChanged
        CheckFields()
    End Sub

#End Region
#Region "Death"
    Private Sub txtDeathCause_TextChanged(sender As Object, e As System.EventArgs) Handles txtDeathCause.TextChanged
        CheckFields()
    End Sub

    Private Sub txtDeathComment_TextChanged(sender As Object, e As System.EventArgs) Handles txtDeathComment.TextChanged
        CheckFields()
    End Sub

    Private Sub txtDeathDate_TextChanged(sender As Object, e As System.EventArgs) Handles txtDeathDate.TextChanged
        CheckFields()
    End Sub

    Private Sub txtDeathParish_TextChanged(sender As Object, e As System.EventArgs)
        CheckFields()
    End Sub

    Private Sub txtDeathPlace_TextChanged(sender As Object, e As System.EventArgs) Handles txtDeathPlace.TextChanged
        CheckFields()
    End Sub

    Private Sub txtDeathSource_TextChanged(sender As Object, e As System.EventArgs) Handles txtDeathSource.TextChanged
        CheckFields()
    End Sub
#End Region
#Region "Funeral"
    Private Sub txtFuneralDate_TextChanged(sender As Object, e As System.EventArgs) Handles txtFuneralDate.TextChanged
        CheckFields()
    End Sub
#End Region

#End Region

#Region "Search for person"
    Private Sub txtSearchFirstName_TextChanged(sender As Object, e As System.EventArgs) Handles txtSearchFirstName.TextChanged
        CheckFields()
    End Sub

    ''' <summary>
    ''' Enter in any search box triggers the same search as clicking btnSearch.
    ''' </summary>
    Private Sub txtSearchFirstName_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtSearchFirstName.KeyUp
        If e.KeyCode = Keys.Return Then
            btnSearch.PerformClick()
        End If
    End Sub

    Private Sub txtSearchLastName_TextChanged(sender As Object, e As System.EventArgs) Handles txtSearchLastName.TextChanged
        CheckFields()
    End Sub

    Private Sub txtSearchLastName_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtSearchLastName.KeyUp
        If e.KeyCode = Keys.Return Then
            btnSearch.PerformClick()
        End If
    End Sub

    Private Sub txtSearchBirthDate_TextChanged(sender As Object, e As System.EventArgs) Handles txtSearchBirthDate.TextChanged
        CheckFields()
    End Sub

    Private Sub txtSearchBirthDate_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtSearchBirthDate.KeyUp
        If e.KeyCode = Keys.Return Then
            btnSearch.PerformClick()
        End If
    End Sub

#End Region

#Region "Procedures"
    ''' <summary>
    ''' Adds one Lineage row for the given ID on a connection the caller has already opened. The
    ''' caller keeps ownership of the connection; only the command is disposed here.
    ''' </summary>
    Private Sub AddLineage(ByRef conn As OleDb.OleDbConnection, ByVal lngPersonnr As Long)
        Dim comTemp As New OleDb.OleDbCommand With {
            .Connection = conn,
            .CommandText = "INSERT INTO Lineage (IndividualID) VALUES (" & lngPersonnr.ToString & ")"
        }
        comTemp.ExecuteNonQuery()

        comTemp.Dispose()

    End Sub


    ''' <summary>
    ''' Opens its own connection from strConn and resolves the source texts to IDs. It then
    ''' allocates the next ID, inserts the Individuals row, links the new person to the proband,
    ''' stores the note and updates the tags. It returns the allocated ID, or 0 when strConn is
    ''' empty.
    ''' </summary>
    Private Function AddPerson(ByVal strConn As String,
                           ByVal lngProband As Long,
                           ByVal Relation As RELATIONS,
                           ByVal strFirstName As String,
                           ByVal strLastName As String,
                           ByVal strGender As String,
                           ByVal strBirthDate As String,
                           ByVal strBaptismDate As String,
                           ByVal strBirthPlace As String,
                           ByVal strBirthComment As String,
                           ByVal strBirthSource As String,
                           ByVal strDeathDate As String,
                           ByVal strBurialDate As String,
                           ByVal strDeathPlace As String,
                           ByVal strDeathCause As String,
                           ByVal strDeathComment As String,
                           ByVal strDeathSource As String,
                           ByVal strDescription As String,
                           Optional ByVal lngSpouse As Long = 0) As Integer

        Dim lngPersonnr As Long = 0
        ' With an empty connection string, nothing is attempted and 0 is returned.
        If Len(strConn) > 0 Then
            Dim objConn As New OleDb.OleDbConnection()
            objConn.ConnectionString = strConn
            Try
                objConn.Open()
                If objConn.State = ConnectionState.Open Then
                    ' Extract sources
                    Dim strBirthSourceID As String = If(Len(strBirthSource) > 0, GetSourceID(objConn, strBirthSource), "")
                    Dim strDeathSourceID As String = If(Len(strDeathSource) > 0, GetSourceID(objConn, strDeathSource), "")

                    ' Format the date in "yyyy-mm-dd" 
                    Dim strBirthDateFormat As String = FormatDateSQL(strBirthDate, True)
                    ' All four dates go through the same FormatDateSQL call, which turns the
                    ' joined date-and-qualifier text into the stored form.
                    Dim strBaptismDateFormat As String = FormatDateSQL(strBaptismDate, True)
                    Dim strDeathDateFormat As String = FormatDateSQL(strDeathDate, True)
                    Dim strBurialDateFormat As String = FormatDateSQL(strBurialDate, True)


                    ' One command object is reused: first for the person insert, then, after its
                    ' parameters are cleared, for the note insert.
                    Dim comCurrent As New OleDb.OleDbCommand()
                    comCurrent.Connection = objConn

                    Try
                        ' Get the next free value
                        ' Set as soon as an ID is picked, so the ID is returned even when a later
                        ' step in this method fails; 0 comes back only if strConn is empty or the
                        ' failure happens before this point.
                        lngPersonnr = GetFreePersonnr(strConn)
                        ' When the allocated ID is 1, it is saved as the proband setting and as
                        ' the startup person. Further down, the same value of 1 skips AddRelation.
                        If lngPersonnr = 1 Then
                            My.Settings.Proband = lngPersonnr
                            SetStartUp(strConn, lngPersonnr)
                        End If
                        ' Insert person
                        comCurrent.CommandText = "INSERT INTO Individuals (IndividualID, " &
                            "FirstName, LastName, Gender, BirthDate, BaptismDate, " &
                            "BirthPlace, BirthComment, BirthSource, " &
                            "DeathDate, BurialDate, DeathPlace, DeathCause, " &
                            "DeathComment, DeathSource) " &
                            "VALUES (" &
                            "@IndividualID, " &
                            "@FirstName, " &
                            "@LastName, " &
                            "@Gender, " &
                            "@BirthDate, " &
                            "@BaptismDate, " &
                            "@BirthPlace, " &
                            "@BirthComment, " &
                            "@BirthSource, " &
                            "@DeathDate, " &
                            "@FuneralDate, " &
                            "@DeathPlace, " &
                            "@DeathCause, " &
                            "@DeathComment, " &
                            "@DeathSource)"
                        ' Populate the parameters
                        comCurrent.Parameters.Add("@IndividualID", OleDb.OleDbType.Double, Len(lngPersonnr.ToString), "IndividualID")
                        ' OleDb binds parameters by position, not by name. This Add order must
                        ' therefore match the order of the placeholders in the INSERT text.
                        comCurrent.Parameters.Add("@FirstName", OleDb.OleDbType.LongVarWChar, Len(strFirstName), "FirstName")
                        comCurrent.Parameters.Add("@LastName", OleDb.OleDbType.LongVarWChar, Len(strLastName), "LastName")
                        comCurrent.Parameters.Add("@Gender", OleDb.OleDbType.LongVarWChar, Len(strGender), "Gender")
                        comCurrent.Parameters.Add("@BirthDate", OleDb.OleDbType.LongVarWChar, Len(strBirthDateFormat), "BirthDate")
                        comCurrent.Parameters.Add("@BaptismDate", OleDb.OleDbType.LongVarWChar, Len(strBaptismDateFormat), "BaptismDate")
                        comCurrent.Parameters.Add("@BirthPlace", OleDb.OleDbType.LongVarWChar, Len(strBirthPlace), "BirthPlace")
                        comCurrent.Parameters.Add("@BirthComment", OleDb.OleDbType.LongVarWChar, Len(strBirthComment), "BirthComment")
                        ' The source columns take integer IDs. The declared size comes from the
                        ' source text, while the value set later is the numeric ID.
                        comCurrent.Parameters.Add("@BirthSource", OleDb.OleDbType.Integer, Len(strBirthSource), "BirthSource")
                        comCurrent.Parameters.Add("@DeathDate", OleDb.OleDbType.LongVarWChar, Len(strDeathDateFormat), "DeathDate")
                        comCurrent.Parameters.Add("@BurialDate", OleDb.OleDbType.LongVarWChar, Len(strBurialDateFormat), "BurialDate")
                        comCurrent.Parameters.Add("@DeathPlace", OleDb.OleDbType.LongVarWChar, Len(strDeathPlace), "DeathPlace")
                        comCurrent.Parameters.Add("@DeathCause", OleDb.OleDbType.LongVarWChar, Len(strDeathCause), "DeathCause")
                        comCurrent.Parameters.Add("@DeathComment", OleDb.OleDbType.LongVarWChar, Len(strDeathComment), "DeathComment")
                        comCurrent.Parameters.Add("@DeathSource", OleDb.OleDbType.Integer, Len(strDeathSource), "DeathSource")
                        ' Populate parameters with values
                        comCurrent.Parameters("@IndividualID").Value = lngPersonnr
                        ' Each text field follows the same rule: an empty string or Nothing (Len
                        ' gives 0) stores DBNull, and anything else is stored trimmed.
                        If Len(strFirstName) > 0 Then
                            comCurrent.Parameters("@FirstName").Value = strFirstName.Trim
                        Else
                            comCurrent.Parameters("@FirstName").Value = DBNull.Value
                        End If
                        If Len(strLastName) > 0 Then
                            comCurrent.Parameters("@LastName").Value = strLastName.Trim
                        Else
                            comCurrent.Parameters("@LastName").Value = DBNull.Value
                        End If
                        If Len(strGender) > 0 Then
                            comCurrent.Parameters("@Gender").Value = strGender.Trim
                        Else
                            comCurrent.Parameters("@Gender").Value = DBNull.Value
                        End If
                        If Len(strBirthDateFormat) > 0 Then
                            comCurrent.Parameters("@BirthDate").Value = strBirthDateFormat.Trim
                        Else
                            comCurrent.Parameters("@BirthDate").Value = DBNull.Value
                        End If

                        ' Unlike the birth and death dates, this tests the unformatted input.
                        ' Callers in this form always pass at least the joining space, so the
                        ' formatted value is used.
                        If Len(strBaptismDate) > 0 Then
                            comCurrent.Parameters("@BaptismDate").Value = strBaptismDateFormat.Trim
                        Else
                            comCurrent.Parameters("@BaptismDate").Value = DBNull.Value
                        End If

                        If Len(strBirthPlace) > 0 Then
                            comCurrent.Parameters("@BirthPlace").Value = strBirthPlace.Trim
                        Else
                            comCurrent.Parameters("@BirthPlace").Value = DBNull.Value
                        End If
                        If Len(strBirthComment) > 0 Then
                            comCurrent.Parameters("@BirthComment").Value = strBirthComment.Trim
                        Else
                            comCurrent.Parameters("@BirthComment").Value = DBNull.Value
                        End If
                        ' The ID is stored only if it is numeric. For example, "17" becomes 17,
                        ' while "" stores DBNull.
                        If Len(strBirthSourceID) > 0 AndAlso IsNumeric(strBirthSourceID) Then
                            comCurrent.Parameters("@BirthSource").Value = CInt(strBirthSourceID)
                        Else
                            comCurrent.Parameters("@BirthSource").Value = DBNull.Value
                        End If
                        If Len(strDeathDateFormat) > 0 Then
                            comCurrent.Parameters("@DeathDate").Value = strDeathDateFormat.Trim
                        Else
                            comCurrent.Parameters("@DeathDate").Value = DBNull.Value
                        End If
                        ' This also tests the unformatted input. From this form that input is
                        ' never empty, so the formatted value is taken.
                        If Len(strBurialDate) > 0 Then
                            comCurrent.Parameters("@BurialDate").Value = strBurialDateFormat.Trim
                        Else
                            comCurrent.Parameters("@BurialDate").Value = DBNull.Value
                        End If
                        If Len(strDeathPlace) > 0 Then
                            comCurrent.Parameters("@DeathPlace").Value = strDeathPlace.Trim
                        Else
                            comCurrent.Parameters("@DeathPlace").Value = DBNull.Value
                        End If
                        If Len(strDeathCause) > 0 Then
                            comCurrent.Parameters("@DeathCause").Value = strDeathCause.Trim
                        Else
                            comCurrent.Parameters("@DeathCause").Value = DBNull.Value
                        End If
                        If Len(strDeathComment) > 0 Then
                            comCurrent.Parameters("@DeathComment").Value = strDeathComment.Trim
                        Else
                            comCurrent.Parameters("@DeathComment").Value = DBNull.Value
                        End If
                        If Len(strDeathSourceID) > 0 AndAlso IsNumeric(strDeathSourceID) Then
                            comCurrent.Parameters("@DeathSource").Value = CInt(strDeathSourceID)
                        Else
                            comCurrent.Parameters("@DeathSource").Value = DBNull.Value
                        End If
                        ' Errors from the insert, the relation or the note are shown here.
                        ' Execution then continues, so the tags are still updated.
                        Try
                            comCurrent.ExecuteNonQuery()
                            ' Every person after the first is linked to the proband, with
                            ' lngSpouse as the other parent or 0. The first person gets no
                            ' relation and is loaded as the proband instead.
                            If lngPersonnr > 1 Then
                                AddRelation(strConn,
                                            lngProband,
                                            lngPersonnr,
                                            Relation,
                                            lngSpouse)
                            Else
                                ' Load proband to mainform
                                frmMain.GetProband(lngPersonnr, True)
                            End If
                            ' The clear is required before reuse. Because binding is positional,
                            ' leftover person parameters would otherwise be bound to the two note
                            ' placeholders.
                            comCurrent.Parameters.Clear()

                            ' A note row is written only when the description is not empty. The
                            ' description is stored untrimmed.
                            If Len(strDescription) > 0 Then
                                comCurrent.CommandText = "INSERT INTO [Notes] " &
                                    "(IndividualID, Description) " &
                                    "VALUES (@IndividualID, @Description)"
                                ' Populate the parameters
                                comCurrent.Parameters.Add("@IndividualID", OleDb.OleDbType.Double, Len(lngPersonnr), "IndividualID")
                                comCurrent.Parameters.Add("@Description", OleDb.OleDbType.LongVarWChar, Len(strDescription), "Description")
                                ' Populate parameters with values
                                comCurrent.Parameters("@IndividualID").Value = lngPersonnr
                                comCurrent.Parameters("@Description").Value = strDescription
                                comCurrent.ExecuteNonQuery()
                            End If
                        Catch ex As Exception
                            MsgBox(ex.Message, vbExclamation, "AddPerson")
                        End Try

                        ' Update tags
                        UpdateTags(objConn, lngPersonnr.ToString, Me.lvwTags)
                    Catch ex As Exception
                        ' This catches failures in ID allocation, parameter setup or the tag
                        ' update. They are shown, and the connection is still closed below.
                        MsgBox(ex.Message, vbExclamation, "AddPerson")
                    End Try
                    comCurrent.Dispose()
                    objConn.Close()
                End If

            Catch ex As Exception
                ' This is reached when opening the connection fails. The ID is then still 0.
                MsgBox(ex.Message, vbExclamation, "AddPerson")

            End Try
            ' Both inner blocks catch every exception, so this dispose runs on every path that
            ' opened a connection.
            objConn.Dispose()
        End If
        ' Returns the ID the person was given, even when a later insert failed, or 0 as described
        ' for the empty connection string.
        Return lngPersonnr
    End Function

#End Region
End Class
