Imports System.Data.OleDb

''' <summary>
''' Edits the person in frmMain.lngEdit, which the caller sets just before opening the form. The
''' tabs mirror frmNewPerson's General, Birth, Death and Tags.
''' </summary>
Partial Public Class frmEditPerson
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A form closed with the window's own button is disposed too, so the next open loads afresh.
    ''' </summary>
    Private Sub frmEditPerson_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

        ' Disposing here also covers the Save and Cancel buttons, since both end in Close.
        Me.Dispose()

    End Sub

    Private Sub frmEditPerson_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Text = "Redigera person"

        ' The four prefix combos are filled before GetPerson, which selects each one's prefix
        ' through GetDateAndPrefix.
        EnumPrefixDate(cboBirthDate)
        EnumPrefixDate(cboBaptismDate)
        EnumPrefixDate(cboDeathDate)
        EnumPrefixDate(cboFuneralDate)

        With tabMain

            .Font = My.Settings.Font
            ' Tab and toolbar icons come from frmMain's shared image lists, so the keys used here
            ' must exist there.
            .ImageList = frmMain.ils16
            .TabPages("General").ImageKey = "Note"
            .TabPages("Birth").ImageKey = "Star"
            .TabPages("Death").ImageKey = "Cross"
            .TabPages("Tags").ImageKey = "Tag"

        End With

        With tsMain

            .ImageList = frmMain.ils32
            .ImageScalingSize = New Size(32, 32)
            ' The buttons get their Name through indexes 0 and 1, which holds only while the strip
            ' has no earlier items; ItemClicked dispatches on these names.
            .Items.Add(New ToolStripButton("", frmMain.ils32.Images("Save")))
            .Items.Item(0).Name = "Save"
            .Items.Item(0).ToolTipText = "Spara"
            .Items.Add(New ToolStripButton("", frmMain.ils32.Images("Exit")))
            .Items.Item(1).Name = "Exit"
            .Items.Item(1).ToolTipText = "Avbryt"

        End With

        With lvwTags

            .Columns.Add("Tagg", 300)
            .CheckBoxes = True
            .FullRowSelect = True
            .HideSelection = False
            .MultiSelect = False
            .View = View.Details

        End With

        ' The tags are listed before the person is read, so the person's own tags can be checked.
        ' Saving replaces the person's whole tag set with the checked ones.
        ListTags(frmMain.strConn, lvwTags)

        GetPerson(frmMain.strConn, frmMain.lngEdit)

        ' One connection serves both place boxes; it is closed only if left open, and disposed
        ' either way.
        Dim cnCurrent As OleDbConnection = GetConnection()

        AutoComplete(cnCurrent, txtBirthPlace, "Place")
        AutoComplete(cnCurrent, txtDeathPlace, "Place")

        If cnCurrent.State = ConnectionState.Open Then

            cnCurrent.Close()

        End If

        cnCurrent.Dispose()

    End Sub

    Private Sub tsMain_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles tsMain.ItemClicked

        ' Buttons are told apart by the Name set at load, since their text is empty.
        Select Case e.ClickedItem.Name

            Case "Save"

                ' UpdatePerson shows its own message on failure and returns normally, so the form
                ' still closes after a failed save.
                UpdatePerson(frmMain.strConn, frmMain.lngEdit)

                ' A modal caller reloads the main window itself once the form has closed.
                If Not Me.Modal Then

                    ' Reloads frmMain's current proband so the saved changes show there at once.
                    frmMain.GetProband(frmMain.lngProband, True)

                End If

                Me.Close()

            Case "Exit"

                Me.Close()

        End Select

    End Sub

#Region "Procedures"

    ''' <summary>
    ''' Fills the fields from the person's Individuals and Notes rows and checks the person's tags.
    ''' Dates are split into text and prefix combo; sources are shown by their titles.
    ''' </summary>
    Private Sub GetPerson(ByVal strConn As String, ByVal lngPersonnr As Long)

        ' An empty connection string leaves the fields untouched and checks no tag.
        If Len(strConn) = 0 Then
            Exit Sub
        End If

        Dim conn As New OleDbConnection
        conn.ConnectionString = strConn

        Try

            conn.Open()

            If conn.State = ConnectionState.Open Then

                Dim comm As New OleDbCommand
                comm.Connection = conn
                ' The left join keeps the person's row when there is no Notes row; Description
                ' then reads as NULL and the comment box stays empty.
                comm.CommandText = "SELECT * FROM Individuals p LEFT JOIN Notes n ON p.IndividualID = n.IndividualID WHERE p.IndividualID = ?"
                ' The name is only a label; OleDb binds this value to the single ? marker.
                comm.Parameters.AddWithValue("@IndividualID", lngPersonnr)

                Dim R As OleDbDataReader = comm.ExecuteReader

                If Not R.IsClosed Then

                    If R.HasRows Then

                        ' If several Notes rows match, only the first joined row fills the form.
                        R.Read()

                        If Not IsDBNull(R.Item("FirstName")) Then txtFirstName.Text = R.Item("FirstName").ToString
                        If Not IsDBNull(R.Item("LastName")) Then txtLastName.Text = R.Item("LastName").ToString
                        If Not IsDBNull(R.Item("Gender")) Then
                            ' Any value other than M or F leaves both options as they were.
                            If R.Item("Gender") = "M" Then
                                optMale.Checked = True
                            ElseIf R.Item("Gender") = "F" Then
                                optFemale.Checked = True
                            End If
                        End If
                        If Not IsDBNull(R.Item("BirthDate")) Then txtBirthDate.Text = GetDateAndPrefix(R.Item("BirthDate").ToString, cboBirthDate)
                        If Not IsDBNull(R.Item("BaptismDate")) Then txtBaptismDate.Text = GetDateAndPrefix(R.Item("BaptismDate").ToString, cboBaptismDate)
                        If Not IsDBNull(R.Item("BirthPlace")) Then txtBirthPlace.Text = R.Item("BirthPlace").ToString
                        If Not IsDBNull(R.Item("BirthComment")) Then txtBirthComment.Text = R.Item("BirthComment").ToString
                        ' The column holds a source ID, which GetSourceTitle resolves through the
                        ' same connection while this reader is still open.
                        If Not IsDBNull(R.Item("BirthSource")) Then txtBirthSource.Text = GetSourceTitle(conn, R.Item("BirthSource").ToString)
                        If Not IsDBNull(R.Item("DeathDate")) Then txtDeathDate.Text = GetDateAndPrefix(R.Item("DeathDate").ToString, cboDeathDate)
                        ' The BurialDate column feeds the funeral date box and its combo.
                        If Not IsDBNull(R.Item("BurialDate")) Then txtFuneralDate.Text = GetDateAndPrefix(R.Item("BurialDate").ToString, cboFuneralDate)
                        If Not IsDBNull(R.Item("DeathPlace")) Then txtDeathPlace.Text = R.Item("DeathPlace").ToString
                        If Not IsDBNull(R.Item("DeathCause")) Then txtDeathCause.Text = R.Item("DeathCause").ToString
                        If Not IsDBNull(R.Item("DeathComment")) Then txtDeathComment.Text = R.Item("DeathComment").ToString
                        If Not IsDBNull(R.Item("DeathSource")) Then txtDeathSource.Text = GetSourceTitle(conn, R.Item("DeathSource").ToString)
                        If Not IsDBNull(R.Item("Description")) Then txtComment.Text = R.Item("Description").ToString

                    End If

                    ' The reader must be closed before comm executes its second query.
                    R.Close()

                End If

                ' The person's tags
                comm.CommandText = "SELECT TagID FROM TagsIndividuals WHERE IndividualID = ?"
                ' Only the command text changes; the IndividualID parameter from the first query
                ' stays attached and binds to this query's one marker.
                R = comm.ExecuteReader

                If Not R.IsClosed Then

                    Do While R.Read()
                        ' Each tag row is matched against every list item by comparing IDs as
                        ' strings; items are only ever checked here, never unchecked.
                        For Each lvi As ListViewItem In lvwTags.Items
                            If lvi.Tag.ToString = R.Item("TagID").ToString Then lvi.Checked = True
                        Next
                    Loop

                    R.Close()

                End If

                ' On an exception these closes are skipped; the Dispose after the Try still
                ' releases the connection.
                comm.Dispose()
                conn.Close()

            End If

        Catch ex As Exception

            ' Fields filled before the error keep their values.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetPerson")

        End Try

        conn.Dispose()

    End Sub

    ''' <summary>
    ''' Writes the fields back to the person's Individuals row, updates or inserts the Notes row and
    ''' replaces the person's tags. Dates are stored as frmNewPerson stores them, with the prefix.
    ''' </summary>
    Private Sub UpdatePerson(ByVal strConn As String, ByVal lngPersonnr As Long)

        If Len(strConn) = 0 Then
            Exit Sub
        End If

        Dim conn As New OleDbConnection
        conn.ConnectionString = strConn

        Try

            conn.Open()

            If conn.State = ConnectionState.Open Then

                ' If, unlike IIf, calls GetSourceID only for a title, so no empty Sources row is added.
                Dim strBirthSourceID As String = If(Len(txtBirthSource.Text) > 0, GetSourceID(conn, txtBirthSource.Text), "")
                Dim strDeathSourceID As String = If(Len(txtDeathSource.Text) > 0, GetSourceID(conn, txtDeathSource.Text), "")
                ' Stays empty when neither option is checked, which GetValue turns into NULL.
                Dim strSex As String = ""

                If optMale.Checked Then
                    strSex = "M"
                ElseIf optFemale.Checked Then
                    strSex = "F"
                End If

                Dim com As New OleDbCommand
                com.Connection = conn
                ' OleDb binds ? by position, so the parameters follow the order of the markers.
                com.CommandText = "UPDATE Individuals SET FirstName = ?, LastName = ?, Gender = ?, " &
                    "BirthDate = ?, BaptismDate = ?, BirthPlace = ?, BirthComment = ?, BirthSource = ?, " &
                    "DeathDate = ?, BurialDate = ?, DeathPlace = ?, DeathCause = ?, DeathComment = ?, DeathSource = ? " &
                    "WHERE IndividualID = ?"
                ' Each text goes through GetValue, so trimmed text is stored and empty boxes clear
                ' their columns to NULL.
                com.Parameters.AddWithValue("@FirstName", GetValue(txtFirstName.Text))
                com.Parameters.AddWithValue("@LastName", GetValue(txtLastName.Text))
                com.Parameters.AddWithValue("@Gender", GetValue(strSex))
                ' The date text and its prefix are joined with a space before FormatDateSQL builds
                ' the stored form.
                com.Parameters.AddWithValue("@BirthDate", GetValue(FormatDateSQL(txtBirthDate.Text & " " & cboBirthDate.Text, True)))
                com.Parameters.AddWithValue("@BaptismDate", GetValue(FormatDateSQL(txtBaptismDate.Text & " " & cboBaptismDate.Text, True)))
                com.Parameters.AddWithValue("@BirthPlace", GetValue(txtBirthPlace.Text))
                com.Parameters.AddWithValue("@BirthComment", GetValue(txtBirthComment.Text))
                ' A numeric source ID is stored as Integer; an empty source box gives an empty ID
                ' and so NULL.
                com.Parameters.AddWithValue("@BirthSource", If(IsNumeric(strBirthSourceID), CObj(CInt(strBirthSourceID)), DBNull.Value))
                com.Parameters.AddWithValue("@DeathDate", GetValue(FormatDateSQL(txtDeathDate.Text & " " & cboDeathDate.Text, True)))
                com.Parameters.AddWithValue("@BurialDate", GetValue(FormatDateSQL(txtFuneralDate.Text & " " & cboFuneralDate.Text, True)))
                com.Parameters.AddWithValue("@DeathPlace", GetValue(txtDeathPlace.Text))
                com.Parameters.AddWithValue("@DeathCause", GetValue(txtDeathCause.Text))
                com.Parameters.AddWithValue("@DeathComment", GetValue(txtDeathComment.Text))
                com.Parameters.AddWithValue("@DeathSource", If(IsNumeric(strDeathSourceID), CObj(CInt(strDeathSourceID)), DBNull.Value))
                ' The ID is added last to match the WHERE marker that ends the statement.
                com.Parameters.AddWithValue("@IndividualID", lngPersonnr)
                com.ExecuteNonQuery()

                ' The note is updated when the person has a Notes row; otherwise a row is added for
                ' a non-empty note.
                com.Parameters.Clear()
                ' The fifteen update parameters were cleared just above, so only the two added
                ' next bind to these markers.
                com.CommandText = "UPDATE Notes SET Description = ? WHERE IndividualID = ?"
                ' The note is bound as raw text, not through GetValue, so clearing it stores an
                ' empty string rather than NULL.
                com.Parameters.AddWithValue("@Description", txtComment.Text)
                com.Parameters.AddWithValue("@IndividualID", lngPersonnr)

                ' ExecuteNonQuery returns the rows changed; 0 means the person has no Notes row,
                ' and an empty note then adds none.
                If com.ExecuteNonQuery() = 0 AndAlso Len(txtComment.Text) > 0 Then
                    com.Parameters.Clear()
                    com.CommandText = "INSERT INTO Notes (IndividualID, Description) VALUES (?, ?)"
                    ' Values follow the column list's order, ID first, unlike the update above.
                    com.Parameters.AddWithValue("@IndividualID", lngPersonnr)
                    com.Parameters.AddWithValue("@Description", txtComment.Text)
                    com.ExecuteNonQuery()
                End If

                com.Dispose()

                ' Tags are written last; with no transaction, an error there leaves the person and
                ' note already saved.
                UpdateTags(conn, lngPersonnr.ToString, lvwTags)

                conn.Close()

            End If

        Catch ex As Exception

            ' After an error, the updates already run stay written.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "UpdatePerson")

        End Try

        ' Dispose runs on both the success and the error path.
        conn.Dispose()

    End Sub

    ''' <summary>
    ''' The trimmed text, or NULL for an empty one.
    ''' </summary>
    Private Function GetValue(ByVal strValue As String) As Object

        ' Blank or whitespace-only text becomes NULL; for example "  Anna " is stored as "Anna".
        If Len(Trim(strValue)) > 0 Then
            Return strValue.Trim
        Else
            Return DBNull.Value
        End If

    End Function

#End Region

End Class
