Imports System.Data.OleDb

''' <summary>
''' Shows the family structure of the person held in frmMain.lngProband as a detail list. Load
''' builds the seven columns and then calls ListFamily. ListFamily reads that person's families in
''' sort order. For each family it adds one spouse row, or a placeholder row, and then one row per
''' child. Rows from the database go through AddRow, so their cells match the column order. The form
''' only displays the stored sort values and writes nothing back.
''' </summary>
Public Class frmSortFamily

    Private Sub frmSortFamily_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Sortera"
        ' Columns exist only from here on; the subitems added for each row must follow this order
        ' to sit under the right heading.
        With lvwFamily
            .Font = My.Settings.Font
            .Columns.Add("Namn", 200)
            .Columns.Add("Födelsedatum", 100)
            .Columns.Add("Födelseplats", 150)
            .Columns.Add("Döddatum", 100)
            .Columns.Add("Dödplats", 150)
            .Columns.Add("Familjesortering", 120)
            .Columns.Add("Barnsortering", 120)
            .FullRowSelect = True
            .View = View.Details
        End With
        ListFamily(frmMain.lngProband)
    End Sub

    ''' <summary>
    ''' Lists the person's families in Families.SortOrder: the spouse, then that family's children
    ''' in Children.SortOrder. A family without a spouse shows UnknownParent, as the main window
    ''' does.
    ''' </summary>
    Private Sub ListFamily(lngPersonnr As Long)
        ' Clearing first means another call replaces the list instead of appending to it.
        lvwFamily.Items.Clear()
        Try
            Dim conn As OleDbConnection = GetConnection()
            ' If GetConnection returns a connection that is not open, the list stays empty, no
            ' message is shown, and the connection is still disposed below.
            If conn.State = ConnectionState.Open Then
                Dim cmd As New OleDbCommand("SELECT FamilyID, SortOrder FROM Families WHERE IndividualID = ? ORDER BY SortOrder", conn)
                cmd.Parameters.AddWithValue("@IndividualID", lngPersonnr)
                ' This reader stays open while the nested commands run on the same connection, and
                ' each inner reader is closed before the next one is opened.
                Dim rdr As OleDbDataReader = cmd.ExecuteReader
                Do While rdr.Read
                    Dim strFamilySort As String = rdr("SortOrder").ToString

                    ' Joins on FamilyID and excludes the person, so the remaining member is the
                    ' spouse; only the first match is read.
                    Dim cmdRow As New OleDbCommand("SELECT p.FirstName, p.LastName, p.BirthDate, p.BirthPlace, p.DeathDate, p.DeathPlace FROM Individuals p, Families f WHERE p.IndividualID = f.IndividualID AND f.FamilyID = ? AND f.IndividualID <> ?", conn)
                    cmdRow.Parameters.AddWithValue("@FamilyID", rdr("FamilyID"))
                    cmdRow.Parameters.AddWithValue("@IndividualID", lngPersonnr)
                    Dim rdrRow As OleDbDataReader = cmdRow.ExecuteReader
                    If rdrRow.Read Then
                        AddRow(rdrRow, strFamilySort, "")
                    Else
                        ' The seven values match the seven columns, with an empty child-sort cell
                        ' as on spouse rows.
                        lvwFamily.Items.Add(New ListViewItem({My.Settings.UnknownParent, "", "", "", "", strFamilySort, ""}))
                    End If
                    rdrRow.Close()
                    cmdRow.Dispose()

                    ' A family with no children adds no rows here.
                    cmdRow = New OleDbCommand("SELECT p.FirstName, p.LastName, p.BirthDate, p.BirthPlace, p.DeathDate, p.DeathPlace, b.SortOrder FROM Individuals p, Children b WHERE p.IndividualID = b.IndividualID AND b.FamilyID = ? ORDER BY b.SortOrder", conn)
                    cmdRow.Parameters.AddWithValue("@FamilyID", rdr("FamilyID"))
                    rdrRow = cmdRow.ExecuteReader
                    Do While rdrRow.Read
                        AddRow(rdrRow, strFamilySort, rdrRow("SortOrder").ToString)
                    Loop
                    rdrRow.Close()
                    cmdRow.Dispose()
                Loop
                rdr.Close()
                cmd.Dispose()
                conn.Close()
            End If
            conn.Dispose()
        Catch ex As Exception
            ' Rows added before the error stay in the list.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ListFamily")
        End Try
    End Sub

    ''' <summary>
    ''' Adds one row, its subitems in the order of the columns set up in Load.
    ''' </summary>
    Private Sub AddRow(rdr As OleDbDataReader, strFamilySort As String, strChildSort As String)
        ' Trim drops the joining space when a part is empty, so "Anna" with an empty last name
        ' gives "Anna".
        Dim lvi As New ListViewItem(Trim(rdr("FirstName").ToString & " " & rdr("LastName").ToString))
        lvi.SubItems.Add(rdr("BirthDate").ToString.ToLower)
        lvi.SubItems.Add(rdr("BirthPlace").ToString)
        lvi.SubItems.Add(rdr("DeathDate").ToString.ToLower)
        lvi.SubItems.Add(rdr("DeathPlace").ToString)
        ' Each row carries its family's sort value, so children can be told apart by family.
        lvi.SubItems.Add(strFamilySort)
        lvi.SubItems.Add(strChildSort)
        lvwFamily.Items.Add(lvi)
    End Sub

End Class
