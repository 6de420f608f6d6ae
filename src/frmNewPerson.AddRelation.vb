' Records a relationship between an existing person (the proband) and a new or chosen person by
' writing rows to the Families, Children, Marriages and MarriageNotes tables over one OleDb
' connection. It also decides when the form's Save and search buttons are enabled. AddRelation
' branches on the RELATIONS value and reads the parent and grandparent numbers held on frmMain to
' see which links already exist. Helper lookups then find or allocate family numbers and sort
' orders before each insert. CheckFields reads the form's relation value and the parent list
' selection to decide whether saving is possible.
Imports System.Data.OleDb
Imports Genealogen.modGeneral

Partial Public Class frmNewPerson
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Links lngPersonnr to lngProband as the given relation. lngSpouse is only read for
    ''' RELATIONS.Son and RELATIONS.Dotter, where a value above zero names the proband's partner in
    ''' the family the child joins. The statements run one at a time without a transaction, so rows
    ''' written before a failure stay in the database.
    ''' </summary>
    Private Sub AddRelation(ByVal strConn As String, ByVal lngProband As Long, ByVal lngPersonnr As Long, ByVal Relation As RELATIONS, Optional ByVal lngSpouse As Long = 0)

        ' An empty or missing connection string returns before any connection is created, so
        ' nothing is written and no message is shown.
        If String.IsNullOrEmpty(strConn) Then
            Exit Sub
        End If

        Dim Conn As New OleDbConnection                 ' Skapa kopplingsobjektet
        Dim SQLCmd As OleDbCommand                      ' Skapa kommandoobjektet

        ' Both are Integer. Family numbers and sort orders from the helpers are kept here, and 0
        ' is treated throughout as "none found".
        Dim lngFamiljenr As Integer
        Dim lngSortOrder As Integer

        Conn.ConnectionString = strConn                 ' Skapa anslutningen till databasen

        Try

            ' If opening fails, control jumps to the outer Catch, which shows the error;
            ' Conn.Dispose after the Try still runs.
            Conn.Open()
            If Conn.State = ConnectionState.Open Then     ' Kolla att databaskopplingen fungerar
                ' One command object is reused for every statement below, with CommandText
                ' replaced before each ExecuteNonQuery.
                SQLCmd = New OleDbCommand()                     ' Skapa SQL-objektet för sökning av data
                SQLCmd.Connection = Conn                        ' Koppla SQL-kommando till databasen

                Select Case Relation

                    Case RELATIONS.Far
                        ' Runs only when frmMain already has a value for lngMor and none for
                        ' lngFar. If lngFar is already set, neither branch writes anything and
                        ' only the lineage step at the end of this case runs.
                        If frmMain.lngMor > 0 And frmMain.lngFar = 0 Then
                            ' lngFamiljenr holds the family number GetParentFamilyNumber returns
                            ' for the proband. It is used both by the cleanup delete and when the
                            ' new person joins that family.
                            lngFamiljenr = GetParentFamilyNumber(strConn, lngProband)
                            ' A positive result from GetParentsFamilyNumber for lngPersonnr and
                            ' frmMain.lngMor is taken as the family to move the proband into.
                            ' Otherwise the new person joins the proband's current family.
                            Dim lngParentsFamilyNumber As Integer = GetParentsFamilyNumber(Conn, lngPersonnr, frmMain.lngMor)
                            If lngParentsFamilyNumber > 0 Then
                                ' Ändra familj
                                SQLCmd.CommandText = "UPDATE Children SET FamilyID = " & lngParentsFamilyNumber.ToString & " WHERE IndividualID = " & lngProband.ToString
                                ' Moves every Children row of the proband to the found family.
                                ' This must run before the delete below, because the delete only
                                ' matches a family that has no child left.
                                SQLCmd.ExecuteNonQuery()
                                ' Deletes the former family only when, after the move, it has no
                                ' Children rows and exactly one Families row. Example: family 12
                                ' held one member and the proband as its only child; after the
                                ' update the subquery yields 12 and that row goes. If family 12
                                ' still had another child, the subquery returns no row, the
                                ' comparison matches nothing and nothing is deleted.
                                SQLCmd.CommandText = "DELETE FROM Families WHERE FamilyID = " &
                                                     "(SELECT f.FamilyID FROM [Families] f WHERE NOT EXISTS " &
                                                     "(SELECT FamilyID FROM Children WHERE FamilyID = f.FamilyID) AND f.FamilyID = " & lngFamiljenr.ToString &
                                                     " GROUP BY f.FamilyID HAVING COUNT(f.FamilyID) = 1)"
                                SQLCmd.ExecuteNonQuery()
                            Else
                                ' Lägg till fadern i en befintlig familj
                                If lngFamiljenr > 0 Then
                                    ' The new person joins the existing family at the sort order
                                    ' GetFamilyOrderNumber returns for that family and lngMor. A
                                    ' result of 0 skips the insert.
                                    lngSortOrder = GetFamilyOrderNumber(strConn, lngFamiljenr, frmMain.lngMor)
                                    If lngSortOrder > 0 Then
                                        SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES " &
                                                        "(" & lngPersonnr.ToString & ", " & lngSortOrder.ToString & ", " & lngFamiljenr & ")"
                                        Try
                                            SQLCmd.ExecuteNonQuery()
                                        Catch ex As Exception
                                            ' The error is shown but does not stop the method, so
                                            ' the lineage check below still runs.
                                            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                        End Try
                                    End If
                                End If
                            End If
                        ElseIf frmMain.lngMor = 0 And frmMain.lngFar = 0 Then
                            ' With no parent recorded yet, a new family number is allocated. If it
                            ' comes back as 0, nothing is written.
                            lngFamiljenr = GetFreeFamiljenr(strConn)
                            If lngFamiljenr > 0 Then
                                ' The new person is the first member and the proband the first
                                ' child of the new family, so both sort orders are 1.
                                lngSortOrder = 1
                                SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES " &
                                                     "(" & lngPersonnr.ToString & ", " & lngSortOrder.ToString & ", " & lngFamiljenr.ToString & ")"
                                ' The child insert is nested inside this Try, so a failed member
                                ' insert also skips adding the proband as child. If only the child
                                ' insert fails, the member row stays.
                                Try
                                    SQLCmd.ExecuteNonQuery()
                                    lngSortOrder = 1
                                    SQLCmd.CommandText = "INSERT INTO Children (FamilyID, SortOrder, IndividualID) VALUES " &
                                                         "(" & lngFamiljenr.ToString & ", " & lngSortOrder.ToString & ", " & lngProband.ToString & ")"
                                    Try
                                        SQLCmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                    End Try
                                Catch ex As Exception
                                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                End Try
                            End If
                        End If
                        ' Runs after either branch, and also when neither branch wrote anything.
                        ' If IsLineage is true for the proband, AddLineage is called for the new
                        ' person on the same open connection.
                        If IsLineage(Conn, lngProband) Then
                            AddLineage(Conn, lngPersonnr)
                        End If

                    ' Mirrors RELATIONS.Far with frmMain.lngMor and frmMain.lngFar swapped, so the
                    ' new person is paired with lngFar when looking up a family or a sort order.
                    Case RELATIONS.Mor
                        If frmMain.lngMor = 0 And frmMain.lngFar > 0 Then
                            lngFamiljenr = GetParentFamilyNumber(strConn, lngProband)
                            Dim lngParentsFamilyNumber As Integer = GetParentsFamilyNumber(Conn, lngPersonnr, frmMain.lngFar)
                            If lngParentsFamilyNumber > 0 Then
                                ' Ändra familj
                                SQLCmd.CommandText = "UPDATE Children SET FamilyID = " & lngParentsFamilyNumber.ToString & " WHERE IndividualID = " & lngProband.ToString
                                SQLCmd.ExecuteNonQuery()
                                SQLCmd.CommandText = "DELETE FROM Families WHERE FamilyID = " &
                                                     "(SELECT f.FamilyID FROM [Families] f WHERE NOT EXISTS " &
                                                     "(SELECT FamilyID FROM Children WHERE FamilyID = f.FamilyID) AND f.FamilyID = " & lngFamiljenr.ToString &
                                                     " GROUP BY f.FamilyID HAVING COUNT(f.FamilyID) = 1)"
                                SQLCmd.ExecuteNonQuery()
                            Else
                                ' Lägg till modern i en befintlig familj
                                If lngFamiljenr > 0 Then
                                    lngSortOrder = GetFamilyOrderNumber(strConn, lngFamiljenr, frmMain.lngFar)
                                    If lngSortOrder > 0 Then
                                        SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES " &
                                                             "(" & lngPersonnr.ToString & ", " & lngSortOrder.ToString & ", " & lngFamiljenr & ")"
                                        Try
                                            SQLCmd.ExecuteNonQuery()
                                        Catch ex As Exception
                                            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                        End Try
                                    End If
                                End If
                            End If
                        ElseIf frmMain.lngMor = 0 And frmMain.lngFar = 0 Then
                            lngFamiljenr = GetFreeFamiljenr(strConn)
                            If lngFamiljenr > 0 Then
                                lngSortOrder = 1
                                SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES " &
                                                     "(" & lngPersonnr.ToString & ", " & lngSortOrder.ToString & ", " & lngFamiljenr & ")"
                                Try
                                    SQLCmd.ExecuteNonQuery()
                                    lngSortOrder = 1
                                    SQLCmd.CommandText = "INSERT INTO Children (FamilyID, SortOrder, IndividualID) VALUES " &
                                                         "(" & lngFamiljenr & ", " & lngSortOrder.ToString & ", " & lngProband.ToString & ")"
                                    Try
                                        SQLCmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                    End Try
                                Catch ex As Exception
                                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                End Try
                            End If
                        End If
                        If IsLineage(Conn, lngProband) Then
                            AddLineage(Conn, lngPersonnr)
                        End If

                    ' No statement in this case has its own Try. Any failing insert ends the
                    ' method through the outer Catch and leaves the earlier rows of this case
                    ' written.
                    Case RELATIONS.Gemål
                        Dim lngDefaultFamilyNumber As Integer
                        Dim bolChildren As Boolean
                        ' The proband's single-parent family, or 0 when there is none.
                        Dim lngSingleParentFamily As Integer = GetFamilyNumberSingleParent(Conn, lngProband)

                        ' With such a family present, the user chooses whether the spouse joins
                        ' it. Answering No leaves lngDefaultFamilyNumber at 0, which forces a
                        ' fresh family below.
                        If lngSingleParentFamily > 0 Then
                            If MsgBox("Vill du även koppla barnen till det nya gemålet?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                bolChildren = True
                                lngDefaultFamilyNumber = lngSingleParentFamily
                            End If
                        Else
                            bolChildren = False
                            ' Without a single-parent family, a free family number is taken at
                            ' once, and the proband is added to it after the spouse further down.
                            lngDefaultFamilyNumber = GetFreeFamiljenr(strConn)
                        End If

                        Dim bolFamilyCreated As Boolean = False
                        ' Reached when the user answered No, or when the earlier GetFreeFamiljenr
                        ' call returned 0. The proband is inserted first into a newly allocated
                        ' family, and bolFamilyCreated prevents the second proband insert below.
                        If lngDefaultFamilyNumber = 0 Then
                            lngDefaultFamilyNumber = GetFreeFamiljenr(strConn)              ' Skapa ett nytt familjenummer.
                            lngSortOrder = GetFreeFamiljeOrdning(Conn, lngProband)          ' Sortordning för den aktuella personen.
                            SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES (" & lngProband & ", " & lngSortOrder & ", " & lngDefaultFamilyNumber & ")"
                            SQLCmd.ExecuteNonQuery()
                            bolFamilyCreated = True
                        End If

                        ' The spouse's sort order comes from GetFreeFamiljeOrdning called with
                        ' lngProband. The spouse is then added to whichever family was chosen
                        ' above.
                        lngSortOrder = GetFreeFamiljeOrdning(Conn, lngProband)          ' Sortordning för den nya personen (maka/make).
                        SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES (" & lngPersonnr & ", " & lngSortOrder & ", " & lngDefaultFamilyNumber & ")"
                        SQLCmd.ExecuteNonQuery()

                        ' Traced: with single-parent family 7 and Yes, only the spouse is added to
                        ' 7. With No, a new family gets the proband and then the spouse. With no
                        ' single-parent family, the new family gets the spouse and then the
                        ' proband here.
                        If Not bolChildren And Not bolFamilyCreated Then       ' Skapa den nya familjen med den befintliga makan/maken
                            lngSortOrder = GetFreeFamiljeOrdning(Conn, lngProband)      ' Sortordning för den aktuella personen.
                            SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES (" & lngProband & ", " & lngSortOrder & ", " & lngDefaultFamilyNumber & ")"
                            SQLCmd.ExecuteNonQuery()
                        End If

                        ' A Marriages row is written only when a family number exists and at least
                        ' one of the eight fields has text. txtWeddingText alone is enough to
                        ' trigger it, even though that text only goes to MarriageNotes.
                        If lngDefaultFamilyNumber > 0 And (Len(txtWeddingComment.Text) > 0 Or Len(txtWeddingDate.Text) > 0 Or Len(txtWeddingPlace.Text) > 0 Or
                             Len(txtWeddingSource.Text) > 0 Or Len(txtWeddingText.Text) > 0 Or Len(txtDivorce.Text) > 0 Or
                             Len(txtEngagementDate.Text) > 0 Or Len(txtEngagementPlace.Text) > 0) Then

                            ' The date box text and the combo box text are joined with a space and
                            ' passed to FormatDateSQL. Its result goes into the VALUES list as is,
                            ' without added quotes.
                            Dim strWeddingdate As String = FormatDateSQL(txtWeddingDate.Text & " " & cboWeddingDate.Text, False)
                            ' Text values are wrapped in single quotes with inner single quotes
                            ' doubled, and an empty box becomes the literal NULL.
                            Dim strWeddingPlace As String = IIf(Len(txtWeddingPlace.Text) > 0, "'" & Replace(txtWeddingPlace.Text, "'", "''") & "'", "NULL")
                            Dim strWeddingComment As String = IIf(Len(txtWeddingComment.Text) > 0, "'" & Replace(txtWeddingComment.Text, "'", "''") & "'", "NULL")
                            ' The source text is replaced by what GetSourceID returns on the open
                            ' connection, wrapped in quotes. An empty box gives NULL.
                            Dim strWeddingSource As String = If(Len(txtWeddingSource.Text) > 0, "'" & GetSourceID(Conn, txtWeddingSource.Text) & "'", "NULL")
                            Dim strEngagementDate As String = FormatDateSQL(txtEngagementDate.Text & " " & cboEngagementDate.Text, False)
                            Dim strEngagementPlace As String = IIf(Len(txtEngagementPlace.Text) > 0, "'" & Replace(txtEngagementPlace.Text, "'", "''") & "'", "NULL")
                            Dim strDivorce As String = FormatDateSQL(txtDivorce.Text & " " & cboDivorceDate.Text, False)

                            ' The column list must stay in the same order as the values joined
                            ' below: family, marriage date, place, note, source, divorce date,
                            ' engagement date, engagement place.
                            SQLCmd.CommandText = "INSERT INTO Marriages (FamilyID, MarriageDate, MarriagePlace, MarriageNote, MarriageSource, DivorceDate, EngagementDate, EngagementPlace) VALUES " &
                                                     "(" & lngDefaultFamilyNumber.ToString & ", " & strWeddingdate & ", " & strWeddingPlace & ", " & strWeddingComment & ", " & strWeddingSource & ", " &
                                                     strDivorce & ", " & strEngagementDate & ", " & strEngagementPlace & ")"
                            SQLCmd.ExecuteNonQuery()
                            ' The free text becomes a separate MarriageNotes row with the same
                            ' family number, written only when the text is not empty.
                            If Len(txtWeddingText.Text) > 0 Then
                                SQLCmd.CommandText = "INSERT INTO MarriageNotes (FamilyID, Description) VALUES (" & lngDefaultFamilyNumber.ToString & ", '" & Replace(txtWeddingText.Text, "'", "''") & "')"
                                SQLCmd.ExecuteNonQuery()
                            End If
                        End If

                    ' The grandparent cases work on the family of frmMain.lngFar, or of
                    ' frmMain.lngMor for the other side, not on the proband. Unlike the parent
                    ' cases, they move no children and do not call AddLineage.
                    Case RELATIONS.Farfar
                        If frmMain.lngFarmor > 0 And frmMain.lngFarfar = 0 Then
                            ' When the partner grandparent is already known, the new person joins
                            ' the family GetParentFamilyNumber returns for frmMain.lngFar. Its
                            ' sort order is what GetFamilyOrderNumber returns with
                            ' frmMain.lngFarmor.
                            lngFamiljenr = GetParentFamilyNumber(strConn, frmMain.lngFar)
                            If lngFamiljenr > 0 Then
                                lngSortOrder = GetFamilyOrderNumber(strConn, lngFamiljenr, frmMain.lngFarmor)
                                If lngSortOrder > 0 Then
                                    SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES " &
                                                    "(" & lngPersonnr.ToString & ", " & lngSortOrder.ToString & ", " & lngFamiljenr & ")"
                                    Try
                                        SQLCmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                    End Try
                                End If
                            End If
                        ElseIf frmMain.lngFarmor = 0 And frmMain.lngFarfar = 0 Then
                            ' With neither grandparent on this side known, a new family gets the
                            ' new person as first member and frmMain.lngFar as first child, both
                            ' at sort order 1.
                            lngFamiljenr = GetFreeFamiljenr(strConn)
                            If lngFamiljenr > 0 Then
                                lngSortOrder = 1
                                SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES " &
                                                     "(" & lngPersonnr.ToString & ", " & lngSortOrder.ToString & ", " & lngFamiljenr & ")"
                                Try
                                    SQLCmd.ExecuteNonQuery()
                                    lngSortOrder = 1
                                    SQLCmd.CommandText = "INSERT INTO Children (FamilyID, SortOrder, IndividualID) VALUES " &
                                                         "(" & lngFamiljenr.ToString & ", " & lngSortOrder.ToString & ", " & frmMain.lngFar.ToString & ")"
                                    Try
                                        SQLCmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                    End Try
                                Catch ex As Exception
                                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                End Try
                            End If
                        End If

                    ' Same steps as RELATIONS.Farfar, with lngFarfar and lngFarmor exchanged.
                    Case RELATIONS.Farmor
                        If frmMain.lngFarfar > 0 And frmMain.lngFarmor = 0 Then
                            lngFamiljenr = GetParentFamilyNumber(strConn, frmMain.lngFar)
                            If lngFamiljenr > 0 Then
                                lngSortOrder = GetFamilyOrderNumber(strConn, lngFamiljenr, frmMain.lngFarfar)
                                If lngSortOrder > 0 Then
                                    SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES " &
                                                    "(" & lngPersonnr.ToString & ", " & lngSortOrder.ToString & ", " & lngFamiljenr & ")"
                                    Try
                                        SQLCmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                    End Try
                                End If
                            End If
                        ElseIf frmMain.lngFarfar = 0 And frmMain.lngFarmor = 0 Then
                            lngFamiljenr = GetFreeFamiljenr(strConn)
                            If lngFamiljenr > 0 Then
                                lngSortOrder = 1
                                SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES " &
                                                     "(" & lngPersonnr.ToString & ", " & lngSortOrder.ToString & ", " & lngFamiljenr & ")"
                                Try
                                    SQLCmd.ExecuteNonQuery()
                                    lngSortOrder = 1
                                    SQLCmd.CommandText = "INSERT INTO Children (FamilyID, SortOrder, IndividualID) VALUES " &
                                                         "(" & lngFamiljenr.ToString & ", " & lngSortOrder.ToString & ", " & frmMain.lngFar.ToString & ")"
                                    Try
                                        SQLCmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                    End Try
                                Catch ex As Exception
                                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                End Try
                            End If
                        End If

                    ' Same as RELATIONS.Farfar but on the family of frmMain.lngMor, paired with
                    ' lngMormor, and frmMain.lngMor is the child of a new family.
                    Case RELATIONS.Morfar
                        If frmMain.lngMormor > 0 And frmMain.lngMorfar = 0 Then
                            lngFamiljenr = GetParentFamilyNumber(strConn, frmMain.lngMor)
                            If lngFamiljenr > 0 Then
                                lngSortOrder = GetFamilyOrderNumber(strConn, lngFamiljenr, frmMain.lngMormor)
                                If lngSortOrder > 0 Then
                                    SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES " &
                                                    "(" & lngPersonnr.ToString & ", " & lngSortOrder.ToString & ", " & lngFamiljenr & ")"
                                    Try
                                        SQLCmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                    End Try
                                End If
                            End If
                        ElseIf frmMain.lngMormor = 0 And frmMain.lngMorfar = 0 Then
                            lngFamiljenr = GetFreeFamiljenr(strConn)
                            If lngFamiljenr > 0 Then
                                lngSortOrder = 1
                                SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES " &
                                                     "(" & lngPersonnr.ToString & ", " & lngSortOrder.ToString & ", " & lngFamiljenr & ")"
                                Try
                                    SQLCmd.ExecuteNonQuery()
                                    lngSortOrder = 1
                                    SQLCmd.CommandText = "INSERT INTO Children (FamilyID, SortOrder, IndividualID) VALUES " &
                                                         "(" & lngFamiljenr.ToString & ", " & lngSortOrder.ToString & ", " & frmMain.lngMor.ToString & ")"
                                    Try
                                        SQLCmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                    End Try
                                Catch ex As Exception
                                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                End Try
                            End If
                        End If

                    ' Mirrors RELATIONS.Morfar, with lngMorfar and lngMormor exchanged.
                    Case RELATIONS.Mormor
                        If frmMain.lngMorfar > 0 And frmMain.lngMormor = 0 Then
                            lngFamiljenr = GetParentFamilyNumber(strConn, frmMain.lngMor)
                            If lngFamiljenr > 0 Then
                                lngSortOrder = GetFamilyOrderNumber(strConn, lngFamiljenr, frmMain.lngMorfar)
                                If lngSortOrder > 0 Then
                                    SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES " &
                                                    "(" & lngPersonnr.ToString & ", " & lngSortOrder.ToString & ", " & lngFamiljenr.ToString & ")"
                                    Try
                                        SQLCmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                    End Try
                                End If
                            End If
                        ElseIf frmMain.lngMorfar = 0 And frmMain.lngMormor = 0 Then
                            lngFamiljenr = GetFreeFamiljenr(strConn)
                            If lngFamiljenr > 0 Then
                                lngSortOrder = 1
                                SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES " &
                                                     "(" & lngPersonnr.ToString & ", " & lngSortOrder.ToString & ", " & lngFamiljenr.ToString & ")"
                                Try
                                    SQLCmd.ExecuteNonQuery()
                                    lngSortOrder = 1
                                    SQLCmd.CommandText = "INSERT INTO Children (FamilyID, SortOrder, IndividualID) VALUES " &
                                                         "(" & lngFamiljenr.ToString & ", " & lngSortOrder.ToString & ", " & frmMain.lngMor.ToString & ")"
                                    Try
                                        SQLCmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                    End Try
                                Catch ex As Exception
                                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
                                End Try
                            End If
                        End If

                    ' Both child relations share one path. lngSpouse decides whether the child
                    ' goes straight into an existing couple's family, or whether a family has to
                    ' be chosen or created.
                    Case RELATIONS.Son, RELATIONS.Dotter

                        If lngSpouse > 0 Then       ' Har föräldrar

                            ' The shared family is looked up through frmMain.strConn rather than
                            ' the strConn parameter. A result of 0 means the child is not added at
                            ' all.
                            lngFamiljenr = GetFamilyNumber(frmMain.strConn, lngProband, lngSpouse)  ' Hämta det gemensamma familjenumret.
                            If lngFamiljenr > 0 Then
                                ' The child is appended at the next free child sort order of that
                                ' family.
                                lngSortOrder = GetFreeChildOrderNumber(frmMain.strConn, lngFamiljenr)
                                SQLCmd.CommandText = "INSERT INTO Children (FamilyID, SortOrder, IndividualID) VALUES (" & lngFamiljenr.ToString & ", " & lngSortOrder.ToString & ", " & lngPersonnr.ToString & ")"
                                SQLCmd.ExecuteNonQuery()
                            End If

                        Else

                            ' Set when an existing family is reused. The proband is then already a
                            ' member and must not be inserted into Families again.
                            Dim bolAddToParents As Boolean = False                      ' Lägg till barnen i huvudpersonens familj.
                            Dim ctlGroup As ListViewGroup

                            ' Taken when the parent list has more than one entry and the single
                            ' selected one has Tag 0. The proband's single-parent family is reused
                            ' if one exists; otherwise lngFamiljenr stays 0.
                            If lvwParents.Items.Count > 1 AndAlso lvwParents.SelectedItems.Count = 1 AndAlso lvwParents.SelectedItems(0).Tag = 0 Then

                                Dim lngSingleParentFamily As Integer = GetFamilyNumberSingleParent(Conn, lngProband)
                                If lngSingleParentFamily > 0 Then
                                    lngFamiljenr = lngSingleParentFamily
                                    bolAddToParents = True
                                End If

                            ElseIf HasFamily(Conn, lngProband) AndAlso frmMain.lvwFamily.Groups.Count > 0 Then

                                ' Each group in frmMain.lvwFamily is offered in turn. The first
                                ' Yes takes that group's Tag as the family number; answering No to
                                ' all leaves lngFamiljenr at 0.
                                For Each ctlGroup In frmMain.lvwFamily.Groups
                                    If MsgBox("Vill du lägga till barnet i " & ctlGroup.Header & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Lägg till") = MsgBoxResult.Yes Then
                                        lngFamiljenr = CInt(ctlGroup.Tag)
                                        bolAddToParents = True
                                        Exit For
                                    End If
                                Next

                            End If

                            ' Any path that found no family gets a newly allocated number here. If
                            ' GetFreeFamiljenr returns 0, both inserts are skipped.
                            If lngFamiljenr = 0 Then lngFamiljenr = GetFreeFamiljenr(strConn)
                            If lngFamiljenr > 0 Then
                                ' For a new family, the proband is first added as a member, at the
                                ' order GetFreeFamiljeOrdning returns, before the child is
                                ' attached.
                                If Not bolAddToParents Then

                                    lngSortOrder = GetFreeFamiljeOrdning(Conn, lngProband)        ' Sortordning för personen i familjen.
                                    SQLCmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES " &
                                                            "(" & lngProband.ToString & ", " & lngSortOrder.ToString & ", " & lngFamiljenr.ToString & ")"
                                    SQLCmd.ExecuteNonQuery()

                                End If
                                ' The child goes in at the next free child order of the family,
                                ' whether it was reused or new.
                                lngSortOrder = GetFreeChildOrderNumber(frmMain.strConn, lngFamiljenr)
                                SQLCmd.CommandText = "INSERT INTO Children (FamilyID, SortOrder, IndividualID) VALUES " &
                                                            "(" & lngFamiljenr.ToString & ", " & lngSortOrder.ToString & ", " & lngPersonnr.ToString & ")"
                                SQLCmd.ExecuteNonQuery()

                            End If

                        End If

                End Select

                ' Reached only when no exception escaped the Select. On the error path the command
                ' is not disposed here, and Conn.Dispose below closes the connection.
                SQLCmd.Dispose()
                Conn.Close()

            End If
        Catch ex As Exception
            ' Catches anything not handled inside a branch, including an open failure and every
            ' insert without its own Try. It only shows the message; the caller is not told how
            ' much was saved.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddRelation")
        End Try
        ' Runs on both paths; disposing an OleDbConnection also closes it if it is still open.
        Conn.Dispose()

    End Sub


    ''' <summary>
    ''' Recomputes whether saving is possible from the form's Relation value and the current input.
    ''' Only Enabled flags are written.
    ''' </summary>
    Private Sub CheckFields()

        ' When tabMain is visible, the person is being typed in; otherwise an existing person is
        ' picked from a search.
        If tabMain.Visible Then
            ' For a son or daughter, exactly one entry in lvwParents must be selected, because
            ' AddRelation reads that selection's Tag to pick the family.
            If Relation = RELATIONS.Son Or Relation = RELATIONS.Dotter Then
                ' A first or last name is enough. The parenthesised Or is evaluated first, so a
                ' parent selection is required in addition to a name.
                tsMain.Items("Save").Enabled = (Len(txtFirstName.Text) > 0 Or Len(txtLastName.Text) > 0) And lvwParents.SelectedItems.Count = 1
            Else
                tsMain.Items("Save").Enabled = Len(txtFirstName.Text) > 0 Or Len(txtLastName.Text) > 0
            End If
        Else
            ' The search needs at least one of first name, last name or birth date.
            btnSearch.Enabled = Len(txtSearchFirstName.Text) > 0 Or Len(txtSearchLastName.Text) > 0 Or Len(txtSearchBirthDate.Text) > 0

            If Relation = RELATIONS.Son Or Relation = RELATIONS.Dotter Then
                ' In search mode, a son or daughter needs one search hit and one parent selected;
                ' other relations need only the search hit.
                tsMain.Items("Save").Enabled = lvwSearch.SelectedItems.Count = 1 And lvwParents.SelectedItems.Count = 1
            Else
                tsMain.Items("Save").Enabled = lvwSearch.SelectedItems.Count = 1
            End If
        End If

    End Sub

End Class
