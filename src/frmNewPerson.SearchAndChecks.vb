' Database lookups and checks for the new-person form, all run against the Individuals and
' Families tables over OleDb. GetParentsFamilyNumber and HasFamily use a connection the caller has
' already opened and do nothing if it is not open. GetSex, ListParentAlternatives, Search and
' YearCheck each open, close and dispose their own connection from a connection string, and return
' early when that string is empty. Search and ListParentAlternatives fill a caller's ListView and
' store an IndividualID in each item's Tag. Any exception is shown in a message box titled with
' the method name, and the method then returns its default value.
Imports System.Data.OleDb
Imports System.Math
Imports Genealogen.modGeneral

Partial Public Class frmNewPerson
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds a family that contains both given individuals by joining two filtered copies of
    ''' Families on FamilyID. For example, if father 12 is in families 3 and 5 and mother 40 is in
    ''' family 5, the result is 5. Only the first matching row is read. The result stays 0 when
    ''' there is no shared family, the connection is not open, or the query throws.
    ''' </summary>
    Private Function GetParentsFamilyNumber(conn As OleDbConnection, lngFather As Long, lngMother As Long) As Integer

        Try

            If conn.State = ConnectionState.Open Then

                Dim cmd As OleDbCommand = New OleDbCommand
                cmd.Connection = conn
                cmd.CommandText =
                    "SELECT a.FamilyID " &
                    "FROM (SELECT f1.IndividualID, f1.FamilyID FROM [Families] f1 WHERE f1.IndividualID = " & lngFather.ToString & ") a, " &
                    "(SELECT f2.IndividualID, f2.FamilyID FROM [Families] f2 WHERE f2.IndividualID = " & lngMother.ToString & ") b " &
                    "WHERE a.FamilyID = b.FamilyID"

                Dim dtrRead As OleDbDataReader = cmd.ExecuteReader

                If Not dtrRead.IsClosed Then

                    If dtrRead.HasRows = True Then

                        dtrRead.Read()
                        If Not IsDBNull(dtrRead.Item(0)) Then
                            ' CInt converts the FamilyID value, which arrives as an object from
                            ' the reader.
                            GetParentsFamilyNumber = CInt(dtrRead.Item(0))
                        End If

                    End If

                    dtrRead.Close()

                End If

                cmd.Dispose()

            End If

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetParentsFamilyNumber")

        End Try

    End Function

