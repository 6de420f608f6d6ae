' A dialog that lists the proband's parents, spouses and children from an OleDb database and
' removes the user's chosen relation by rewriting the Families, Children, Lineage, Marriages and
' MarriageNotes tables. On load, ListParents, ListSpouses and ListChildren each open their own
' connection and add one ListView row per relative. Each row keeps the relative's IndividualID in
' Tag and the relation word in column 1, and RemoveRelation reads both later. The remove button
' first asks for confirmation, then RemoveRelation runs all its statements on one connection. The
' row is dropped only when that succeeds, and then the main window reloads the proband.
Imports System.Data.OleDb
Imports Genealogen.modDatabase
Imports Genealogen.modGeneral

Public Class frmDisconnect
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Me.Close()
        Dispose()
    End Sub

    Private Sub btnRemoveRelation_Click(sender As Object, e As EventArgs) Handles btnRemoveRelation.Click
        Dim Resultat As DialogResult

        ' SelectedItems(0) always exists here, because the button is enabled only while exactly
        ' one row is selected.
        Resultat = MsgBox("Är du säker på att du vill ta bort relationen mellan " & GetName(frmMain.strConn, frmMain.lngProband) & " och " & lvwRelatives.SelectedItems(0).Text & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Ta bort relation")

        If Resultat = MsgBoxResult.Yes Then
            ' The database change must run before the row is removed, because RemoveRelation
            ' counts the parent rows still in lvwRelatives, including the selected one.
            ' The row stays when the change failed.
            If RemoveRelation(frmMain.strConn, frmMain.lngProband, lvwRelatives.SelectedItems(0)) Then lvwRelatives.SelectedItems(0).Remove()

            ' Uppdatera huvudfönstrets uppgifter
            frmMain.GetProband(frmMain.lngProband, True)
        End If

    End Sub

    Private Sub frmDisconnect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strConnection As String

        Me.Text = "Ta bort släktskap"
        strConnection = frmMain.strConn

        ' The button stays disabled until lvwRelatives_SelectedIndexChanged sees a selection.
        btnRemoveRelation.Enabled = False

        lblProband.Text = "Välj person där relationen till " & GetName(strConnection, frmMain.lngProband) & " ska tas bort."
        With lvwRelatives
            ' Column 1 holds "Förälder", "Gemål" or "Barn", and RemoveRelation picks its branch
            ' from that exact text, so these words must match on both sides.
            .Columns.Add("Namn", 300)
            .Columns.Add("Relation")
            .FullRowSelect = True
            .MultiSelect = False
            .View = View.Details

            ' Lista ut de förstagradssläktingar till proband som finns
            ListParents(strConnection, frmMain.lngProband, lvwRelatives)
            ' The call order sets the row order: parents first, then spouses, then children.
            ListSpouses(strConnection, frmMain.lngProband, lvwRelatives)
            ListChildren(strConnection, frmMain.lngProband, lvwRelatives)
        End With

    End Sub

    ''' <summary>
    ''' Clamps the form to at least 400 by 300 and lays out the list and buttons to fit. The layout
    ''' is skipped while minimized, so the controls are not sized from a collapsed window.
    ''' </summary>
    Private Sub frmDisconnect_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize

        If Me.WindowState <> FormWindowState.Minimized Then
            ' Definiera minsta storlek för formuläret
            If Me.Width < 400 Then
                Me.Width = 400
            End If

            If Me.Height < 300 Then
                Me.Height = 300
            End If

            ' Example: a form 600 wide with a 100-wide button gives a 440-wide list, and the
            ' buttons then start at 470.
            lvwRelatives.Width = Me.Width - btnRemoveRelation.Width - 60
            lvwRelatives.Height = Me.Height - 80

            btnRemoveRelation.Left = lvwRelatives.Width + 30
            btnCancel.Left = btnRemoveRelation.Left
        End If
    End Sub

    Private Sub lvwRelatives_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwRelatives.SelectedIndexChanged
        ' MultiSelect is off, so the count is 0 or 1, and the button is enabled only when it is 1.
        btnRemoveRelation.Enabled = lvwRelatives.SelectedItems.Count = 1
    End Sub

    ''' <summary>
    ''' Returns the highest Families.SortOrder among the families of one individual, or 0 when the
    ''' connection is not open, no row comes back, or MAX yields NULL because the individual has no
    ''' families. It uses the caller's open connection and never closes it, since the caller owns
    ''' it. Example: an individual in families with SortOrder 1 and 2 returns 2, and RemoveRelation
    ''' then gives the new family 3.
    ''' </summary>
    Private Function GetMaxFamilySortOrder(conn As OleDbConnection, strRemainingParentID As String) As Integer
        Dim comm As OleDbCommand
        Dim rdr As OleDbDataReader

        GetMaxFamilySortOrder = 0

        If conn.State = ConnectionState.Open Then
            comm = New OleDbCommand()
            comm.Connection = conn
            ' The ID arrives as the Tag text of a ListView row and is spliced straight into the
            ' SQL.
            comm.CommandText = "SELECT MAX(SortOrder) FROM Families WHERE IndividualID = " & strRemainingParentID
            rdr = comm.ExecuteReader
            If Not rdr.IsClosed Then
                If rdr.HasRows Then
                    rdr.Read()
                    If Not IsDBNull(rdr(0)) Then
                        GetMaxFamilySortOrder = rdr(0)
                    End If
                End If
                rdr.Close()
            End If
            comm.Dispose()
        End If

    End Function

    ''' <summary>
    ''' Opens its own connection and returns the proband's SortOrder within family intFamily. It
    ''' returns 0 for an empty connection string, no matching row, a NULL value or an exception; an
    ''' exception is also shown in a message box. RemoveRelation calls it before deleting that
    ''' family, because the row is gone afterwards.
    ''' </summary>
    Private Function GetSingleParentFamilySortOrder(strConn As String, lngProband As Long, intFamily As Integer) As Integer
        Dim conn As OleDbConnection
        Dim comm As OleDbCommand
        Dim rdr As OleDbDataReader

        GetSingleParentFamilySortOrder = 0

        If Len(strConn) > 0 Then
            conn = New OleDbConnection()
            conn.ConnectionString = strConn

            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    comm = New OleDbCommand()
                    comm.Connection = conn
                    comm.CommandText = "SELECT SortOrder FROM Families WHERE IndividualID = " & lngProband & " AND FamilyID = " & intFamily

                    rdr = comm.ExecuteReader
                    If Not rdr.IsClosed Then
                        If rdr.HasRows Then
                            rdr.Read()
                            If Not IsDBNull(rdr(0)) Then
                                GetSingleParentFamilySortOrder = rdr(0)
                            End If
                        End If
                        rdr.Close()
                    End If
                    comm.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetSingleParentFamilySortOrder")
            End Try
            conn.Dispose()
        End If
    End Function

    ''' <summary>
    ''' Lists the children of every family the proband belongs to in Families by joining Individuals
    ''' with Children. It adds each child as a "Barn" row whose Tag is the child's IndividualID. An
    ''' empty connection string adds nothing, and a database error is shown in a message box while
    ''' the rows added so far stay.
    ''' </summary>
    Private Sub ListChildren(strConn As String, lngProband As Long, ByRef lvw As ListView)
        Dim conn As OleDbConnection
        Dim comm As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim strName As String     ' Tillfällig variabel
        Dim objItem As ListViewItem  ' Tillfällig variabel

        If Len(strConn) = 0 Then
            Exit Sub
        End If

        conn = New OleDbConnection()
        conn.ConnectionString = strConn

        Try
            conn.Open()

            If conn.State = ConnectionState.Open Then
                comm = New OleDbCommand
                comm.Connection = conn
                comm.CommandText = "SELECT * FROM Individuals p, Children b WHERE p.IndividualID = b.IndividualID AND b.FamilyID IN (SELECT FamilyID FROM Families WHERE IndividualID = " & lngProband & ")"

                rdr = comm.ExecuteReader
                If Not rdr.IsClosed Then
                    If rdr.HasRows Then
                        Do While rdr.Read()
                            ' The name is rebuilt from first and last name and then trimmed, so a
                            ' missing first name leaves no leading space. When both parts are
                            ' missing, the row text is empty.
                            strName = ""
                            If Not IsDBNull(rdr("FirstName")) Then
                                strName = rdr("FirstName").ToString()
                            End If
                            If Not IsDBNull(rdr("LastName")) Then
                                strName = strName & " " & rdr("LastName").ToString()
                            End If
                            objItem = lvw.Items.Add(strName.Trim())
                            ' Both joined tables have an IndividualID column, so the Individuals
                            ' one is read by its qualified name.
                            objItem.Tag = rdr("p.IndividualID")
                            objItem.SubItems.Add("Barn")
                        Loop
                    End If
                    rdr.Close()
                End If
                comm.Dispose()
                conn.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ListChildren")
        End Try
        conn.Dispose()
    End Sub

    ''' <summary>
    ''' Finds the family in which the proband is listed as a child and adds every Families member of
    ''' that family as a "Förälder" row. When the proband is nobody's child, the subquery matches
    ''' nothing and no parent rows appear.
    ''' </summary>
    Private Sub ListParents(strConn As String, lngProband As Long, ByRef lvw As ListView)
        Dim conn As OleDbConnection
        Dim comm As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim strName As String     ' Tillfällig variabel
        Dim objItem As ListViewItem  ' Tillfällig variabel

        If Len(strConn) = 0 Then
            Exit Sub
        End If

        conn = New OleDbConnection()
        conn.ConnectionString = strConn

        Try
            conn.Open()

            If conn.State = ConnectionState.Open Then
                comm = New OleDbCommand
                comm.Connection = conn
                comm.CommandText = "SELECT * FROM Individuals WHERE IndividualID IN(SELECT IndividualID FROM Families WHERE FamilyID = (SELECT FamilyID FROM Children WHERE IndividualID = " & lngProband & "))"

                rdr = comm.ExecuteReader
                If Not rdr.IsClosed Then
                    If rdr.HasRows Then
                        Do While rdr.Read()
                            strName = ""
                            If Not IsDBNull(rdr("FirstName")) Then
                                strName = rdr("FirstName")
                            End If
                            If Not IsDBNull(rdr("LastName")) Then
                                strName = strName & " " & rdr("LastName")
                            End If
                            objItem = lvw.Items.Add(strName.Trim())
                            objItem.Tag = rdr("IndividualID")
                            objItem.SubItems.Add("Förälder")
                        Loop

                    End If
                    rdr.Close()
                End If
                comm.Dispose()
                conn.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ListParents")
        End Try
        conn.Dispose()
    End Sub

    ''' <summary>
    ''' For each family the proband belongs to, lists the other members of that family as "Gemål"
    ''' rows. The condition on IndividualID keeps the proband from being listed as their own spouse.
    ''' </summary>
    Private Sub ListSpouses(strConn As String, lngProband As Long, ByRef lvw As ListView)
        Dim conn As OleDbConnection
        Dim comm As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim strName As String     ' Tillfällig variabel
        Dim objItem As ListViewItem  ' Tillfällig variabel

        If Len(strConn) = 0 Then
            Exit Sub
        End If

        conn = New OleDbConnection()
        conn.ConnectionString = strConn

        Try
            conn.Open()

            If conn.State = ConnectionState.Open Then
                comm = New OleDbCommand
                comm.Connection = conn
                comm.CommandText = "SELECT * FROM Families f, Individuals p WHERE f.IndividualID = p.IndividualID AND f.FamilyID IN (SELECT FamilyID FROM Families WHERE IndividualID = " & lngProband & " ORDER BY SortOrder) AND f.IndividualID <> " & lngProband
                rdr = comm.ExecuteReader
                If Not rdr.IsClosed Then
                    If rdr.HasRows Then
                        Do While rdr.Read()
                            strName = ""
                            If Not IsDBNull(rdr("FirstName")) Then
                                strName = rdr("FirstName")
                            End If
                            If Not IsDBNull(rdr("LastName")) Then
                                strName = strName & " " & rdr("LastName")
                            End If
                            objItem = lvw.Items.Add(strName.Trim())
                            objItem.Tag = rdr("p.IndividualID")
                            objItem.SubItems.Add("Gemål")
                        Loop

                    End If
                    rdr.Close()
                End If
                comm.Dispose()
                conn.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ListSpouses")
        End Try
        conn.Dispose()
    End Sub

    ''' <summary>
    ''' Returns True when every statement ran.
    ''' </summary>
    Private Function RemoveRelation(strConn As String, lngProband As Long, ByRef lvwItem As ListViewItem) As Boolean
        ' Set only in the "Förälder" branch. True means both parents are removed together, and the
        ' other parent's row is then also taken out of the list.
        Dim bolBothParents As Boolean

        Dim conn As OleDbConnection
        Dim comm As OleDbCommand

        ' An empty connection string returns the default False, so the caller keeps the row.
        If Len(strConn) = 0 Then
            Exit Function
        End If

        conn = New OleDbConnection()
        conn.ConnectionString = strConn

        Try
            conn.Open()

            If conn.State = ConnectionState.Open Then
                comm = New OleDbCommand
                comm.Connection = conn

                ' The branch is chosen by the relation word that the List procedures wrote into
                ' column 1. Any other text runs no statement but still returns True.
                Select Case lvwItem.SubItems(1).Text
                    Case "Förälder"
                        Dim lngParentID As Long

                        bolBothParents = False   ' Det kan ändra sig
                        ' Both parents can only be removed together when exactly two parent rows
                        ' are listed. With one parent, bolBothParents stays False.
                        If (From x As ListViewItem In lvwRelatives.Items Where x.SubItems(1).Text = "Förälder" Select x).Count = 2 Then
                            ' Only asked when exactly two parent rows are listed. A "No" answer
                            ' keeps the other parent attached to the proband.
                            If MsgBox("Vill du ta bort kopplingen till båda föräldrarna?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                bolBothParents = True   ' Jepp! Kopplingen till gemålen ändras då också
                            End If
                        End If

                        ' All of the proband's Children rows are deleted, whichever parent was
                        ' chosen, which detaches the proband from the parents' family.
                        comm.CommandText = "DELETE FROM Children WHERE IndividualID = " & lngProband.ToString
                        comm.ExecuteNonQuery()

                        ' Radera uppgifter om proband från Lineage
                        If IsLineage(conn, lngProband) AndAlso IsLineage(conn, lvwItem.Tag) Then
                            ' The chosen parent's Lineage row is deleted only when both the
                            ' proband and that parent are in Lineage, as tested just above.
                            comm.CommandText = "DELETE FROM Lineage WHERE IndividualID = " & lvwItem.Tag.ToString
                            comm.ExecuteNonQuery()
                        End If

                        ' Kept so the later queries can find the other parent as the "Förälder"
                        ' row whose Tag differs from this ID.
                        lngParentID = lvwItem.Tag

                        If bolBothParents Then
                            ' When both parents are removed, the other parent's Lineage row is
                            ' also deleted, without the IsLineage test used for the chosen parent.
                            comm.CommandText = "DELETE FROM Lineage WHERE IndividualID = " & (From x As ListViewItem In lvwRelatives.Items Where x.SubItems(1).Text = "Förälder" And x.Tag <> lngParentID Select x)(0).Tag.ToString
                            comm.ExecuteNonQuery()
                        End If

                        ' With two parents listed and only one removed, the proband is placed in a
                        ' new family with the remaining parent alone. The old family's Families
                        ' rows are not changed, so the two parents stay linked to each other.
                        If (From x As ListViewItem In lvwRelatives.Items Where x.SubItems(1).Text = "Förälder" Select x).Count = 2 And Not bolBothParents Then
                            ' Divorta föräldrar
                            Dim intFamilyNumber As Integer
                            Dim intSortOrder As Integer

                            ' The new FamilyID is taken from GetFreeFamiljenr before any row uses
                            ' it.
                            intFamilyNumber = GetFreeFamiljenr(strConn)
                            ' This check guards the (0) index on the same query below. Two parent
                            ' rows with the same Tag would give a count of 0 and skip the new
                            ' family.
                            If (From x As ListViewItem In lvwRelatives.Items Where x.SubItems(1).Text = "Förälder" And x.Tag <> lngParentID Select x).Count = 1 Then
                                ' Någon gemål finns kvar!
                                intSortOrder = GetMaxFamilySortOrder(conn, (From x As ListViewItem In lvwRelatives.Items Where x.SubItems(1).Text = "Förälder" And x.Tag <> lngParentID Select x)(0).Tag.ToString) + 1

                                ' Lägg bara till den person som finns kvar
                                comm.CommandText = "INSERT INTO Families (IndividualID, FamilyID, SortOrder) VALUES (" & (From x As ListViewItem In lvwRelatives.Items Where x.SubItems(1).Text = "Förälder" And x.Tag <> lngParentID Select x)(0).Tag.ToString & ", " & intFamilyNumber.ToString & ", " & intSortOrder.ToString & ")"
                                ' The new family is appended after the remaining parent's existing
                                ' ones. Example: existing SortOrders 1 and 2 give this row 3.
                                comm.ExecuteNonQuery()

                                ' Lägg till proband också
                                comm.CommandText = "INSERT INTO Children (IndividualID, FamilyID, SortOrder) VALUES (" & lngProband.ToString & ", " & intFamilyNumber.ToString & ", 1)"
                                ' The proband is the only child of the new family, so their child
                                ' SortOrder is 1.
                                comm.ExecuteNonQuery()
                            End If
                        End If

                        ' The click handler removes only the selected row, so the other parent's
                        ' row is taken out of the list here when both parents are removed.
                        If bolBothParents AndAlso (From x As ListViewItem In lvwRelatives.Items Where x.SubItems(1).Text = "Förälder" And x.Tag <> lngParentID Select x).Count = 1 Then
                            ' Kopplingen till både föräldrar har tagits bort. Om inte någon av dem
                            ' har någon annan anknytning, alltså vara gemålar till någon annan,
                            ' ska de tas bort. Hittills har kontrollen gjorts av antalet öppna
                            ' kopplingar för varje förälder. I detta fall används annars ett annat
                            ' sätt.
                            ' Det som kan hända är att om man tar bort båda föräldrarna och bara en
                            ' av föräldrarna har fler än en gemål. Då raderas endast en förälder.
                            ' Det kan naturligtvis vara fel. Det är nu inte möjligt att avgöra vilka
                            ' av kvinnorna som ska raderas. Man gör annars ett gissningsspel. Låt bli
                            ' att ta bort relation till alla föräldrar och skriv istället över uppgifterna.

                            Call (From x As ListViewItem In lvwRelatives.Items Where x.SubItems(1).Text = "Förälder" And x.Tag <> lngParentID Select x)(0).Remove()
                        End If
                    ' Removes the shared family of the proband and the chosen spouse, along with
                    ' its marriage data.
                    Case "Gemål"
                        Dim intFamilyNumber As Integer
                        Dim intFamilySortOrder As Integer
                        Dim intSpouseSortOrder As Integer

                        ' Both sort orders are read through strConn before any delete, because the
                        ' rows they come from are deleted next.
                        intFamilyNumber = GetFamilyNumber(strConn, lngProband, lvwItem.Tag)

                        intFamilySortOrder = GetFamilySortOrder(strConn, lngProband, lvwItem.Tag)
                        intSpouseSortOrder = GetFamilySortOrder(strConn, lvwItem.Tag, lngProband)

                        ' Deletes every Families row of that family, which covers both spouses.
                        comm.CommandText = "DELETE FROM Families WHERE FamilyID = " & intFamilyNumber
                        comm.ExecuteNonQuery()

                        ' Closes the gap in the proband's family order. Example: families at 1, 2
                        ' and 3 with 2 removed leave 1 and 2.
                        comm.CommandText = "UPDATE Families SET SortOrder = SortOrder - 1 WHERE IndividualID = " & lngProband.ToString & " AND SortOrder > " & intFamilySortOrder.ToString
                        comm.ExecuteNonQuery()

                        ' The same renumbering for the spouse, using the spouse's own position in
                        ' that family.
                        comm.CommandText = "UPDATE Families SET SortOrder = SortOrder - 1 WHERE IndividualID = " & lvwItem.Tag.ToString & " AND SortOrder > " & intSpouseSortOrder.ToString
                        comm.ExecuteNonQuery()

                        comm.CommandText = "DELETE FROM Marriages WHERE FamilyID = " & intFamilyNumber.ToString
                        comm.ExecuteNonQuery()

                        comm.CommandText = "DELETE FROM MarriageNotes WHERE FamilyID = " & intFamilyNumber.ToString
                        comm.ExecuteNonQuery()
                    ' Removes the chosen child from the family that lists them, renumbers the
                    ' siblings after them, and deletes the family when it held only this parent
                    ' and this child.
                    Case "Barn"
                        Dim intChildSortOrder As Integer
                        Dim intSingleParentChildren As Integer
                        Dim intChildren As Integer
                        Dim intFamily As Integer
                        Dim intSingleParentFamilySortOrder As Integer

                        ' The Tuple from GetChildFamily is read before the delete, because it
                        ' describes the child's Children row that the delete removes.
                        With GetChildFamily(strConn, CInt(lvwItem.Tag))
                            intFamily = .Item1
                            intChildSortOrder = .Item2
                            intSingleParentChildren = .Item3
                            intChildren = .Item4
                        End With

                        comm.CommandText = "DELETE FROM Children WHERE IndividualID = " & lvwItem.Tag.ToString
                        comm.ExecuteNonQuery()

                        ' Example: siblings at 1, 2 and 3 with child 2 removed leave 1 and 2.
                        comm.CommandText = "UPDATE Children SET SortOrder = SortOrder - 1 WHERE FamilyID = " & intFamily.ToString & " AND SortOrder > " & intChildSortOrder.ToString
                        comm.ExecuteNonQuery()

                        ' When both counts are 1, the family is left with no children and a single
                        ' parent, so the whole family is deleted.
                        If intSingleParentChildren = 1 And intChildren = 1 Then
                            ' Det är ensamstående förälder och barn
                            ' Hela familjen ska raderas
                            intSingleParentFamilySortOrder = GetSingleParentFamilySortOrder(strConn, lngProband, intFamily)

                            comm.CommandText = "DELETE FROM Families WHERE FamilyID = " & intFamily.ToString
                            comm.ExecuteNonQuery()

                            ' Shifts the proband's later families down by one to close the gap
                            ' left by the deleted family.
                            comm.CommandText = "UPDATE Families SET SortOrder = SortOrder - 1 WHERE IndividualID = " & lngProband.ToString & " AND SortOrder > " & intSingleParentFamilySortOrder.ToString
                            comm.ExecuteNonQuery()
                        End If
                End Select

                comm.Dispose()
                conn.Close()
                ' Reached only when the connection opened and no statement threw. An exception
                ' skips this and returns False, but any statement that ran before it is not
                ' undone.
                RemoveRelation = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "RemoveRelation")
        End Try

        ' Runs on every path after the connection object was created, including after an
        ' exception.
        conn.Dispose()
    End Function
End Class
