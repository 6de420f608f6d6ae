''' <summary>
''' Four searches on tabs: persons by any combination of criteria, the current person's relatives
''' (kept in the Cousins database beside the program), whether two persons are related and through
''' which common ancestors, and all soldiers. Double-clicking a row picks that person: for
''' frmMergeDuplicates as the duplicate, otherwise as the current person in the main window.
''' </summary>
Public Class frmSearch

    ''' <summary>
    ''' Sets up all four tabs and their list views, then shows whose relatives the Relatives tab
    ''' will search for; SetColumns clears the columns first, so repeated loads leave one set of
    ''' headers.
    ''' </summary>
    Private Sub frmSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = "Sök"
        With tabSearch
            ' The tab icons come from the main window's shared image list, so the four keys used
            ' here must exist there.
            .ImageList = frmMain.ils16
            .TabPages("tpPerson").ImageKey = "OnePerson"
            .TabPages("tpRelatives").ImageKey = "CommonAncestor"
            .TabPages("tpRelation").ImageKey = "TwoPersons"
            .TabPages("tpSoldier").ImageKey = "Soldier"
        End With
        ' The header order has to match the order in which SearchPersons adds the name and
        ' subitems to each row.
        SetColumns(lvwPersons, {"Förnamn", "Efternamn", "Född", "Födelseort", "Död", "Dödsort"})
        SetColumns(lvwRelatives, {"Släktskap", "Förnamn", "Efternamn", "Född", "Födelseort"})
        SetColumns(lvwRelation1, {"Förnamn", "Efternamn", "Född"})
        SetColumns(lvwRelation2, {"Förnamn", "Efternamn", "Född"})
        ' The wider columns leave room for the chains of names that GetLine builds for each common
        ' ancestor.
        SetColumns(lvwRelation, {"Gemensam ana", "Led från person 1", "Led från person 2"}, 220)
        SetColumns(lvwSoldiers, {"Förnamn", "Efternamn", "Född", "Regemente", "Kompani", "Rote", "Rotenummer", "Titel", "Antagning", "Avsked"})
        ' Without this image list, the "CommonAncestor" image key that SearchRelation gives each
        ' row would show no icon.
        lvwRelation.SmallImageList = frmMain.ils16
        ShowProband()
    End Sub

    Private Sub frmSearch_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The window stays open beside the main window, so the current person may have changed.
        ShowProband()
    End Sub

    Private Sub ShowProband()
        lblProband.Text = "Syskon, kusiner, sysslingar, bryllingar och pysslingar till " & GetName(frmMain.strConn, frmMain.lngProband)
    End Sub

    ''' <summary>
    ''' Each column gets the same width, 110 unless intWidth says otherwise. Every list allows only
    ''' one selected row, so the handlers below can read SelectedItems(0).
    ''' </summary>
    Private Sub SetColumns(ByVal lvw As ListView, ByVal arrColumns As String(), Optional ByVal intWidth As Integer = 110)
        With lvw
            ' Load runs again when the form is shown anew after a modal close.
            .Columns.Clear()
            For Each strColumn As String In arrColumns
                .Columns.Add(strColumn, intWidth)
            Next
            .FullRowSelect = True
            .MultiSelect = False
            .View = View.Details
        End With
    End Sub

    Private Sub btnSearchPerson_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearchPerson.Click
        Cursor = Cursors.WaitCursor
        ' The six text boxes go in the order of the Individuals columns that SearchPersons
        ' expects; an empty box drops that criterion.
        SearchPersons(frmMain.strConn, txtFirstName.Text, txtLastName.Text, txtBirthDate.Text, txtBirthPlace.Text, txtDeathDate.Text, txtDeathPlace.Text, lvwPersons)
        lblCountPerson.Text = "Träffar: " & lvwPersons.Items.Count.ToString
        Cursor = Cursors.Default
    End Sub

    Private Sub btnSearchRelatives_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearchRelatives.Click
        Cursor = Cursors.WaitCursor
        ' Refreshing the label first makes it name the same person whose relatives are listed
        ' below it.
        ShowProband()
        SearchRelatives(frmMain.strConn, frmMain.lngProband, lvwRelatives)
        lblCountRelatives.Text = "Träffar: " & lvwRelatives.Items.Count.ToString
        Cursor = Cursors.Default
    End Sub

    Private Sub btnSearch1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch1.Click
        ' Only the name boxes are offered here, so the four empty strings leave out the date and
        ' place criteria.
        SearchPersons(frmMain.strConn, txtFirstName1.Text, txtLastName1.Text, "", "", "", "", lvwRelation1)
    End Sub

    Private Sub btnSearch2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch2.Click
        SearchPersons(frmMain.strConn, txtFirstName2.Text, txtLastName2.Text, "", "", "", "", lvwRelation2)
    End Sub

    Private Sub btnSearchRelation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearchRelation.Click
        ' The result list is cleared before the check, so a click without two selections never
        ' leaves an older answer on screen.
        lvwRelation.Items.Clear()
        ' Each candidate list's Tag holds the IndividualID put there by SearchPersons. If the same
        ' person is picked in both lists, that person is their own common ancestor with 0 + 0
        ' generations, so the label says they are related.
        If lvwRelation1.SelectedItems.Count = 1 AndAlso lvwRelation2.SelectedItems.Count = 1 Then
            Cursor = Cursors.WaitCursor
            Dim lngPerson1 As Long = CLng(lvwRelation1.SelectedItems(0).Tag)
            Dim lngPerson2 As Long = CLng(lvwRelation2.SelectedItems(0).Tag)
            ' The names are read before the search so that the label can be built whichever way
            ' the search ends.
            Dim strNames As String = GetName(frmMain.strConn, lngPerson1) & " och " & GetName(frmMain.strConn, lngPerson2)
            If SearchRelation(frmMain.strConn, lngPerson1, lngPerson2, lvwRelation) Then
                lblRelation.Text = strNames & " är släkt genom:"
            Else
                lblRelation.Text = strNames & " är inte släkt."
            End If
            Cursor = Cursors.Default
        Else
            lblRelation.Text = "Välj en person i varje lista."
        End If
    End Sub

    Private Sub btnSearchSoldiers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearchSoldiers.Click
        Cursor = Cursors.WaitCursor
        SearchSoldiers(frmMain.strConn, lvwSoldiers)
        lblCountSoldiers.Text = "Träffar: " & lvwSoldiers.Items.Count.ToString
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Enter in any of the six criteria boxes runs the same search as the button, so the count
    ''' label is updated as well.
    ''' </summary>
    Private Sub txtPerson_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFirstName.KeyUp, txtLastName.KeyUp, txtBirthDate.KeyUp, txtBirthPlace.KeyUp, txtDeathDate.KeyUp, txtDeathPlace.KeyUp
        If e.KeyCode = Keys.Enter Then btnSearchPerson.PerformClick()
    End Sub

    Private Sub txtPerson1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFirstName1.KeyUp, txtLastName1.KeyUp
        If e.KeyCode = Keys.Enter Then btnSearch1.PerformClick()
    End Sub

    Private Sub txtPerson2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFirstName2.KeyUp, txtLastName2.KeyUp
        If e.KeyCode = Keys.Enter Then btnSearch2.PerformClick()
    End Sub

    ''' <summary>
    ''' All six lists share one handler because every row keeps an IndividualID in its Tag. In
    ''' lvwRelation that ID is the common ancestor's, so a double-click there picks the ancestor.
    ''' </summary>
    Private Sub lvw_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwPersons.DoubleClick, lvwRelatives.DoubleClick, lvwRelation1.DoubleClick, lvwRelation2.DoubleClick, lvwRelation.DoubleClick, lvwSoldiers.DoubleClick
        Dim lvw As ListView = CType(sender, ListView)
        ' A double-click on empty space leaves nothing selected and is ignored.
        If lvw.SelectedItems.Count = 1 Then
            PickPerson(CLng(lvw.SelectedItems(0).Tag))
        End If
    End Sub

    Private Sub PickPerson(ByVal lngPerson As Long)
        ' The owner decides what a pick means: the duplicate for the merge dialog, otherwise the
        ' new current person.
        If TypeOf Owner Is frmMergeDuplicates Then
            ' Shown modally from frmMergeDuplicates: the pick becomes Person 2 there.
            With CType(Owner, frmMergeDuplicates)
                .lngDuplicate = lngPerson
                .GetInfo(frmMain.strConn, lngPerson, 2)
            End With
            ' Closing right away ends the modal dialog, so the merge window goes on with Person 2
            ' filled in.
            Close()
        Else
            ' The form stays open in this case, so the label is refreshed to the new current
            ' person straight away.
            frmMain.GetProband(lngPerson, True)
            ShowProband()
        End If
    End Sub

    ''' <summary>
    ''' Fills lvw with the persons matching every criterion given; empty criteria are left out, so
    ''' with none at all every person is listed. Each value may be any part of the column's text.
    ''' </summary>
    Friend Sub SearchPersons(ByVal strConn As String, ByVal strFirstName As String, ByVal strLastName As String,
                             ByVal strBirthDate As String, ByVal strBirthPlace As String,
                             ByVal strDeathDate As String, ByVal strDeathPlace As String, ByVal lvw As ListView)
        ' Both arrays are walked by the same index, so column i is always tested against value i.
        Dim arrColumns As String() = {"FirstName", "LastName", "BirthDate", "BirthPlace", "DeathDate", "DeathPlace"}
        Dim arrValues As String() = {strFirstName, strLastName, strBirthDate, strBirthPlace, strDeathDate, strDeathPlace}

        ' Clearing comes before the connection check, so an empty connection string gives an empty
        ' list instead of old hits.
        lvw.Items.Clear()

        If Len(strConn) > 0 Then
            Dim cn As New OleDb.OleDbConnection(strConn)
            Try
                cn.Open()
                If cn.State = ConnectionState.Open Then
                    Dim cmd As New OleDb.OleDbCommand With {.Connection = cn}
                    ' "1 = 1" keeps the WHERE clause valid when every criterion is empty and lets
                    ' each criterion begin with AND.
                    Dim strSQLWhere As String = "1 = 1"
                    ' Parameters bind by position, in the order the criteria are added.
                    For i As Integer = 0 To arrColumns.Length - 1
                        ' Only the column names, taken from the fixed array, are joined into the
                        ' SQL; the typed values travel as parameters.
                        If Len(arrValues(i)) > 0 Then
                            strSQLWhere &= " AND [" & arrColumns(i) & "] LIKE ?"
                            ' Wrapping the value in % makes it match anywhere in the column, so
                            ' "an" finds both "Johan" and "Anna".
                            cmd.Parameters.AddWithValue("@" & arrColumns(i), "%" & arrValues(i) & "%")
                        End If
                    Next
                    ' The sort puts namesakes together, and their birth dates tell them apart.
                    cmd.CommandText = "SELECT IndividualID, FirstName, LastName, BirthDate, BirthPlace, DeathDate, DeathPlace FROM Individuals WHERE " & strSQLWhere & " ORDER BY LastName, FirstName, BirthDate"
                    Dim dtr As OleDb.OleDbDataReader = cmd.ExecuteReader
                    Do While dtr.Read
                        ' A null column gives "" through ToString.
                        Dim lviItem As ListViewItem = lvw.Items.Add(dtr("FirstName").ToString)
                        ' The ID goes in the Tag rather than a column, and the double-click and
                        ' relation handlers read it back with CLng.
                        lviItem.Tag = CLng(dtr("IndividualID"))
                        For Each strColumn As String In {"LastName", "BirthDate", "BirthPlace", "DeathDate", "DeathPlace"}
                            lviItem.SubItems.Add(dtr(strColumn).ToString)
                        Next
                    Loop
                    dtr.Close()
                    cmd.Dispose()
                    cn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SearchPersons")
            End Try
            ' Disposing outside the Try releases the connection whether or not the search failed.
            cn.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Finds the siblings, cousins, second, third and fourth cousins of lngProband: the
    ''' descendants of the ancestors 1 to 5 generations up, as many generations down, that were not
    ''' already found at a closer degree. They are written to the tables of the Cousins database
    ''' (made beside the program when missing), Generation holding the generation of the common
    ''' ancestors, and listed from there.
    ''' </summary>
    Friend Sub SearchRelatives(ByVal strConn As String, ByVal lngProband As Long, ByVal lvw As ListView)
        ' Index i holds degree i + 1 in both arrays: the table it is written to and the label it
        ' is listed with.
        Dim arrTables As String() = {"Siblings", "Cousins", "SecondCousins", "ThirdCousins", "FourthCousins"}
        Dim arrRelations As String() = {"Syskon", "Kusin", "Syssling", "Brylling", "Pyssling"}

        lvw.Items.Clear()

        If Len(strConn) > 0 Then
            ' The Cousins database must exist before cnCousins is built, which is why the
            ' connection string is asked for a second time below.
            If Len(GetConnectionStringCousins(True)) = 0 Then
                CreateDatabaseCousins(Application.StartupPath & "\Cousins.mdb", 5)
            End If
            Dim cn As New OleDb.OleDbConnection(strConn)
            Dim cnCousins As New OleDb.OleDbConnection(GetConnectionStringCousins(True))
            Try
                cn.Open()
                cnCousins.Open()
                If cn.State = ConnectionState.Open AndAlso cnCousins.State = ConnectionState.Open Then
                    Dim cmd As New OleDb.OleDbCommand With {.Connection = cn}
                    Dim cmdCousins As New OleDb.OleDbCommand With {.Connection = cnCousins}
                    Dim dtr As OleDb.OleDbDataReader
                    ' lstFound is seeded with the proband, so the proband never lists as their own
                    ' sibling. Each relative is written only at the first and closest degree where
                    ' they turn up.
                    Dim lstFound As New List(Of Long) From {lngProband}
                    ' The ancestors start as the proband alone, so the first pass up gives the
                    ' parents.
                    Dim lstAncestors As New List(Of Long) From {lngProband}

                    cmd.CommandText = "SELECT FirstName, LastName, BirthDate, BirthPlace FROM Individuals WHERE IndividualID = ?"
                    ' Pass g goes g generations up and g down. For example, pass 2 reaches the
                    ' grandparents and their grandchildren, which include the siblings and the
                    ' proband again, but lstFound lets only the cousins through.
                    For intGeneration As Integer = 1 To arrTables.Length
                        cmdCousins.Parameters.Clear()
                        ' Emptying the degree's table first keeps rows from an earlier proband out
                        ' of this result.
                        cmdCousins.CommandText = "DELETE FROM [" & arrTables(intGeneration - 1) & "]"
                        cmdCousins.ExecuteNonQuery()

                        ' One generation further up: the common ancestors for this degree.
                        Dim lstParents As New List(Of Long)
                        For Each lngPerson As Long In lstAncestors
                            Dim lngParent1, lngParent2 As Long
                            Dim intParentGeneration As Integer
                            ' Only the two parent IDs are used here. A value of 0 or less stands
                            ' for no parent and is skipped, and parents shared by two ancestors
                            ' are kept once.
                            GetParents(cn, lngPerson, intGeneration - 1, lngParent1, lngParent2, intParentGeneration)
                            For Each lngParent As Long In {lngParent1, lngParent2}
                                If lngParent > 0 AndAlso Not lstParents.Contains(lngParent) Then lstParents.Add(lngParent)
                            Next
                        Next
                        ' Only this generation is carried into the next pass, so each pass climbs
                        ' exactly one step further up.
                        lstAncestors = lstParents

                        ' And as many generations down again.
                        Dim lstDescendants As List(Of Long) = lstAncestors
                        ' Each step down replaces the list with the children of everyone in it, so
                        ' after intGeneration steps it holds that generation's descendants.
                        For i As Integer = 1 To intGeneration
                            lstDescendants = GetChildren(cn, lstDescendants)
                        Next

                        cmdCousins.CommandText = "INSERT INTO [" & arrTables(intGeneration - 1) & "] (IndividualID, Generation, FirstName, LastName, BirthDate, BirthPlace) VALUES (?, ?, ?, ?, ?, ?)"
                        ' The INSERT text is set once per pass, and only its parameters change per
                        ' relative.
                        For Each lngRelative As Long In lstDescendants
                            If Not lstFound.Contains(lngRelative) Then
                                lstFound.Add(lngRelative)
                                ' The reader runs on cn while the insert goes through cnCousins,
                                ' so the fields are passed on before the reader is closed.
                                cmd.Parameters.Clear()
                                cmd.Parameters.AddWithValue("@IndividualID", lngRelative)
                                dtr = cmd.ExecuteReader
                                If dtr.Read Then
                                    cmdCousins.Parameters.Clear()
                                    cmdCousins.Parameters.AddWithValue("@IndividualID", lngRelative)
                                    ' Generation records the pass, and so the degree, at which
                                    ' this relative was found.
                                    cmdCousins.Parameters.AddWithValue("@Generation", intGeneration)
                                    cmdCousins.Parameters.AddWithValue("@FirstName", dtr("FirstName"))
                                    cmdCousins.Parameters.AddWithValue("@LastName", dtr("LastName"))
                                    cmdCousins.Parameters.AddWithValue("@BirthDate", dtr("BirthDate"))
                                    cmdCousins.Parameters.AddWithValue("@BirthPlace", dtr("BirthPlace"))
                                    cmdCousins.ExecuteNonQuery()
                                End If
                                dtr.Close()
                            End If
                        Next
                    Next

                    cmdCousins.Parameters.Clear()
                    ' The tables are read back in degree order, so the list runs from siblings to
                    ' fourth cousins, and by birth date and first name within each degree.
                    For i As Integer = 0 To arrTables.Length - 1
                        cmdCousins.CommandText = "SELECT * FROM [" & arrTables(i) & "] ORDER BY BirthDate, FirstName"
                        dtr = cmdCousins.ExecuteReader
                        Do While dtr.Read
                            Dim lviItem As ListViewItem = lvw.Items.Add(arrRelations(i))
                            lviItem.Tag = CLng(dtr("IndividualID"))
                            For Each strColumn As String In {"FirstName", "LastName", "BirthDate", "BirthPlace"}
                                lviItem.SubItems.Add(dtr(strColumn).ToString)
                            Next
                        Loop
                        dtr.Close()
                    Next

                    cmd.Dispose()
                    cmdCousins.Dispose()
                    cn.Close()
                    cnCousins.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SearchRelatives")
            End Try
            cn.Dispose()
            cnCousins.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Returns the children, each once, of all the persons in lstParents.
    ''' </summary>
    Private Function GetChildren(ByVal cn As OleDb.OleDbConnection, ByVal lstParents As List(Of Long)) As List(Of Long)
        Dim lstChildren As New List(Of Long)
        Dim cmd As New OleDb.OleDbCommand With {.Connection = cn}

        ' The Families row is the parent's own row, and Children links the family's children to it
        ' through FamilyID.
        cmd.CommandText = "SELECT c.IndividualID FROM Children c, Families f WHERE c.FamilyID = f.FamilyID AND f.IndividualID = ?"
        For Each lngParent As Long In lstParents
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@IndividualID", lngParent)
            Dim dtr As OleDb.OleDbDataReader = cmd.ExecuteReader
            Do While dtr.Read
                ' A child of two listed parents is added once, and a NULL child ID is skipped. An
                ' empty lstParents gives an empty list.
                If Not IsDBNull(dtr(0)) AndAlso Not lstChildren.Contains(CLng(dtr(0))) Then lstChildren.Add(CLng(dtr(0)))
            Loop
            dtr.Close()
        Next
        cmd.Dispose()

        Return lstChildren
    End Function

    ''' <summary>
    ''' Returns True when lngPerson1 and lngPerson2 have a common ancestor (a person counts as
    ''' their own ancestor, so a direct line is found too). lvw gets the nearest common ancestors,
    ''' those with the fewest generations to both, each with the line down to either person.
    ''' </summary>
    Friend Function SearchRelation(ByVal strConn As String, ByVal lngPerson1 As Long, ByVal lngPerson2 As Long, ByVal lvw As ListView) As Boolean
        ' The result stays False when the connection is missing or fails, or when no common
        ' ancestor turns up.
        Dim bolResult As Boolean = False

        lvw.Items.Clear()

        If Len(strConn) > 0 Then
            Dim cn As New OleDb.OleDbConnection(strConn)
            Try
                cn.Open()
                If cn.State = ConnectionState.Open Then
                    Dim dicGeneration1 As New Dictionary(Of Long, Integer)
                    Dim dicChild1 As New Dictionary(Of Long, Long)
                    Dim dicGeneration2 As New Dictionary(Of Long, Integer)
                    Dim dicChild2 As New Dictionary(Of Long, Long)
                    ' Each person gets a separate pair of maps: generations to every ancestor, and
                    ' the child each ancestor was reached through, which GetLine uses.
                    GetAncestors(cn, lngPerson1, dicGeneration1, dicChild1)
                    GetAncestors(cn, lngPerson2, dicGeneration2, dicChild2)

                    ' The nearest distance is the smallest sum of the generations from both sides.
                    ' For example, an ancestor 1 generation from person 1 and 2 from person 2
                    ' gives 3, which beats a 2 + 2 ancestor.
                    Dim intNearest As Integer = Integer.MaxValue
                    For Each lngAncestor As Long In dicGeneration1.Keys
                        If dicGeneration2.ContainsKey(lngAncestor) Then
                            intNearest = Math.Min(intNearest, dicGeneration1(lngAncestor) + dicGeneration2(lngAncestor))
                        End If
                    Next
                    ' The second pass lists every ancestor that ties for that smallest sum. When
                    ' none is shared, intNearest stays at MaxValue and nothing is listed.
                    For Each lngAncestor As Long In dicGeneration1.Keys
                        If dicGeneration2.ContainsKey(lngAncestor) AndAlso dicGeneration1(lngAncestor) + dicGeneration2(lngAncestor) = intNearest Then
                            ' The image key refers to frmMain.ils16, which Load sets as this
                            ' list's SmallImageList.
                            Dim lviItem As ListViewItem = lvw.Items.Add(GetName(strConn, lngAncestor), "CommonAncestor")
                            lviItem.Tag = lngAncestor
                            ' Each side is traced through its own child map, so the two columns
                            ' show the separate lines down to person 1 and person 2.
                            lviItem.SubItems.Add(GetLine(strConn, lngAncestor, dicChild1))
                            lviItem.SubItems.Add(GetLine(strConn, lngAncestor, dicChild2))
                            bolResult = True
                        End If
                    Next
                    cn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SearchRelation")
            End Try
            cn.Dispose()
        End If

        Return bolResult
    End Function

    ''' <summary>
    ''' Walks up from lngPerson, one generation at a time, so each ancestor gets the fewest
    ''' generations to lngPerson and the child it was reached through (0 for lngPerson itself).
    ''' </summary>
    Private Sub GetAncestors(ByVal cn As OleDb.OleDbConnection, ByVal lngPerson As Long,
                             ByVal dicGeneration As Dictionary(Of Long, Integer), ByVal dicChild As Dictionary(Of Long, Long))
        Dim queue As New Queue(Of Long)

        ' The person is their own ancestor at generation 0. This is what lets SearchRelation find
        ' a direct line, where one person is the other's ancestor.
        dicGeneration.Add(lngPerson, 0)
        ' 0 marks the foot of the line: GetLine stops when it reaches it, so IDs are taken to be
        ' positive.
        dicChild.Add(lngPerson, 0)
        queue.Enqueue(lngPerson)
        Do While queue.Count > 0
            Dim lngCurrent As Long = queue.Dequeue()
            Dim lngParent1, lngParent2 As Long
            Dim intParentGeneration As Integer
            ' The generation stored for each new parent is the one GetParents hands back, and the
            ' walk takes it on trust.
            GetParents(cn, lngCurrent, dicGeneration(lngCurrent), lngParent1, lngParent2, intParentGeneration)
            For Each lngParent As Long In {lngParent1, lngParent2}
                ' An ancestor keeps the first generation and child it was reached with, so a
                ' second path to it is ignored and the loop ends on shared ancestors.
                If lngParent > 0 AndAlso Not dicGeneration.ContainsKey(lngParent) Then
                    dicGeneration.Add(lngParent, intParentGeneration)
                    dicChild.Add(lngParent, lngCurrent)
                    queue.Enqueue(lngParent)
                End If
            Next
        Loop
    End Sub

    ''' <summary>
    ''' The names from the person up to lngAncestor, e.g. "Anna Berg - Karl Berg - Johan Berg".
    ''' </summary>
    Private Function GetLine(ByVal strConn As String, ByVal lngAncestor As Long, ByVal dicChild As Dictionary(Of Long, Long)) As String
        ' The line is built from the ancestor down, with each child put in front, so it reads from
        ' the person up to the ancestor.
        Dim strLine As String = GetName(strConn, lngAncestor)
        Dim lngPerson As Long = dicChild(lngAncestor)

        ' For example, dicChild(9) = 7, dicChild(7) = 5 and dicChild(5) = 0 give "N5 - N7 - N9".
        Do While lngPerson > 0
            strLine = GetName(strConn, lngPerson) & " - " & strLine
            lngPerson = dicChild(lngPerson)
        Loop

        Return strLine
    End Function

    ''' <summary>
    ''' Fills lvw with every row of the Soldiers table, with the soldier's name and birth date.
    ''' A database without that table gives an empty list.
    ''' </summary>
    Friend Sub SearchSoldiers(ByVal strConn As String, ByVal lvw As ListView)
        lvw.Items.Clear()

        If Len(strConn) > 0 Then
            Dim cn As New OleDb.OleDbConnection(strConn)
            Try
                cn.Open()
                ' A database without a Soldiers table skips the query and leaves the list empty
                ' instead of raising an error.
                If cn.State = ConnectionState.Open AndAlso TableExistsConn(cn, "Soldiers") Then
                    Dim cmd As New OleDb.OleDbCommand With {.Connection = cn}
                    ' A soldier with several Soldiers rows is listed once per row, ordered by
                    ' SortOrder under the name.
                    cmd.CommandText = "SELECT i.IndividualID, i.FirstName, i.LastName, i.BirthDate, s.Regiment, s.Company, s.Squad, s.SquadNumber, s.Title, s.Recruited, s.Discharged " &
                        "FROM Individuals i, Soldiers s WHERE i.IndividualID = s.IndividualID ORDER BY i.LastName, i.FirstName, s.SortOrder"
                    Dim dtr As OleDb.OleDbDataReader = cmd.ExecuteReader
                    Do While dtr.Read
                        ' The fields are read by position: 0 is the ID for the Tag, and 1 is the
                        ' first name shown as the item text.
                        Dim lviItem As ListViewItem = lvw.Items.Add(dtr(1).ToString)
                        lviItem.Tag = CLng(dtr(0))
                        ' Fields 2 to 10 are last name to Discharged in the order of the SELECT,
                        ' which matches the nine headers after Förnamn set up in Load.
                        For i As Integer = 2 To 10
                            lviItem.SubItems.Add(dtr(i).ToString)
                        Next
                    Loop
                    dtr.Close()
                    cmd.Dispose()
                End If
                cn.Close()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SearchSoldiers")
            End Try
            cn.Dispose()
        End If
    End Sub

End Class
