' Lets the user browse, rename, merge and delete sources kept in an OLE DB database reached
' through frmMain.strConn. Selecting a source in lvwSources fills the title box and two lists, one
' of the individuals and one of the marriages that cite that source, and those list counts then
' decide whether Delete is enabled. Saving either renames the selected source or, when the typed
' title already belongs to another source, moves every reference onto that source and deletes the
' selected row, after which the list is reloaded. Each data routine opens its own connection and
' shows any exception in a message box instead of rethrowing it.
Imports System.Data.OleDb

Public Class frmSources

    ''' <summary>
    ''' SelectedItems(0) assumes exactly one selected source, which is the only case in which
    ''' lvwSources_SelectedIndexChanged enables this button. That handler also requires the source
    ''' to have no listed individuals or marriages.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        'Är du säker?
        Select Case MsgBox("Är du säker på att du vill radera källa " & lvwSources.SelectedItems(0).Text & "?", _
                           MsgBoxStyle.Question Or MsgBoxStyle.YesNo, _
                           "Radera källa")
            Case MsgBoxResult.Yes
                ' A failed delete is shown there, and the source stays listed.
                If Not DeleteSource(frmMain.strConn, lvwSources.SelectedItems(0).Tag) Then Exit Sub
                ' Removing the item drops the selection, so the title box and both lists are reset
                ' here to match.
                lvwSources.Items.Remove(lvwSources.SelectedItems(0))
                txtSource.Text = ""
                lvwIndividuals.Items.Clear()
                lvwMarriages.Items.Clear()
            Case Else
        End Select

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' The Tag holds the source's ID as text, read from the ID column by ListSources.
        SaveSource(frmMain.strConn, lvwSources.SelectedItems(0).Tag, txtSource.Text)
        ' The reload shows the new title, or shows the merged-away source gone, and leaves nothing
        ' selected.
        ListSources(frmMain.strConn, lvwSources)
        ' The reload drops the selection, but Mono raises no SelectedIndexChanged for it.
        lvwSources_SelectedIndexChanged(lvwSources, EventArgs.Empty)
    End Sub

    Private Sub frmSources_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' The columns are set up before ListSources runs, so the filled rows land in Details view with
    ''' a header.
    ''' </summary>
    Private Sub frmSources_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Redigera källor"
        With lvwSources
            .Columns.Add("Källa", 300)
            .FullRowSelect = True
            .MultiSelect = False
            .View = View.Details
        End With
        With lvwIndividuals
            .Columns.Add("Förnamn")
            .Columns.Add("Efternamn")
            .Columns.Add("Födelsedatum")
            .Columns.Add("Födelseplats")
            .FullRowSelect = True
            .View = View.Details
        End With
        With lvwMarriages
            .Columns.Add("Vigseldatum", 120)
            .Columns.Add("Vigselplats", 180)
            .FullRowSelect = True
            .View = View.Details
        End With

        ListSources(frmMain.strConn, lvwSources)

    End Sub

    ''' <summary>
    ''' A minimized form reports a tiny size, so laying out then would squash the controls and the
    ''' clamp below would fight the minimize.
    ''' </summary>
    Private Sub frmSources_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If

        With Me
            ' Setting Height or Width inside Resize raises Resize again; the second pass finds the
            ' clamped size and lays out normally.
            If .Height < 300 Then
                .Height = 300
            End If
            If .Width < 600 Then
                .Width = 600
            End If
        End With

        With lvwSources
            ' The sources list takes half the width and height left after margins; at the minimum
            ' 600 by 300 it is (600-48)/2 = 276 wide and (300-98)/2 = 101 high. CInt rounds halves
            ' to even, so a width of 601 gives 553/2 = 276.5, which becomes 276.
            .Width = CInt((Me.Width - 48) / 2)
            .Height = CInt((Me.Height - 98) / 2)
        End With

        With gbSource
            ' The group box sits 18 pixels right of the list and copies its size, giving 294 at
            ' the minimum width; txtSource then gets 264.
            .Left = lvwSources.Width + 18
            .Width = lvwSources.Width
            .Height = lvwSources.Height
        End With

        txtSource.Width = gbSource.Width - 12

        With lvwIndividuals
            .Width = lvwSources.Width
            ' The lower row starts 50 pixels below the list's height, 151 at the minimum size,
            ' leaving room for the labels placed just after.
            .Top = lvwSources.Height + 50
            .Height = lvwSources.Height
        End With

        lblIndividuals.Top = lvwSources.Top + lvwSources.Height + 6

        With lvwMarriages
            .Left = gbSource.Left
            .Width = gbSource.Width
            .Top = lvwIndividuals.Top
            .Height = lvwSources.Height
        End With

        lblMarriages.Top = lblIndividuals.Top
        lblMarriages.Left = lvwMarriages.Left


    End Sub

    ''' <summary>
    ''' With one source selected, its title and citing rows are loaded; any other count, including
    ''' zero after a reload, clears all three.
    ''' </summary>
    Private Sub lvwSources_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwSources.SelectedIndexChanged
        If lvwSources.SelectedItems.Count = 1 Then
            txtSource.Text = lvwSources.SelectedItems(0).Text
            ListIndividuals(frmMain.strConn, lvwSources.SelectedItems(0).Tag, lvwIndividuals)
            ListMarriages(frmMain.strConn, lvwSources.SelectedItems(0).Tag, lvwMarriages)
        Else
            txtSource.Text = ""
            lvwIndividuals.Items.Clear()
            lvwMarriages.Items.Clear()
        End If

        ' Right after a selection the box holds the item's own text, so Save starts disabled until
        ' the title is edited to something non-empty and different.
        btnSave.Enabled = ((lvwSources.SelectedItems.Count = 1) AndAlso
                           (Len(txtSource.Text) > 0) AndAlso
                           (txtSource.Text <> lvwSources.SelectedItems(0).Text))

        ' A source stays undeletable while any individual or marriage listed below cites it.
        btnDelete.Enabled = ((lvwSources.SelectedItems.Count = 1) And
                             (lvwIndividuals.Items.Count = 0) And
                             (lvwMarriages.Items.Count = 0))

    End Sub

    ''' <summary>
    ''' AndAlso matters here: SelectedItems(0) is read only after the count check passes, so typing
    ''' with nothing selected does not throw.
    ''' </summary>
    Private Sub txtSource_TextChanged(sender As Object, e As EventArgs) Handles txtSource.TextChanged
        btnSave.Enabled = ((lvwSources.SelectedItems.Count = 1) AndAlso
                           (Len(txtSource.Text) > 0) AndAlso
                           (txtSource.Text <> lvwSources.SelectedItems(0).Text))
    End Sub

    ''' <summary>
    ''' Returns True only after the DELETE has run. An empty connection string, a connection that
    ''' did not open, or any exception leaves the default False, which btnDelete_Click uses to keep
    ''' the item listed.
    ''' </summary>
    Private Function DeleteSource(strConn As String, strSourceID As String) As Boolean
        If Len(strConn) > 0 Then
            Dim conn As OleDbConnection = New OleDbConnection()
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim cmd As OleDbCommand = New OleDbCommand
                    cmd.Connection = conn
                    cmd.CommandText = "DELETE FROM Sources WHERE ID = ?"
                    ' CLng throws on a Tag that is not numeric; that exception is caught below and
                    ' shown like a database error.
                    cmd.Parameters.AddWithValue("@ID", CLng(strSourceID))
                    cmd.ExecuteNonQuery()
                    DeleteSource = True
                    cmd.Dispose()
                    conn.Close()
                End If
            Catch exErr As Exception
                MsgBox(exErr.Message, MsgBoxStyle.Exclamation, "DeleteSource")
            End Try
            ' Runs on every path past the connection-string check, so the connection is released
            ' even when the Try failed.
            conn.Dispose()
        End If

    End Function

    ''' <summary>
    ''' Fills lvw with individuals whose birth source or death source is the given ID, sorted by
    ''' first name. Each row's Tag holds the IndividualID, and its columns hold the last name, birth
    ''' date and birth place.
    ''' </summary>
    Private Sub ListIndividuals(strConn As String, strSourceID As String, ByRef lvw As ListView)
        lvw.Items.Clear()

        If Len(strConn) > 0 Then
            Dim conn As OleDbConnection = New OleDbConnection()
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim cmd As OleDbCommand = New OleDbCommand
                    cmd.Connection = conn
                    cmd.CommandText = "SELECT IndividualID, FirstName, LastName, BirthDate, BirthPlace FROM Individuals " & _
                                      "WHERE BirthSource = ? OR DeathSource = ? " & _
                                      "ORDER BY [FirstName]"
                    ' OleDb binds ? placeholders by position, so the same ID is added twice, once
                    ' for each ? in the WHERE clause.
                    cmd.Parameters.AddWithValue("@BirthSource", CLng(strSourceID))
                    cmd.Parameters.AddWithValue("@DeathSource", CLng(strSourceID))
                    Dim rdr As OleDbDataReader = cmd.ExecuteReader
                    If Not rdr.IsClosed Then
                        If rdr.HasRows Then
                            While rdr.Read
                                Dim lvwItm As ListViewItem = New ListViewItem
                                lvwItm.Tag = rdr.Item(0).ToString
                                ' NULL columns become empty strings, so every row has the same
                                ' number of subitems and the columns stay aligned.
                                If Not IsDBNull(rdr.Item(1)) Then
                                    lvwItm.Text = rdr.Item(1).ToString
                                Else
                                    lvwItm.Text = ""
                                End If
                                If Not IsDBNull(rdr.Item(2)) Then
                                    lvwItm.SubItems.Add(rdr.Item(2).ToString)
                                Else
                                    lvwItm.SubItems.Add("")
                                End If
                                If Not IsDBNull(rdr.Item(3)) Then
                                    lvwItm.SubItems.Add(rdr.Item(3).ToString)
                                Else
                                    lvwItm.SubItems.Add("")
                                End If
                                If Not IsDBNull(rdr.Item(4)) Then
                                    lvwItm.SubItems.Add(rdr.Item(4).ToString)
                                Else
                                    lvwItm.SubItems.Add("")
                                End If
                                lvw.Items.Add(lvwItm)
                            End While
                        End If
                        rdr.Close()
                    End If
                    cmd.Dispose()
                    conn.Close()
                End If
            Catch exErr As Exception
                MsgBox(exErr.Message, MsgBoxStyle.Exclamation, "ListIndividuals")
            End Try
            conn.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Lists marriages whose MarriageSource is the given ID, showing date and place, with the
    ''' FamilyID kept in each row's Tag.
    ''' </summary>
    Private Sub ListMarriages(strConn As String, strSourceID As String, ByRef lvw As ListView)
        lvw.Items.Clear()

        If Len(strConn) > 0 Then
            Dim conn As OleDbConnection = New OleDbConnection()
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim cmd As OleDbCommand = New OleDbCommand
                    cmd.Connection = conn
                    cmd.CommandText = "SELECT FamilyID, MarriageDate, MarriagePlace FROM [Marriages] " & _
                                      "WHERE MarriageSource = ?"
                    cmd.Parameters.AddWithValue("@MarriageSource", CLng(strSourceID))
                    Dim rdr As OleDbDataReader = cmd.ExecuteReader
                    If Not rdr.IsClosed Then
                        If rdr.HasRows Then
                            While rdr.Read
                                Dim lvwItm As ListViewItem = New ListViewItem
                                lvwItm.Tag = rdr.Item(0).ToString
                                If Not IsDBNull(rdr.Item(1)) Then
                                    lvwItm.Text = rdr.Item(1).ToString
                                Else
                                    lvwItm.Text = ""
                                End If
                                If Not IsDBNull(rdr.Item(2)) Then
                                    lvwItm.SubItems.Add(rdr.Item(2).ToString)
                                Else
                                    lvwItm.SubItems.Add("")
                                End If
                                lvw.Items.Add(lvwItm)
                            End While
                        End If
                        rdr.Close()
                    End If
                    cmd.Dispose()
                    conn.Close()
                End If
            Catch exErr As Exception
                MsgBox(exErr.Message, MsgBoxStyle.Exclamation, "ListMarriages")
            End Try
            conn.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Reloads every source ordered by title, with each ID as text in the Tag. The caller's
    ''' selection is lost, which btnSave_Click handles.
    ''' </summary>
    Private Sub ListSources(strConn As String, ByRef lvw As ListView)
        lvwSources.Items.Clear()

        If Len(strConn) > 0 Then
            Dim conn As OleDbConnection = New OleDbConnection()
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim cmd As OleDbCommand = New OleDbCommand
                    cmd.Connection = conn
                    cmd.CommandText = "SELECT ID, [Title] FROM Sources ORDER BY [Title]"
                    Dim rdr As OleDbDataReader = cmd.ExecuteReader
                    If Not rdr.IsClosed Then
                        If rdr.HasRows Then
                            While rdr.Read
                                Dim lvwItm As ListViewItem = New ListViewItem
                                lvwItm.Tag = rdr.Item(0).ToString
                                If Not IsDBNull(rdr.Item(1)) Then
                                    lvwItm.Text = rdr.Item(1).ToString
                                Else
                                    lvwItm.Text = ""
                                End If
                                lvw.Items.Add(lvwItm)
                            End While
                        End If
                        rdr.Close()
                    End If
                    cmd.Dispose()
                    conn.Close()
                End If
            Catch exErr As Exception
                MsgBox(exErr.Message, MsgBoxStyle.Exclamation, "ListSources")
            End Try
            conn.Dispose()
        End If

    End Sub
    ''' <summary>
    ''' Applies the edited title to the source with ID strID. A title that no other source has
    ''' renames it in place; otherwise the source is merged into the other one as described below.
    ''' </summary>
    Private Sub SaveSource(strConn As String, strID As String, strSourceTitle As String)
        If Len(strConn) > 0 Then
            Dim conn As OleDbConnection = New OleDbConnection()
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim cmd As OleDbCommand = New OleDbCommand
                    cmd.Connection = conn
                    ' A title already used by another source turns the save into a merge instead
                    ' of a rename. Titles match regardless of case, so a title that only changes
                    ' the case of the source's own title is a rename.
                    If SourceExist(conn, strSourceTitle) AndAlso GetSourceID(conn, strSourceTitle) <> strID Then

                        'Radera nuvalande källa och skriv över ID:n
                        Dim intSourceID As Integer = GetSourceID(conn, strSourceTitle)
                        ' The same two parameters, new ID then old ID, serve all three UPDATEs
                        ' because each has its SET ? before its WHERE ?, and OleDb binds by
                        ' position.
                        cmd.Parameters.AddWithValue("@NewID", intSourceID)
                        ' References to the selected source are moved to the source found under the
                        ' typed title, then the selected source row is deleted.
                        cmd.Parameters.AddWithValue("@OldID", CLng(strID))

                        cmd.CommandText = "UPDATE Individuals SET BirthSource = ? WHERE BirthSource = ?"
                        cmd.ExecuteNonQuery()

                        cmd.CommandText = "UPDATE Individuals SET DeathSource = ? WHERE DeathSource = ?"
                        cmd.ExecuteNonQuery()

                        cmd.CommandText = "UPDATE Marriages SET MarriageSource = ? WHERE MarriageSource = ?"
                        cmd.ExecuteNonQuery()

                        ' The DELETE has a single placeholder, so the pair is replaced by the old
                        ' ID alone; leaving both would bind the new ID and delete the surviving
                        ' source.
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@OldID", CLng(strID))
                        cmd.CommandText = "DELETE FROM Sources WHERE ID = ?"
                        cmd.ExecuteNonQuery()

                    Else
                        ' The provider binds these named markers by position as well, so @Title
                        ' must be added before @ID.
                        cmd.CommandText = "UPDATE Sources SET [Title] = @Title WHERE ID = @ID"
                        ' The declared size is the title's own length, so the whole string is sent
                        ' without being cut off.
                        cmd.Parameters.Add("@Title", OleDbType.VarWChar, Len(strSourceTitle), "Title")
                        cmd.Parameters("@Title").Value = strSourceTitle
                        cmd.Parameters.AddWithValue("@ID", CLng(strID))
                        cmd.ExecuteNonQuery()
                    End If

                    cmd.Dispose()
                    conn.Close()
                End If
            Catch exErr As Exception
                MsgBox(exErr.Message, MsgBoxStyle.Exclamation, "SaveSource")
            End Try
            conn.Dispose()
        End If
    End Sub
End Class