#Region "Get sex of individual"

    ''' <summary>
    ''' Get the sex of the individual
    ''' </summary>
    ''' <param name="strConn">Connection string</param>
    ''' <param name="lngPersonnr">IndividualID</param>
    Private Function GetSex(strConn As String, lngPersonnr As Long) As String

        ' The empty string is returned when there is no connection string, no matching individual,
        ' a null Gender, or an error.
        GetSex = ""

        If Len(strConn) > 0 Then

            Dim conn As OleDbConnection = New OleDbConnection

            conn.ConnectionString = strConn

            Try

                conn.Open()

                If conn.State = ConnectionState.Open Then

                    Dim cmd As OleDbCommand = New OleDbCommand
                    cmd.Connection = conn
                    cmd.CommandText = "SELECT Gender FROM Individuals WHERE IndividualID = " & lngPersonnr.ToString

                    Dim dtrRead As OleDbDataReader = cmd.ExecuteReader

                    If Not dtrRead.IsClosed Then

                        If dtrRead.HasRows Then

                            dtrRead.Read()
                            If Not IsDBNull(dtrRead.Item("Gender")) Then
                                GetSex = dtrRead.Item("Gender").ToString
                            End If

                        End If

                        dtrRead.Close()

                    End If

                    cmd.Dispose()

                    conn.Close()

                End If

            Catch ex As Exception

                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetSex")

            End Try

            ' Dispose sits outside the Try, so the connection is released even after a caught
            ' exception has skipped the Close call above.
            conn.Dispose()

        End If

    End Function

#End Region

#Region "Check for family"

    ''' <summary>
    ''' Check whether the person has a family
    ''' </summary>
    ''' <param name="conn">Connection</param>
    Private Function HasFamily(conn As OleDbConnection, lngProband As Long) As Boolean

        ' The caller must pass an open connection. If it is closed, the result stays False without
        ' any query being run.
        HasFamily = False

        If conn.State = ConnectionState.Open Then

            Dim cmd As OleDbCommand = New OleDbCommand
            cmd.Connection = conn
            cmd.CommandText = "SELECT FamilyID FROM Families WHERE IndividualID = " & lngProband.ToString

            Dim dtrRead As OleDbDataReader = cmd.ExecuteReader

            If Not dtrRead.IsClosed Then

                ' True as soon as the proband has at least one Families row, whatever the
                ' FamilyID.
                HasFamily = dtrRead.HasRows

                dtrRead.Close()

            End If

            cmd.Dispose()

        End If

    End Function

#End Region

#Region "List parent alternatives"

    ''' <summary>
    ''' List parent alternatives
    ''' </summary>
    ''' <param name="strConn">Connection string</param>
    ''' <param name="lngProband">IndividualID of the proband</param>
    ''' <param name="lvw">Listview containing the alternatives</param>
    ''' <remarks>
    ''' Om personen är gift finns en post med partnerns namn och respektive taggarna
    ''' </remarks>
    Private Sub ListParentAlternatives(strConn As String, lngProband As Long, ByRef lvw As ListView)

        ' The list is cleared before the connection-string check, so an empty string leaves the
        ' list empty. Search does the opposite and keeps its old rows.
        lvw.Items.Clear()

        If Len(strConn) = 0 Then
            Exit Sub
        End If

        Dim conn As OleDbConnection = New OleDbConnection

        conn.ConnectionString = strConn

        Try

            conn.Open()

            If conn.State = ConnectionState.Open Then

                Dim cmd As OleDbCommand = New OleDbCommand
                cmd.Connection = conn
                cmd.CommandText = "SELECT FirstName, LastName FROM Individuals WHERE IndividualID = " & lngProband.ToString

                Dim dtrRead As OleDbDataReader = cmd.ExecuteReader()
                ' If the proband is not found, this stays empty, and every entry added below then
                ' starts with the bare " och " text.
                Dim strProbandName As String = ""
                Dim strSpouse As String = ""

                If Not dtrRead.IsClosed Then

                    If dtrRead.HasRows Then

                        'Hämta personens namn
                        dtrRead.Read()

                        If Not IsDBNull(dtrRead.Item("FirstName")) Then
                            strProbandName = dtrRead.Item("FirstName").ToString & " "
                        End If
                        If Not IsDBNull(dtrRead.Item("LastName")) Then
                            strProbandName = strProbandName & dtrRead.Item("LastName").ToString
                        End If
                        strProbandName = strProbandName.Trim
                        ' "Okänd" replaces the name when both name fields are null or blank.
                        If strProbandName = "" Then strProbandName = "Okänd"

                    End If

                    dtrRead.Close()

                End If

                'Hämta makans/makens namn
                cmd.CommandText =
                    "SELECT p.IndividualID, p.FirstName, p.LastName " &
                    "FROM Families f1, Families f2, Individuals p " &
                    "WHERE f1.FamilyID = f2.FamilyID " &
                    "AND f1.IndividualID = " & lngProband.ToString & " " &
                    "AND f1.IndividualID <> f2.IndividualID " &
                    "AND p.IndividualID = f2.IndividualID " &
                    "ORDER BY f1.SortOrder"

                ' The self-join on Families returns every other individual who shares any FamilyID
                ' with the proband, one row per shared family. The rows are ordered by the
                ' proband's own SortOrder in each family.
                dtrRead = cmd.ExecuteReader

                If Not dtrRead.IsClosed Then

                    If dtrRead.HasRows Then

                        Do While dtrRead.Read

                            ' Each partner row becomes one list entry whose Tag holds that
                            ' partner's IndividualID. A partner with no name appears as "Okänd".
                            strSpouse = ""
                            If Not IsDBNull(dtrRead.Item("FirstName")) Then
                                strSpouse = dtrRead.Item("FirstName").ToString & " "
                            End If
                            If Not IsDBNull(dtrRead.Item("LastName")) Then
                                strSpouse = strSpouse & dtrRead.Item("LastName").ToString
                            End If
                            strSpouse = strSpouse.Trim
                            If strSpouse = "" Then strSpouse = "Okänd"

                            'Lägg till namnet i listan
                            lvw.Items.Add(strProbandName & " och " & strSpouse).Tag = dtrRead.Item("IndividualID")

                        Loop

                    End If

                    dtrRead.Close()

                End If

                cmd.Dispose()

                ' After the connection is closed, a final entry with Tag 0 is appended for an
                ' unknown partner. It is added only when the connection opened and no exception
                ' occurred before this point.
                conn.Close()

                'Lägg till posten "Okänd"
                lvw.Items.Add(strProbandName & " och okänd").Tag = 0

            End If

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ListParentAlternatives")

        End Try

        conn.Dispose()

    End Sub

#End Region

