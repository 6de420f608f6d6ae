' Lookup helpers for the new-person form that query an OLE DB database with Individuals, Families
' and Children tables. Most helpers take a connection string and open their own connection. Each
' runs one query, reads the first row or all rows, then closes and disposes everything. On an
' error they show a message box and return 0 or an empty string. GetFamilyNumberSingleParent and
' GetFreeFamiljeOrdning instead use a connection the caller has already opened and leave it open.
' Families links an IndividualID to a FamilyID with a SortOrder, Children links a child's
' IndividualID to a FamilyID, and the free-number helpers scan sorted values for the first unused
' one.
Imports System.Data.OleDb
Partial Public Class frmNewPerson
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns a text block that lists individuals resembling the entered data, or an empty string
    ''' when nothing matches, the connection string is empty or the query fails. The branches are
    ''' tried in a fixed order, so if all four fields are filled, only first name, last name and
    ''' birth date are used.
    ''' </summary>
    Private Function FindDuplicates(ByVal strConn As String, strFirstName As String, strLastName As String, strBirthDate As String, strBirthPlace As String) As String
        Dim strResult As String = ""
        Dim strHit As String = ""
        If Not String.IsNullOrEmpty(strConn) Then
            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim comm As New OleDbCommand
                    comm.Connection = conn
                    ' This starting query can never match. When fewer than three of the four
                    ' fields are filled, no branch replaces it, the reader has no rows, and the
                    ' result stays empty.
                    Dim strSQL As String = "SELECT * FROM Individuals WHERE 1 = 2" 'OleDbParameters are used to decrease the risk of SQL injection
                    ' And evaluates every Len, but Len of Nothing is 0, so null arguments simply
                    ' fail the test. The four branches cover every way of choosing three of the
                    ' four fields.
                    If Len(strFirstName) > 0 And Len(strLastName) > 0 And Len(strBirthDate) > 0 Then
                        strSQL = "SELECT * FROM Individuals WHERE [FirstName] LIKE @FirstName AND [LastName] = @LastName AND [BirthDate] = @BirthDate" 'OleDbParameters are used to decrease the risk of SQL injection
                        ' OLE DB binds parameters by position, not by name, so in each branch they
                        ' must be added in the same order as the placeholders appear in the SQL.
                        ' The first name is matched as a substring: "Anna" wrapped as "%Anna%"
                        ' also matches "Johanna".
                        comm.Parameters.Add(New OleDbParameter("FirstName", "%" & strFirstName & "%"))
                        comm.Parameters.Add(New OleDbParameter("LastName", strLastName))
                        comm.Parameters.Add(New OleDbParameter("BirthDate", strBirthDate))
                    ElseIf Len(strFirstName) > 0 And Len(strLastName) > 0 And Len(strBirthPlace) > 0 Then
                        strSQL = "SELECT * FROM Individuals WHERE [FirstName] LIKE @FirstName AND [LastName] = @LastName AND [BirthPlace] = @BirthPlace"
                        comm.Parameters.Add(New OleDbParameter("FirstName", "%" & strFirstName & "%"))
                        comm.Parameters.Add(New OleDbParameter("LastName", strLastName))
                        comm.Parameters.Add(New OleDbParameter("BirthPlace", strBirthPlace))
                    ElseIf Len(strFirstName) > 0 And Len(strBirthDate) > 0 And Len(strBirthPlace) > 0 Then
                        strSQL = "SELECT * FROM Individuals WHERE [FirstName] LIKE @FirstName AND [BirthDate] = @BirthDate AND [BirthPlace] = @BirthPlace"
                        comm.Parameters.Add(New OleDbParameter("FirstName", "%" & strFirstName & "%"))
                        comm.Parameters.Add(New OleDbParameter("BirthDate", strBirthDate))
                        comm.Parameters.Add(New OleDbParameter("BirthPlace", strBirthPlace))
                    ElseIf Len(strLastName) > 0 And Len(strBirthDate) > 0 And Len(strBirthPlace) > 0 Then
                        strSQL = "SELECT * FROM Individuals WHERE [LastName] = @LastName AND [BirthDate] = @BirthDate AND [BirthPlace] = @BirthPlace"
                        comm.Parameters.Add(New OleDbParameter("LastName", strLastName))
                        comm.Parameters.Add(New OleDbParameter("BirthDate", strBirthDate))
                        comm.Parameters.Add(New OleDbParameter("BirthPlace", strBirthPlace))
                    End If
                    comm.CommandText = strSQL
                    Dim R As OleDbDataReader
                    R = comm.ExecuteReader
                    If Not R.IsClosed Then
                        If R.HasRows Then
                            ' The heading line and a blank line come first, then one block per
                            ' matching row.
                            strResult = "Det finns personer med liknande uppgifter:" & vbCrLf & vbCrLf
                            While R.Read
                                ' Each hit starts with the ID, then every non-null column followed
                                ' by a space, then two line breaks. A row with ID 12, names Anna
                                ' Lind and birth date 1850-03-01 becomes "12 Anna Lind 1850-03-01
                                ' " plus a blank line.
                                strHit = R.Item("IndividualID").ToString & " "
                                If Not IsDBNull(R.Item("FirstName")) Then
                                    strHit &= R.Item("FirstName").ToString & " "
                                End If
                                If Not IsDBNull(R.Item("LastName")) Then
                                    strHit &= R.Item("LastName").ToString & " "
                                End If
                                If Not IsDBNull(R.Item("BirthDate")) Then
                                    strHit &= R.Item("BirthDate").ToString & " "
                                End If
                                If Not IsDBNull(R.Item("BirthPlace")) Then
                                    strHit &= R.Item("BirthPlace").ToString & " "
                                End If
                                If Not IsDBNull(R.Item("DeathDate")) Then
                                    strHit &= R.Item("DeathDate").ToString & " "
                                End If
                                If Not IsDBNull(R.Item("DeathPlace")) Then
                                    strHit &= R.Item("DeathPlace").ToString & " "
                                End If
                                strHit &= vbCrLf & vbCrLf
                                strResult &= strHit
                            End While
                        End If
                        R.Close()
                    End If
                    comm.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                ' The method still returns whatever text was built before the error, which may be
                ' partial.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "FindDuplicates")
            End Try
            ' Runs after both success and a caught error, so the connection is released either
            ' way.
            conn.Dispose()
        End If
        Return strResult
    End Function
    ''' <summary>
    ''' Uses the caller's connection and neither opens nor closes it, and it has no Try, so a query
    ''' error reaches the caller. It returns 0 if the connection is not open or nothing matches.
    ''' </summary>
    Private Function GetFamilyNumberSingleParent(ByRef conn As OleDbConnection, ByVal lngProband As Int64) As Int32
        Dim intResult As Int32 = 0
        If conn.State = ConnectionState.Open Then
            Dim comm As New OleDbCommand
            comm.Connection = conn
            ' The subquery keeps only families that have exactly one row in Families. The outer
            ' query then picks those in which the proband is that single member, so the result is
            ' a family with this person as the only parent.
            comm.CommandText = "SELECT FamilyID FROM Families WHERE IndividualID = " & lngProband.ToString & " AND FamilyID IN(SELECT FamilyID FROM Families GROUP BY FamilyID HAVING COUNT(FamilyID) = 1)"
            Dim R As OleDbDataReader
            R = comm.ExecuteReader
            If Not R.IsClosed Then
                If R.HasRows Then
                    ' Only the first row is read. If the proband has several such families, the
                    ' database's row order decides which one is returned.
                    R.Read()
                    If Not IsDBNull(R(0)) Then
                        intResult = R(0)
                    End If
                End If
                R.Close()
            End If
            comm.Dispose()
        End If
        Return intResult
    End Function
    ''' <summary>
    ''' Returns the SortOrder of the given person's row in the given family, or 0 if there is no
    ''' such row, the value is null or an error occurs.
    ''' </summary>
    Private Function GetFamilyOrderNumber(ByVal strConn As String, ByVal intFamilyNumber As Int32, ByVal lngSpouse As Int64) As Int32
        Dim intResult As Int32 = 0
        ' Len returns an Integer used here as a Boolean: any nonzero length is True, and an empty
        ' or Nothing string gives 0 and skips the lookup.
        If Len(strConn) Then
            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim comm As New OleDbCommand
                    comm.Connection = conn
                    comm.CommandText = "SELECT SortOrder FROM Families WHERE FamilyID = " & intFamilyNumber.ToString & " AND IndividualID = " & lngSpouse.ToString
                    Dim R As OleDbDataReader
                    R = comm.ExecuteReader
                    If Not R.IsClosed Then
                        If R.HasRows Then
                            R.Read()
                            If Not IsDBNull(R.Item(0)) Then
                                intResult = R(0)
                            End If
                        End If
                        R.Close()
                    End If
                    comm.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetFamilyOrderNumber")
            End Try
            conn.Dispose()
        End If
        Return intResult
    End Function
    ''' <summary>
    ''' Finds the lowest child SortOrder not yet used in the family, starting at 1. It walks the
    ''' distinct values in ascending order with a counter that should equal each value if there is
    ''' no gap.
    ''' </summary>
    Private Function GetFreeChildOrderNumber(ByVal strConn As String, ByVal intFamilyNumber As Int32) As Int32
        Dim intResult As Int32 = 0
        If Len(strConn) > 0 Then
            Dim intOrder As Int32 = 0
            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim comm As New OleDbCommand
                    comm.Connection = conn
                    comm.CommandText = "SELECT DISTINCT SortOrder FROM Children WHERE FamilyID = " & intFamilyNumber.ToString & " ORDER BY SortOrder"
                    Dim R As OleDbDataReader
                    R = comm.ExecuteReader
                    If Not R.IsClosed Then
                        If R.HasRows Then
                            ' Example: stored orders 1, 2, 4 give counter values 1, 2, 3. At the
                            ' third row 3 < 4, so 3 is the first gap and the loop stops.
                            While R.Read
                                intOrder += 1
                                ' R(0) is an Object, so this comparison is late-bound numeric.
                                If intOrder < R(0) Then
                                    intResult = intOrder
                                    Exit While
                                End If
                            End While
                        Else
                            ' A family with no children gets order 1.
                            intResult = 1
                        End If
                        R.Close()
                    End If
                    comm.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetFreeChildOrderNumber")
            End Try
            conn.Dispose()
            ' When no gap was found, the counter equals the number of rows read, so the next order
            ' follows them: 1, 2, 3 gives 4. This check also runs after a caught error, so a scan
            ' stopped part way still yields intOrder + 1.
            If intResult = 0 And intOrder > 0 Then
                intResult = intOrder + 1
            End If
        End If
        Return intResult
    End Function
    ''' <summary>
    ''' Uses the caller's open connection and leaves it open. Unlike the gap searches, this returns
    ''' one more than the last non-null SortOrder among the person's Families rows.
    ''' </summary>
    Private Function GetFreeFamiljeOrdning(ByVal conn As OleDbConnection, ByVal lngPersonnr As Int64) As Int32
        ' A person with no Families rows, or a connection that is not open, gets 1.
        Dim intResult As Int32 = 1
        Dim intNextOrder As Int32 = 0
        Try
            If conn.State = ConnectionState.Open Then
                Dim comm As New OleDbCommand
                comm.Connection = conn
                comm.CommandText = "SELECT SortOrder FROM Families WHERE IndividualID = " & lngPersonnr.ToString & " ORDER BY SortOrder"
                Dim R As OleDbDataReader
                R = comm.ExecuteReader
                If Not R.IsClosed Then
                    If R.HasRows Then
                        ' Because of ORDER BY, the last non-null value read is the largest. Orders
                        ' 1, 2, 5 give 6.
                        While R.Read
                            If Not IsDBNull(R(0)) Then
                                intNextOrder = R(0) + 1
                            End If
                        End While
                        ' If every SortOrder read was null, intNextOrder is still 0, and 0 is
                        ' returned.
                        intResult = intNextOrder
                    End If
                    R.Close()
                End If
                comm.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetFreeFamiljeOrdning")
        End Try
        Return intResult
    End Function
    ''' <summary>
    ''' Finds the lowest unused positive IndividualID with the same counter-and-gap scan as
    ''' GetFreeChildOrderNumber. IDs 1, 2, 3, 5 give 4, and an empty table gives 1.
    ''' </summary>
    Private Function GetFreePersonnr(ByVal strConn As String) As Int64
        Dim lngResult As Int64 = 0
        If Len(strConn) Then
            Dim lngPersonnr As Int64 = 0
            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim comm As New OleDbCommand
                    comm.Connection = conn
                    comm.CommandText = "SELECT IndividualID FROM Individuals ORDER BY IndividualID"
                    Dim R As OleDbDataReader
                    R = comm.ExecuteReader
                    If Not R.IsClosed Then
                        If R.HasRows Then
                            While R.Read
                                lngPersonnr += 1
                                If lngPersonnr < R(0) Then
                                    lngResult = lngPersonnr
                                    Exit While
                                End If
                            End While
                        Else
                            lngResult = 1
                        End If
                        R.Close()
                    End If
                    comm.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetFreePersonnr")
            End Try
            conn.Dispose()
            ' With no gap, the next ID follows the last one counted: IDs 1, 2, 3 give 4. A failed
            ' connection leaves both values at 0, so 0 is returned.
            If lngResult = 0 And lngPersonnr > 0 Then
                lngResult = lngPersonnr + 1
            End If
        End If
        Return lngResult
    End Function
    ''' <summary>
    ''' Fills the given controls with one person's stored data. Only non-null columns are written,
    ''' so a control keeps its current text when its column is null or no row is found.
    ''' </summary>
    Private Sub GetInfo(ByVal strConn As String, ByVal lngPersonnr As Int64, ByRef txtFirstName As TextBox, ByRef txtLastName As TextBox, ByRef optMale As RadioButton, _
                       ByRef optFemale As RadioButton, ByRef txtBirthDate As TextBox, ByRef txtBaptismDate As TextBox, ByRef txtBirthPlace As TextBox, ByRef txtBirthComment As TextBox, ByRef txtBirthSource As TextBox)
        If Len(strConn) > 0 Then
            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim comm As New OleDbCommand
                    comm.Connection = conn
                    ' The LEFT JOINs keep the person's row even without a note or a birth source.
                    ' If Notes holds several rows for the person, only the first joined row is
                    ' read below.
                    comm.CommandText = "SELECT * FROM ((Individuals p LEFT JOIN Notes n ON p.IndividualID = n.IndividualID) LEFT JOIN Sources s1 ON p.BirthSource = s1.ID) WHERE p.IndividualID = " & lngPersonnr.ToString
                    Dim R As OleDbDataReader
                    R = comm.ExecuteReader
                    If Not R.IsClosed Then
                        If R.HasRows Then
                            R.Read()
                            If Not IsDBNull(R.Item("FirstName")) Then
                                txtFirstName.Text = R.Item("FirstName").ToString
                            End If
                            If Not IsDBNull(R.Item("LastName")) Then
                                txtLastName.Text = R.Item("LastName").ToString
                            End If
                            ' Only "M" or "F" checks a radio button. Any other value leaves both
                            ' buttons as they were.
                            If Not IsDBNull(R.Item("Gender")) Then
                                If R.Item("Gender") = "M" Then
                                    optMale.Checked = True
                                ElseIf R.Item("Gender") = "F" Then
                                    optFemale.Checked = True
                                End If
                            End If
                            If Not IsDBNull(R.Item("BirthDate")) Then
                                txtBirthDate.Text = R.Item("BirthDate").ToString
                            End If
                            If Not IsDBNull(R.Item("BaptismDate")) Then
                                txtBaptismDate.Text = R.Item("BaptismDate").ToString
                            End If
                            If Not IsDBNull(R.Item("BirthPlace")) Then
                                txtBirthPlace.Text = R.Item("BirthPlace").ToString
                            End If
                            If Not IsDBNull(R.Item("BirthComment")) Then
                                txtBirthComment.Text = R.Item("BirthComment").ToString
                            End If
                            ' The birth source's title comes from the joined Sources row under the
                            ' alias s1 and is read by that qualified column name.
                            If Not IsDBNull(R.Item("s1.Title")) Then
                                txtBirthSource.Text = R.Item("s1.Title").ToString
                            End If
                        End If
                        R.Close()
                    End If
                    comm.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetInfo")
            End Try
            conn.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Returns the last name of the proband or the spouse, whichever has the given gender. A
    ''' patronymic-looking name (ending in "son") is returned only when the birth date falls after
    ''' the My.Settings.Patronymikon cutoff.
    ''' </summary>
    Private Function GetLastNameByParent(ByVal strConn As String, ByVal lngProband As Int64, ByVal lngSpouse As Int64, ByVal strSex As String) As String
        Dim strResult As String = ""
        If Len(strConn) > 0 Then
            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim comm As New OleDbCommand
                    comm.Connection = conn
                    ' Both IDs are concatenated into the SQL, while the gender goes in as two
                    ' positional parameters with the same value. If both people match, only the
                    ' first row read is used, and without ORDER BY that row is not fixed.
                    comm.CommandText = "SELECT BirthDate, LastName FROM Individuals WHERE (Gender = @Gender1 AND IndividualID = " & lngProband.ToString & ") OR ( Gender = @Gender2 AND IndividualID = " & lngSpouse.ToString & ")"
                    ' If replaces a Nothing gender with an empty string, so the parameter is never
                    ' given a null value.
                    comm.Parameters.Add(New OleDbParameter("Gender1", If(strSex, "")))
                    comm.Parameters.Add(New OleDbParameter("Gender2", If(strSex, "")))
                    Dim R As OleDbDataReader
                    R = comm.ExecuteReader
                    If Not R.IsClosed Then
                        If R.HasRows Then
                            R.Read()
                            Dim dtmBirthDate As Date
                            Dim strBirthDate As String = ""
                            If Not IsDBNull(R("BirthDate")) Then
                                ' A bare year of 3 to 5 characters is padded to a full date so
                                ' TryParse can read it: "1850" becomes "1850-01-01". Shorter or
                                ' longer values are parsed as they are.
                                If Len(R("BirthDate")) > 2 AndAlso Len(R("BirthDate")) < 6 Then
                                    strBirthDate = R("BirthDate").ToString & "-01-01"
                                Else
                                    strBirthDate = R("BirthDate").ToString
                                End If
                            End If
                            ' On failure TryParse leaves dtmBirthDate at Date.MinValue, which is never later
                            ' than the cutoff. Parsing follows the current culture.
                            Date.TryParse(strBirthDate, dtmBirthDate)
                            If Not IsDBNull(R("LastName")) Then
                                ' dtmBirthDate is already a Date, so IsDate(dtmBirthDate) is always True, and the date
                                ' test comes down to a non-null birth date parsed later than the
                                ' cutoff. A name not ending in "son" is kept whatever the date. A
                                ' name ending in "son" is kept only for a parent born after the
                                ' cutoff: "Lind" is always returned, "Karlsson" only after the
                                ' cutoff. EndsWith is case-sensitive.
                                If (Not IsDBNull(R("BirthDate")) AndAlso IsDate(dtmBirthDate) AndAlso dtmBirthDate > My.Settings.Patronymikon) Or Not (R("LastName").ToString.EndsWith("son")) Then
                                    strResult = R("LastName").ToString
                                End If
                            End If
                        End If
                        R.Close()
                    End If
                    comm.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetLastNameByFather")
            End Try
            conn.Dispose()
        End If
        Return strResult
    End Function
    ''' <summary>
    ''' Returns the person's stored last name only when a birth date is present, readable as a date
    ''' and later than the My.Settings.Patronymikon cutoff. Otherwise it returns an empty string.
    ''' </summary>
    Private Function GetLastNameOfChild(ByVal strConn As String, ByVal lngProband As Int64) As String
        Dim strResult As String = ""
        If Len(strConn) > 0 Then
            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim comm As New OleDbCommand
                    comm.Connection = conn
                    comm.CommandText = "SELECT BirthDate, LastName FROM Individuals WHERE IndividualID = " & lngProband.ToString
                    Dim R As OleDbDataReader
                    R = comm.ExecuteReader
                    If Not R.IsClosed Then
                        If R.HasRows Then
                            R.Read()
                            ' AndAlso stops at the first failing test, so CDate only runs on a
                            ' non-null value that IsDate has accepted and cannot throw on an
                            ' unparsable date. Unlike GetLastNameByParent, a bare year is not
                            ' padded first.
                            If Not IsDBNull(R("BirthDate")) AndAlso IsDate(R("BirthDate")) AndAlso CDate(R("BirthDate")) > My.Settings.Patronymikon AndAlso Not IsDBNull(R("LastName")) Then
                                strResult = R("LastName").ToString
                            End If
                        End If
                        R.Close()
                    End If
                    comm.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetLastNameOfChild")
            End Try
            conn.Dispose()
        End If
        Return strResult
    End Function
    ''' <summary>
    ''' Returns the proband's own ID if the proband is male. Otherwise it returns a male member of
    ''' the proband's latest family, the one with the highest SortOrder, or 0 if none exists.
    ''' </summary>
    Private Function GetLatestMaleSpouse(ByVal strConn As String, ByVal lngProband As Int64) As Int64
        Dim lngResult As Int64 = 0
        If Len(strConn) > 0 Then
            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim comm As New OleDbCommand
                    comm.Connection = conn
                    comm.CommandText = "SELECT IndividualID FROM Individuals WHERE IndividualID = " & lngProband.ToString & " AND Gender = 'M'"
                    Dim R As OleDbDataReader
                    R = comm.ExecuteReader
                    If Not R.IsClosed Then
                        If R.HasRows Then
                            R.Read()
                            lngResult = lngProband
                        End If
                        R.Close()
                    End If
                    ' The same command object is reused with new SQL. This works only because the
                    ' first reader was closed above.
                    If lngResult = 0 Then
                        ' From the inside out, MAX finds the proband's highest SortOrder, the next
                        ' subquery turns it into the FamilyID or FamilyIDs with that order, and
                        ' the outer query keeps the male members of those families.
                        comm.CommandText = "SELECT IndividualID FROM Individuals WHERE IndividualID IN (SELECT IndividualID FROM Families WHERE FamilyID IN (SELECT FamilyID FROM [Families] WHERE IndividualID = " & lngProband & " AND SortOrder = (SELECT MAX(SortOrder) FROM Families WHERE IndividualID = " & lngProband.ToString & "))) AND Gender = 'M'"
                        R = comm.ExecuteReader
                        If Not R.IsClosed Then
                            If R.HasRows Then
                                R.Read()
                                If Not IsDBNull(R(0)) Then
                                    lngResult = R(0)
                                End If
                            End If
                            R.Close()
                        End If
                    End If
                    comm.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetLatestMaleSpouse")
            End Try
            conn.Dispose()
        End If
        Return lngResult
    End Function
    ''' <summary>
    ''' Returns the ID of one member of the family in which the person is listed as a child, or 0
    ''' when there is none.
    ''' </summary>
    Private Function GetParent(ByVal strConn As String, ByVal lngPersonnr As Int64) As Int64
        Dim lngResult As Int64 = 0
        If Len(strConn) > 0 Then
            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim comm As New OleDbCommand
                    comm.Connection = conn
                    ' The = subquery expects at most one Children row for the person; more than
                    ' one makes the query fail, which shows a message box and returns 0. Without
                    ' ORDER BY, the query does not fix which parent is returned.
                    comm.CommandText = "SELECT IndividualID FROM Individuals WHERE IndividualID IN(SELECT IndividualID FROM Families WHERE FamilyID = (SELECT FamilyID FROM Children WHERE IndividualID = " & lngPersonnr.ToString & "))"
                    Dim R As OleDbDataReader
                    R = comm.ExecuteReader
                    If Not R.IsClosed Then
                        If R.HasRows Then
                            R.Read()
                            If Not IsDBNull(R.Item("IndividualID")) Then
                                lngResult = R.Item("IndividualID")
                            End If
                        End If
                        R.Close()
                    End If
                    comm.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetParent")
            End Try
            conn.Dispose()
        End If
        Return lngResult
    End Function
    ''' <summary>
    ''' Returns the FamilyID of the family in which the person is listed as a child.
    ''' </summary>
    Private Function GetParentFamilyNumber(ByVal strConn As String, ByVal lngPersonnr As Int64) As Int32
        Dim intResult As Int32
        If Len(strConn) > 0 Then
            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim comm As New OleDbCommand
                    comm.Connection = conn
                    ' Only the first family is read. intResult starts at 0, which is returned when
                    ' the person is not a child in any family.
                    comm.CommandText = "SELECT FamilyID FROM Children WHERE IndividualID = " & lngPersonnr.ToString
                    Dim R As OleDbDataReader
                    R = comm.ExecuteReader
                    If Not R.IsClosed Then
                        If R.HasRows Then
                            R.Read()
                            If Not IsDBNull(R(0)) Then
                                intResult = R(0)
                            End If
                        End If
                        R.Close()
                    End If
                    comm.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetParentFamilyNumber")
            End Try
            conn.Dispose()
        End If
        Return intResult
    End Function
    ''' <summary>
    ''' Builds a notice listing the names of the people already recorded as the person's parents,
    ''' one per line. It returns an empty string when there are none.
    ''' </summary>
    Private Function GetParents(ByVal strConn As String, ByVal lngPersonnr As Int64) As String
        Dim strResult As String = ""
        If Len(strConn) > 0 Then
            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim comm As New OleDbCommand
                    comm.Connection = conn
                    comm.CommandText = "SELECT FirstName, LastName FROM Individuals WHERE IndividualID IN (SELECT IndividualID FROM Families WHERE FamilyID = (SELECT FamilyID FROM Children WHERE IndividualID = " & lngPersonnr.ToString & "))"
                    Dim R As OleDbDataReader
                    R = comm.ExecuteReader
                    If Not R.IsClosed Then
                        If R.HasRows Then
                            Dim strNames As String = ""
                            ' intCount starts at 0 by default and ends as the number of parent
                            ' rows read.
                            Dim intCount As Int32
                            While R.Read
                                If Not IsDBNull(R("FirstName")) Then
                                    strNames &= R("FirstName").ToString & " "
                                End If
                                If Not IsDBNull(R("LastName")) Then
                                    strNames &= R("LastName").ToString
                                End If
                                ' Trim removes the space left after a first name when the last
                                ' name is null, and each parent then gets its own line.
                                strNames = strNames.Trim & vbCrLf
                                intCount += 1
                            End While
                            ' The heading is chosen by count, one parent or two. Three or more
                            ' rows match neither case, so the result stays empty.
                            If intCount = 1 Then
                                strResult = "Det finns redan en förälder:" & vbCrLf & strNames
                            ElseIf intCount = 2 Then
                                strResult = "Det finns redan två föräldrar:" & vbCrLf & strNames
                            End If
                        End If
                        R.Close()
                    End If
                    comm.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetParents")
            End Try
            conn.Dispose()
        End If
        Return strResult
    End Function
End Class
