Imports System.Data.OleDb

''' <summary>
''' Lists every distinct birth, death and marriage place. Picking one shows the people and families
''' tied to it, and OK renames it in all three columns at once.
''' </summary>
Public Class frmPlaces

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Reloading the list after the rename drops the selection, so the edit field and both detail
    ''' lists are cleared here by hand.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strConn As String = GetConnectionString(True)

        'Spara platsändring
        SavePlace(strConn, txtEditplace.Tag, txtEditplace.Text)
        'Hämta platser
        ListPlaces(strConn, lvwPlace)
        'Töm fält
        txtEditplace.Tag = ""
        ' Tag is cleared before Text so the TextChanged check sees two equal empty values and
        ' disables OK.
        txtEditplace.Text = ""
        'Töm listview
        lvwIndividuals.Items.Clear()
        lvwFamilies.Items.Clear()
    End Sub

    Private Sub frmPlaces_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' OK stays disabled until the edit field differs from the chosen place.
        Me.Text = "Platser"
        'Kommandoknappar
        btnOK.Enabled = False

        'Redigera plats
        With lvwPlace
            'Platskolumn
            .Columns.Add("Plats", 240)
            .FullRowSelect = True
            .View = View.Details
        End With

        'Personer
        With lvwIndividuals
            'Personkolumn
            .Columns.Add("Person", 100)
            ' Column order follows the subitems added in ListIndividuals: name, then birth place,
            ' then death place.
            .Columns.Add("Födelseplats", 100)
            .Columns.Add("Dödplats", 100)
            .Columns.Add("Vigselplats", 100)
            .FullRowSelect = True
            .View = View.Details
        End With

        'Familjer
        With lvwFamilies
            'Personkolumn
            .Columns.Add("Gemål", 100)
            ' ListFamilies fills the first column with the person's name and the second with the
            ' marriage place.
            .Columns.Add("Vigselplats", 100)
            .FullRowSelect = True
            .View = View.Details
        End With

        'Hämta platser
        Dim strConn As String = GetConnectionString(True)
        ListPlaces(strConn, lvwPlace)
    End Sub

    Private Sub frmPlaces_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps the form at least 640 by 400. Setting the size here raises Resize again, but that
        ' second pass finds the minimum met.
        If Me.Height < 400 Then Me.Height = 400
        If Me.Width < 640 Then Me.Width = 640
        'Platslista
        lvwPlace.Height = Me.Height - 80
        lblCount.Top = lvwPlace.Top + lvwPlace.Height + 6

        'Individer
        lvwIndividuals.Height = (lvwPlace.Height - 96) / 2
        ' At width 640, with the place list 314 wide, the detail lists get 286.
        lvwIndividuals.Width = Me.Width - lvwPlace.Width - 40
        'Familjer
        lvwFamilies.Height = lvwIndividuals.Height
        lvwFamilies.Width = lvwIndividuals.Width
        lvwFamilies.Top = lvwIndividuals.Top + lvwIndividuals.Height + 6
    End Sub

    Private Sub lvwFamilies_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwFamilies.DoubleClick
        If lvwFamilies.SelectedItems.Count = 1 Then
            ' Tag holds the IndividualID set in ListFamilies, so the main form opens that person,
            ' not the family.
            frmMain.lngProband = CLng(lvwFamilies.SelectedItems.Item(0).Tag)
            frmMain.GetProband(frmMain.lngProband, True)
            ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
            Me.Close()
            Me.Dispose()
        End If
    End Sub

    Private Sub lvwIndividuals_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwIndividuals.DoubleClick
        If lvwIndividuals.SelectedItems.Count = 1 Then
            frmMain.lngProband = CLng(lvwIndividuals.SelectedItems.Item(0).Tag)
            frmMain.GetProband(frmMain.lngProband, True)
            ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
            Me.Close()
            Me.Dispose()
        End If
    End Sub

    Private Sub lvwPlace_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwPlace.SelectedIndexChanged
        ' Moving the selection from one row to another raises this event once with nothing
        ' selected, which runs the clearing branch in between.
        If lvwPlace.SelectedItems.Count = 1 Then
            ' Tag keeps the name as selected, so SavePlace can still find the old rows after the
            ' text is edited. It is set before Text so TextChanged sees them equal and OK stays
            ' disabled.
            txtEditplace.Tag = lvwPlace.SelectedItems.Item(0).Text
            txtEditplace.Text = lvwPlace.SelectedItems.Item(0).Text

            Dim strConn As String = GetConnectionString(True)
            ListIndividuals(strConn, lvwIndividuals, lvwPlace.SelectedItems.Item(0).Text)
            ListFamilies(strConn, lvwFamilies, lvwPlace.SelectedItems.Item(0).Text)
        Else
            'Töm fält
            txtEditplace.Tag = ""
            txtEditplace.Text = ""
            'Töm listview
            lvwIndividuals.Items.Clear()
            lvwFamilies.Items.Clear()
        End If
    End Sub

    Private Sub txtEditplace_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEditplace.TextChanged
        CheckFields()
    End Sub

#Region "Methods"

    Private Sub CheckFields()
        ' OK needs a chosen place: Tag holds it, and is empty while none is chosen. Clearing the
        ' field also enables OK. Saving then sets the place to an empty string everywhere, and it
        ' drops out of the place list.
        btnOK.Enabled = Len(txtEditplace.Tag) > 0 AndAlso txtEditplace.Tag <> txtEditplace.Text
    End Sub

    ''' <summary>
    ''' List families.
    ''' </summary>
    ''' <param name="strConn">Connection string for database (String).</param>
    ''' <param name="lvw">Reference to listview (Listview).</param>
    ''' <param name="strPlace">Place to search for in marriages (String).</param>
    ''' <remarks></remarks>
    Private Sub ListFamilies(ByVal strConn As String, ByVal lvw As ListView, ByVal strPlace As String)
        ' Joins each family member to the family's marriages. GROUP BY collapses repeats, so a
        ' person with several marriages at the place appears once.
        Dim cn As OleDbConnection
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim lvi As ListViewItem
        Dim strName As String

        'Töm listview
        lvw.Items.Clear()

        ' With an empty connection string the list is only cleared.
        If Len(strConn) > 0 Then

            cn = New OleDbConnection
            With cn
                .ConnectionString = strConn
                Try
                    'Öppna anslutning
                    .Open()

                    If .State = ConnectionState.Open Then
                        'Skapa commandobjektet
                        cmd = New OleDbCommand
                        ' The place is embedded as a literal with apostrophes doubled, so names
                        ' containing them still match.
                        cmd.Connection = cn

                        'Ange SQL-sats
                        cmd.CommandText = "SELECT i.IndividualID, i.FirstName, i.LastName, m.MarriagePlace FROM [Families] f, [Individuals] i, [Marriages] m WHERE f.IndividualID = i.IndividualID AND " & _
                            "f.FamilyID = m.FamilyID AND m.MarriagePlace = '" & strPlace.Replace("'", "''") & "' " & _
                            "GROUP BY i.IndividualID, i.FirstName, i.LastName, m.MarriagePlace " & _
                            "ORDER BY i.LastName, i.FirstName"

                        'Skapa reader
                        reader = cmd.ExecuteReader

                        'Om connection inte är stängd
                        If reader.IsClosed = False Then
                            'Kontrollera om det finns rader
                            If reader.HasRows Then

                                'Fyll lvw med data
                                Do While reader.Read()
                                    'Slå ihop förnamn och efternamn ifall förnamn är ifyllt
                                    strName = ""
                                    ' Anna and Berg give Anna Berg, only Anna gives Anna, only
                                    ' Berg gives Berg, and neither gives an empty text. The space
                                    ' goes in only when both parts exist.
                                    If Not IsDBNull(reader.Item("FirstName")) Then
                                        strName = reader.Item("FirstName")
                                        If Not IsDBNull(reader.Item("LastName")) Then
                                            strName = strName & " "
                                        End If
                                    End If
                                    If Not IsDBNull(reader.Item("LastName")) Then
                                        strName = strName & reader.Item("LastName")
                                    End If
                                    'Lägg till i listview
                                    lvi = lvw.Items.Add(strName)
                                    ' The double-click handler reads this back with CLng to open
                                    ' the person.
                                    lvi.Tag = reader.Item(0).ToString

                                    'Vigselplats
                                    If Not IsDBNull(reader.Item("MarriagePlace")) Then
                                        lvi.SubItems.Add(reader.Item("MarriagePlace").ToString)
                                    Else
                                        lvi.SubItems.Add("")
                                    End If
                                Loop
                            End If
                        End If
                        'Släpp command
                        cmd.Dispose()
                        'Stäng anslutning
                        .Close()
                    End If
                Catch ex As Exception
                    ' Rows read before an error stay in the list.
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ListFamilies")
                End Try
            End With
            'Släpp connection
            cn.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' List individuals.
    ''' </summary>
    ''' <param name="strConn">Connection string for database (String).</param>
    ''' <param name="lvw">Reference to listview (Listview).</param>
    ''' <param name="strPlace">Place to search for in births and deaths (String).</param>
    ''' <remarks></remarks>
    Private Sub ListIndividuals(ByVal strConn As String, ByVal lvw As ListView, ByVal strPlace As String)
        ' One row per person even when birth and death place both match. The query sets no order.
        Dim cn As OleDbConnection
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim lvi As ListViewItem
        Dim strName As String

        'Töm listview
        lvw.Items.Clear()

        If Len(strConn) > 0 Then

            cn = New OleDbConnection
            With cn
                .ConnectionString = strConn
                Try
                    'Öppna anslutning
                    .Open()

                    If .State = ConnectionState.Open Then
                        'Skapa commandobjektet
                        cmd = New OleDbCommand
                        cmd.Connection = cn

                        'Ange SQL-sats
                        cmd.CommandText = "SELECT IndividualID, FirstName, LastName, BirthPlace, DeathPlace FROM [Individuals] WHERE BirthPlace = '" & strPlace.Replace("'", "''") & _
                            "' OR DeathPlace = '" & strPlace.Replace("'", "''") & "'"

                        'Skapa reader
                        reader = cmd.ExecuteReader

                        'Om connection inte är stängd
                        If reader.IsClosed = False Then
                            'Kontrollera om det finns rader
                            If reader.HasRows Then

                                'Fyll lvw med data
                                Do While reader.Read()
                                    'Slå ihop förnamn och efternamn ifall förnamn är ifyllt
                                    strName = ""
                                    If Not IsDBNull(reader.Item("FirstName")) Then
                                        strName = reader.Item("FirstName")
                                        If Not IsDBNull(reader.Item("LastName")) Then
                                            strName = strName & " "
                                        End If
                                    End If
                                    If Not IsDBNull(reader.Item("LastName")) Then
                                        strName = strName & reader.Item("LastName")
                                    End If
                                    'Lägg till i listview
                                    lvi = lvw.Items.Add(strName)
                                    lvi.Tag = reader.Item(0).ToString
                                    'Födelseplats
                                    If Not IsDBNull(reader.Item("BirthPlace")) Then
                                        lvi.SubItems.Add(reader.Item("BirthPlace").ToString)
                                    Else
                                        lvi.SubItems.Add("")
                                    End If
                                    If Not IsDBNull(reader.Item("DeathPlace")) Then
                                        lvi.SubItems.Add(reader.Item("DeathPlace").ToString)
                                    Else
                                        lvi.SubItems.Add("")
                                    End If
                                Loop
                            End If
                        End If
                        'Släpp command
                        cmd.Dispose()
                        'Stäng anslutning
                        .Close()
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ListIndividuals")
                End Try
            End With
            'Släpp connection
            cn.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' List places from database.
    ''' </summary>
    ''' <param name="strConn">Connection string</param>
    ''' <param name="lvw">Reference to listview</param>
    ''' <remarks></remarks>
    Private Sub ListPlaces(ByVal strConn As String, ByVal lvw As ListView)
        ' UNION merges the three columns into one set without duplicates. The WHERE test leaves
        ' out empty and null places.
        Dim cn As OleDbConnection
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader

        'Töm listview
        lvw.Items.Clear()

        ' Errors are shown. The list keeps the rows read so far, and the count below still runs,
        ' showing 0 when nothing was read.
        If Len(strConn) > 0 Then

            cn = New OleDbConnection
            With cn
                .ConnectionString = strConn
                Try
                    'Öppna anslutning
                    .Open()

                    If .State = ConnectionState.Open Then
                        'Skapa commandobjektet
                        cmd = New OleDbCommand
                        cmd.Connection = cn

                        'Ange SQL-sats
                        cmd.CommandText = "SELECT DISTINCT a.Place FROM (SELECT BirthPlace AS Place FROM [Individuals] UNION SELECT DeathPlace AS Place FROM [Individuals] UNION SELECT MarriagePlace AS Place FROM Marriages) a " & _
                            "WHERE a.Place <> ''"

                        'Skapa reader
                        reader = cmd.ExecuteReader

                        'Om connection inte är stängd
                        If reader.IsClosed = False Then
                            'Kontrollera om det finns rader
                            If reader.HasRows Then

                                'Fyll lvw med data
                                Do While reader.Read()
                                    If Not IsDBNull(reader.Item(0)) Then
                                        'Lägg till i listview
                                        lvw.Items.Add(reader.Item(0).ToString)
                                    End If
                                Loop
                            End If
                        End If
                        'Släpp command
                        cmd.Dispose()
                        'Stäng anslutning
                        .Close()
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ListPlaces")
                End Try
            End With
            'Släpp connection
            cn.Dispose()
        End If

        'Antal
        lblCount.Text = CStr(lvw.Items.Count) & " platser."
    End Sub

    ''' <summary>
    ''' Update place.
    ''' </summary>
    ''' <param name="strConn">Connection string for database(String).</param>
    ''' <param name="strOld">Old place (String).</param>
    ''' <param name="strNew">New place (String).</param>
    ''' <remarks></remarks>
    Private Sub SavePlace(ByVal strConn As String, ByVal strOld As String, ByVal strNew As String)
        ' Renames one place in birth, death and marriage places. If the new name already exists,
        ' the two become one entry in the place list.
        Dim cn As OleDbConnection
        Dim cmd As OleDbCommand

        If Len(strConn) > 0 Then

            cn = New OleDbConnection
            With cn
                .ConnectionString = strConn
                Try
                    'Öppna anslutning
                    .Open()

                    If .State = ConnectionState.Open Then
                        'Skapa commandobjektet
                        cmd = New OleDbCommand
                        ' Each UPDATE runs on its own, without a transaction. An error stops the
                        ' remaining ones and is shown, and the columns already renamed stay
                        ' changed.
                        cmd.Connection = cn
                        'Ny och gammal plats
                        cmd.Parameters.AddWithValue("@New", If(strNew, ""))
                        cmd.Parameters.AddWithValue("@Old", If(strOld, ""))

                        ' Ändra födelseplats
                        'Ange SQL-sats
                        cmd.CommandText = "UPDATE [Individuals] SET BirthPlace = ? WHERE BirthPlace = ?"
                        'Kör SQL-satsen
                        cmd.ExecuteNonQuery()

                        ' Ändra dödplats
                        'Ange SQL-sats
                        cmd.CommandText = "UPDATE [Individuals] SET DeathPlace = ? WHERE DeathPlace = ?"
                        'Kör SQL-satsen
                        cmd.ExecuteNonQuery()

                        'Ändra vigselplats
                        'Ange SQL-sats
                        cmd.CommandText = "UPDATE [Marriages] SET MarriagePlace = ? WHERE MarriagePlace = ?"
                        'Kör SQL-satsen
                        cmd.ExecuteNonQuery()

                        'Släpp command
                        cmd.Dispose()
                        'Stäng anslutning
                        .Close()
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SavePlace")
                End Try
            End With
            'Släpp connection
            cn.Dispose()
        End If
    End Sub

#End Region

End Class
