' Lists people who are linked to no family, either as a child or as a family member, and lets the
' user pick one to open in the main form. A click on Search runs one OleDb query with the main
' form's connection string and fills the list view with first and last names. Each row keeps the
' person's IndividualID in its Tag. A double-click hands that ID to frmMain as the proband and
' closes this form, so the columns set up in Load must exist before the search fills rows.
Imports System.Data.OleDb

Public Class frmSearchPersonsWithoutConnections

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dispose()
        Close()
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        '/// Search persons without connections
        btnSearch.Enabled = False
        Cursor = Cursors.WaitCursor
        ' Lets the disabled button and wait cursor repaint before the query blocks the UI thread.
        Application.DoEvents()

        SearchPersonsWithoutConnections(frmMain.strConn, lvwPersonsWithoutConnections)

        Cursor = Cursors.Default
        btnSearch.Enabled = True
    End Sub

    Private Sub frmSearchPersonsWithoutConnections_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = "Sök personer utan kopplingar"
        With lvwPersonsWithoutConnections
            .Columns.Add("Förnamn")
            .Columns.Add("Efternamn")
            .MultiSelect = False
            .FullRowSelect = True
            .View = View.Details
        End With
    End Sub

    Private Sub lvwPersonsWithoutConnections_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwPersonsWithoutConnections.DoubleClick
        If lvwPersonsWithoutConnections.SelectedItems.Count = 1 Then
            ' Tag holds the ID as a string, so CType turns it back into a Long, for example "42"
            ' into 42.
            frmMain.lngProband = CType(lvwPersonsWithoutConnections.SelectedItems(0).Tag, Long)
            frmMain.GetProband(frmMain.lngProband, True)
            Dispose()
            Close()
        End If
    End Sub

    Private Sub SearchPersonsWithoutConnections(ByVal strConn As String,
                        ByVal lvw As ListView)
        '/// Search persons without connections
        '/// ------------------------------------------------------------------------
        '/// Parameter:  strConn     Connectionstring to Pedigree-Database
        '/// ------------------------------------------------------------------------
        Dim cn As OleDbConnection
        Dim cmd As OleDbCommand
        Dim dtr As OleDbDataReader

        ' The old results are cleared first, so an empty connection string leaves an empty list
        ' and a count of 0.
        lvw.Items.Clear()

        If Not String.IsNullOrEmpty(strConn) Then
            cn = New OleDbConnection
            cn.ConnectionString = strConn
            Try
                cn.Open()
                If cn.State = ConnectionState.Open Then
                    cmd = New OleDbCommand
                    cmd.Connection = cn
                    ' A person is kept only when no Children row and no Families row has the same
                    ' IndividualID.
                    cmd.CommandText = "SELECT * FROM [Individuals] " & _
                        "i WHERE NOT EXISTS (SELECT * FROM " & _
                        "Children WHERE IndividualID = " & _
                        "i.IndividualID) AND NOT EXISTS " & _
                        "(SELECT * FROM Families WHERE " & _
                        "IndividualID = i.IndividualID)"
                    dtr = cmd.ExecuteReader
                    If Not dtr.IsClosed Then
                        If dtr.HasRows Then
                            Do While dtr.Read
                                Dim lviItem As New ListViewItem
                                'Namen
                                If Not IsDBNull(dtr("FirstName")) Then
                                    ' Items.Add returns the new row, which replaces the item
                                    ' created above.
                                    lviItem = lvw.Items.Add(dtr("FirstName").ToString)
                                Else
                                    ' A row is added even for a null first name, so the last name
                                    ' still lands in the second column.
                                    lviItem = lvw.Items.Add("")
                                End If
                                lviItem.Tag = dtr("IndividualID").ToString
                                If Not IsDBNull(dtr("LastName")) Then
                                    lviItem.SubItems.Add(dtr("LastName").ToString)
                                Else
                                    lviItem.SubItems.Add("")
                                End If
                            Loop
                        End If
                        dtr.Close()
                    End If

                    cmd.Dispose()
                    cn.Close()
                End If
            Catch ex As Exception
                ' Any failure, including a failed Open, only shows a message, and the count below
                ' is still updated.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SearchPersonsWithoutConnections")
            End Try
            cn.Dispose()
        End If

        lblCount.Text = "Träffar: " & lvw.Items.Count.ToString
    End Sub

End Class