#Region "Search"

    ''' <summary>
    ''' Search the individuals table for existing persons
    ''' </summary>
    Private Sub Search(strConn As String, strFirstName As String, strLastName As String, strBirthYear As String, ByRef lvw As ListView)

        ' Returning before the Clear leaves any earlier results in the list when there is no
        ' connection string.
        If Len(strConn) = 0 Then
            Exit Sub
        End If

        lvw.Items.Clear()

        Dim conn As OleDbConnection = New OleDbConnection

        conn.ConnectionString = strConn

        Try

            conn.Open()

            If conn.State = ConnectionState.Open Then

                Dim cmd As OleDbCommand = New OleDbCommand
                cmd.Connection = conn
                ' The "1 = 1" seed lets each filter be appended with " AND". With all three inputs
                ' empty, every individual is returned.
                Dim strSQLWhere As String = "1 = 1"

                ' OleDb binds "?" placeholders by position, not by the parameter names. Each
                ' clause and its parameter are therefore appended together in the same order. For
                ' first name "An" and birth year "1850", the filter becomes "FirstName LIKE ? AND
                ' BirthDate LIKE ?" with values "%An%" and "%1850%".
                If Len(strFirstName) > 0 Then
                    strSQLWhere = strSQLWhere & " AND FirstName LIKE ?"
                    cmd.Parameters.AddWithValue("@FirstName", "%" & strFirstName & "%")
                End If
                If Len(strLastName) > 0 Then
                    strSQLWhere = strSQLWhere & " AND LastName LIKE ?"
                    cmd.Parameters.AddWithValue("@LastName", "%" & strLastName & "%")
                End If
                ' The year is matched as a substring of BirthDate's text, so "18" also matches any
                ' birth date containing those digits.
                If Len(strBirthYear) > 0 Then
                    strSQLWhere = strSQLWhere & " AND BirthDate LIKE ?"
                    cmd.Parameters.AddWithValue("@BirthDate", "%" & strBirthYear & "%")
                End If

                cmd.CommandText = "SELECT * FROM Individuals WHERE " & strSQLWhere & " ORDER BY FirstName, LastName"

                Dim dtrRead As OleDbDataReader = cmd.ExecuteReader

                If Not dtrRead.IsClosed Then

                    Dim ListItem As ListViewItem

                    If dtrRead.HasRows Then

                        ' Each row adds one item: first name as the item text, IndividualID in the
                        ' Tag, then last name, birth date and birth place as subitems. Null fields
                        ' become "" so the subitem columns stay aligned.
                        Do While dtrRead.Read

                            'Förnamn
                            If Not IsDBNull(dtrRead.Item("FirstName")) Then
                                ListItem = lvw.Items.Add(dtrRead.Item("FirstName").ToString)
                            Else
                                ListItem = lvw.Items.Add("")
                            End If
                            'IndividualID
                            ListItem.Tag = dtrRead.Item("IndividualID")
                            'Efternamn
                            If Not IsDBNull(dtrRead.Item("LastName")) Then
                                ListItem.SubItems.Add(dtrRead.Item("LastName").ToString)
                            Else
                                ListItem.SubItems.Add("")
                            End If
                            'Födelsedatum
                            If Not IsDBNull(dtrRead.Item("BirthDate")) Then
                                ListItem.SubItems.Add(dtrRead.Item("BirthDate").ToString)
                            Else
                                ListItem.SubItems.Add("")
                            End If
                            'Födelseort
                            If Not IsDBNull(dtrRead.Item("BirthPlace")) Then
                                ListItem.SubItems.Add(dtrRead.Item("BirthPlace").ToString)
                            Else
                                ListItem.SubItems.Add("")
                            End If

                        Loop

                    End If

                    dtrRead.Close()

                End If

                cmd.Dispose()

                conn.Close()

            End If

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Search")

        End Try

        conn.Dispose()

    End Sub

#End Region

#Region "Functions check year"

    ''' <summary>
    ''' Check according to year rules
    ''' </summary>
    ''' <param name="strConn">Connection string</param>
    ''' <param name="lngProband">IndividualID of the proband</param>
    ''' <param name="Relation">Relation</param>
    ''' <returns>empty or error text</returns>
    Private Function YearCheck(strConn As String, lngProband As Long, Relation As RELATIONS, strBirthDateNewPerson As String, strDeathDateNewPerson As String) As String

        ' The empty string means either that no rule was broken or that there was too little data
        ' to check. Otherwise the text of the last failing rule is returned.
        YearCheck = ""

        If Len(strConn) = 0 Then
            Exit Function
        End If

        Dim conn As OleDbConnection = New OleDbConnection

        conn.ConnectionString = strConn

        Try

            conn.Open()

            If conn.State = ConnectionState.Open Then

                Dim cmd As OleDbCommand = New OleDbCommand
                cmd.Connection = conn
                cmd.CommandText = "SELECT BirthDate, DeathDate FROM Individuals WHERE IndividualID = " & lngProband.ToString

                Dim dtrRead As OleDbDataReader = cmd.ExecuteReader

                If Not dtrRead.IsClosed Then

                    ' If the proband does not exist, no check runs and the result stays empty.
                    If dtrRead.HasRows Then

                        Dim strProbandBirthDate As String = ""
                        Dim strProbandDeathDate As String = ""

                        dtrRead.Read()

                        If Not IsDBNull(dtrRead.Item("BirthDate")) Then
                            strProbandBirthDate = dtrRead.Item("BirthDate").ToString
                        End If
                        If Not IsDBNull(dtrRead.Item("DeathDate")) Then
                            strProbandDeathDate = dtrRead.Item("DeathDate").ToString
                        End If

                        ' For Son and Dotter the proband is the parent. For Far and Mor the
                        ' proband is the child. Any other relation skips all checks.
                        Select Case Relation

                            Case RELATIONS.Son, RELATIONS.Dotter

                                'Check that the new person is at least 16 years (192 months) younger than the proband
                                If Not String.IsNullOrEmpty(strProbandBirthDate) AndAlso Not String.IsNullOrEmpty(strBirthDateNewPerson) AndAlso
                                    IsDate(strProbandBirthDate) AndAlso IsDate(strBirthDateNewPerson) Then

                                    ' DateDiff by month counts calendar-month boundaries crossed,
                                    ' not whole months. A parent born 31 Dec 1900 and a child born
                                    ' 1 Dec 1916 give 192 and pass. A child born 30 Nov 1916 gives
                                    ' 191 and is reported.
                                    If DateDiff(DateInterval.Month, CDate(strProbandBirthDate), CDate(strBirthDateNewPerson)) < 192 Then
                                        YearCheck = "Det skiljer mindre än " & 16 _
                                            & " år mellan förälder och barn."
                                    End If

                                End If
                                ' YearCheck holds a single string, so when both rules fail the
                                ' death message here replaces the age-gap message.
                                If Not String.IsNullOrEmpty(strProbandDeathDate) AndAlso Not String.IsNullOrEmpty(strBirthDateNewPerson) AndAlso
                                    IsDate(strProbandDeathDate) AndAlso IsDate(strBirthDateNewPerson) Then

                                    ' The death check runs also after the birth comparison. A
                                    ' birth in the same month as the death gives 0 and passes; a
                                    ' birth in the next month gives 1 and is reported.
                                    If DateDiff(DateInterval.Month, CDate(strProbandDeathDate), CDate(strBirthDateNewPerson)) > 0 Then
                                        YearCheck = "Barnets födelsedatum är efter förälderns dödsdatum."
                                    End If

                                End If

                            Case RELATIONS.Far, RELATIONS.Mor

                                'Check that proband is at least 16 years (192 months) younger than the new person
                                If Not String.IsNullOrEmpty(strProbandBirthDate) AndAlso Not String.IsNullOrEmpty(strBirthDateNewPerson) AndAlso
                                    IsDate(strProbandBirthDate) AndAlso IsDate(strBirthDateNewPerson) Then

                                    ' The arguments are swapped compared with the child case
                                    ' because the new person is now the parent. The interval runs
                                    ' from the new person's birth to the proband's birth and must
                                    ' reach 192 months.
                                    If DateDiff(DateInterval.Month, CDate(strBirthDateNewPerson), CDate(strProbandBirthDate)) < 192 Then
                                        YearCheck = "Det skiljer mindre än " & 16 & " år mellan förälder och barn."
                                    End If

                                End If
                                ' The same month rule applies as in the child case: a proband born
                                ' in the month of the new person's death gives 0 and passes, while
                                ' a birth in the following month gives 1 and is reported.
                                If Not String.IsNullOrEmpty(strProbandBirthDate) AndAlso Not String.IsNullOrEmpty(strDeathDateNewPerson) AndAlso
                                    IsDate(strProbandBirthDate) AndAlso IsDate(strDeathDateNewPerson) Then

                                    'Check that proband is born before death of orginator
                                    If DateDiff(DateInterval.Month, CDate(strDeathDateNewPerson), CDate(strProbandBirthDate)) > 0 Then
                                        YearCheck = "Barnets födelsedatum är efter förälderns dödsdatum."
                                    End If

                                End If

                        End Select

                    End If

                    dtrRead.Close()

                End If

                cmd.Dispose()

                conn.Close()

            End If

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "YearCheck")

        End Try

        ' Dispose runs after the Try, so it is reached even when an exception skipped the Close.
        conn.Dispose()

    End Function

#End Region

End Class
