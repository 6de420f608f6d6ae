' Helpers for a Jet (Access) database reached through OLE DB: they create database files and their
' tables, inspect the schema, hand out free family and source numbers, delete a person with the
' rows linked to that person, and convert source text columns into numeric source IDs. Most public
' members take a connection string and open and close their own connection. The private helpers
' and the source lookups take a connection the caller has already opened; they do nothing, or
' return a default, when it is not open. DeletePerson holds one connection open while the private
' helpers reuse it, and TableExists opens a second connection for each check. Many members catch
' exceptions and show them in a MsgBox instead of rethrowing, so the caller gets False, 0 or an
' empty string after a failure.
Option Explicit On
Imports System.Data.OleDb

Module modDatabase
    ''' <summary>
    ''' Returns true if children of the FamilyID exists.
    ''' </summary>
    ''' <param name="conn">Connection to the database</param>
    ''' <param name="intFamiljenr">FamilyID to check if children exists.</param>
    ''' <returns>True if children exists.</returns>
    ''' <remarks>Requires an open connection.</remarks>
    Private Function ChildrenExists(ByVal conn As OleDbConnection, ByVal intFamiljenr As Integer) As Boolean
        ' Stays False when the connection is not open, so a closed connection reads the same as
        ' "no children".
        Dim bolResult As Boolean = False

        If conn.State = ConnectionState.Open Then
            Dim com As New OleDbCommand() With {.Connection = conn}
            ' Only the presence of a matching row matters, not how many there are; the FamilyID is
            ' written into the SQL as a number literal.
            com.CommandText = "SELECT FamilyID FROM Children WHERE FamilyID = " & CStr(intFamiljenr)
            Dim r As OleDbDataReader = com.ExecuteReader
            If r.IsClosed = False Then
                ' HasRows is True as soon as at least one Children row carries this FamilyID.
                bolResult = r.HasRows
                r.Close()
            End If
            com.Dispose()
        End If

        Return bolResult
    End Function
    ''' <summary>
    ''' Reads at most one row of the table so that Fill builds the DataTable's columns from the
    ''' table's schema, then looks up the column name among them. There is no Catch, so a failure to
    ''' open, or a missing table, reaches the caller; the Finally still disposes the connection.
    ''' </summary>
    Public Function ColumnExist(strConn As String, strTable As String, strColumn As String) As Boolean
        Dim bolResult As Boolean = False
        Dim conn As New OleDbConnection(strConn)

        Try
            conn.Open()
            If conn.State = ConnectionState.Open Then
                Dim tabel As New DataTable
                ' The table name is put inside square brackets so that names with spaces or
                ' reserved words still parse in Jet SQL.
                Dim SelectStr As String = "SELECT TOP 1 * FROM [" & strTable & "]"
                Dim objADP As New OleDbDataAdapter(SelectStr, conn)

                objADP.Fill(tabel)

                ' IndexOf gives -1 when no column of that name is present, which is the only case
                ' that leaves the result False.
                If tabel.Columns.IndexOf(strColumn) = -1 Then
                    bolResult = False
                Else
                    bolResult = True
                End If

                objADP.Dispose()
                tabel.Dispose()

                conn.Close()
            End If
        Finally
            conn.Dispose()
        End Try

        Return bolResult
    End Function
    ''' <summary>
    ''' ADOX's Catalog.Create writes a new, empty database file, with intVersion passed unchanged as
    ''' the Jet engine type. Each listed table is then made through CreateTable only if TableExists
    ''' does not already find it.
    ''' </summary>
    Public Sub CreateDatabase(strFile As String, intVersion As Integer, Optional bolUseLongID As Boolean = False)

        Try
            Dim cat As New ADOX.Catalog
            cat.Create("Provider= Microsoft.Jet.OLEDB.4.0;Data source=" & strFile & ";Jet OLEDB:Engine Type=" & CStr(intVersion))

            Dim strConn As String = "Provider= Microsoft.Jet.OLEDB.4.0;Data source=" & strFile & ";"
            ' Every name here needs a matching Case in CreateTable; a name without one passes the
            ' existence check and then creates nothing, with no message.
            For Each strTable In {"Children", "Families", "Homesteads", "Images", "Individuals", "Lineage", "Marriages", "MarriageNotes", "Memo", "Notes", "Notis",
                              "Residences", "Settings", "Soldiers", "Sources", "Tags", "TagsIndividuals"}
                ' TableExists and CreateTable each open and close a connection of their own, so
                ' this loop opens the new file twice for every missing table.
                If TableExists(strConn, strTable) = False Then CreateTable(strConn, strTable)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CreateDatabase")
        End Try

    End Sub
    ''' <summary>
    ''' Creates the file in the same way as CreateDatabase and then adds the five relative tables,
    ''' which all share one layout defined in CreateTableCousins.
    ''' </summary>
    Public Sub CreateDatabaseCousins(strFile As String, intVersion As Integer)

        Try
            Dim cat As New ADOX.Catalog
            cat.Create("Provider= Microsoft.Jet.OLEDB.4.0;Data source=" & strFile & ";Jet OLEDB:Engine Type=" & CStr(intVersion))

            ' The tables are created through the string that GetConnectionStringCousins(True)
            ' returns, not through one built from strFile, so whether they land in the new file
            ' depends on that string.
            Dim strConn As String = GetConnectionStringCousins(True)
            For Each strTable In {"Cousins", "FourthCousins", "SecondCousins", "Siblings", "ThirdCousins"}
                If TableExists(strConn, strTable) = False Then CreateTableCousins(strConn, strTable)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CreateDatabaseCousins")
        End Try

    End Sub
    ''' <summary>
    ''' Builds the CREATE statement for one known table name and runs it. Open is outside any Try,
    ''' so a connection failure reaches the caller. An unknown name leaves CommandText empty and
    ''' nothing runs.
    ''' </summary>
    Public Sub CreateTable(strConn As String, strTable As String)
        Dim conn As New OleDbConnection
        Dim com As OleDbCommand

        conn.ConnectionString = strConn

        conn.Open()

        If conn.State = ConnectionState.Open Then
            com = New OleDbCommand
            com.Connection = conn
            ' For Children and Families the table and their first index are created inside the
            ' Case, and the second CREATE INDEX is left in CommandText for the shared execute
            ' below. Only that last statement is covered by the OleDbException handler.
            Select Case strTable
                Case "Children"
                    ' IndividualID is Double and FamilyID is int in every table here, so joins
                    ' between tables compare values of the same type.
                    com.CommandText = "CREATE TABLE [" & strTable & "] (FamilyID int, SortOrder int, IndividualID Double)"
                    com.ExecuteNonQuery()
                    com.CommandText = "CREATE INDEX ChildrenIndividualIndex ON [" & strTable & "] (IndividualID)"
                    com.ExecuteNonQuery()
                    com.CommandText = "CREATE INDEX ChildrenFamilyIndex ON [" & strTable & "] (FamilyID)"
                Case "Families"
                    com.CommandText = "CREATE TABLE [" & strTable & "] (IndividualID Double, SortOrder int, FamilyID int)"
                    com.ExecuteNonQuery()
                    com.CommandText = "CREATE INDEX FamiliesIndividualIndex ON [" & strTable & "] (IndividualID)"
                    com.ExecuteNonQuery()
                    com.CommandText = "CREATE INDEX FamiliesFamilyIndex ON [" & strTable & "] (FamilyID)"
                Case "Homesteads"
                    com.CommandText = "CREATE TABLE [" & strTable & "] (IndividualID Double, SortOrder int, Homestead nvarchar(50) WITH Compression, Mantal nvarchar(50) WITH Compression, Period nvarchar(50) WITH Compression)"
                Case "Images"
                    com.CommandText = "CREATE TABLE [" & strTable & "] (IndividualID Double, SortOrder int, ImageFile nvarchar(255) WITH Compression, ImageCaption nvarchar(255) WITH Compression)"
                Case "Individuals"
                    ' Dates are kept as text of up to 20 characters, not as date columns, while
                    ' BirthSource and DeathSource are int columns that refer to Sources.ID.
                    com.CommandText = "CREATE TABLE [" & strTable & "] (IndividualID Double PRIMARY KEY, Gender nvarchar(1) WITH Compression, FirstName nvarchar(50) WITH Compression, LastName nvarchar(50) WITH Compression, BirthDate nvarchar(20) WITH Compression, BaptismDate nvarchar(20) WITH Compression, BirthPlace nvarchar(200) WITH Compression, BirthComment nvarchar(100) WITH Compression, BirthSource int, DeathDate nvarchar(20) WITH Compression, BurialDate nvarchar(20) WITH Compression, DeathPlace nvarchar(200) WITH Compression, DeathCause nvarchar(100) WITH Compression, DeathComment nvarchar(100) WITH Compression, DeathSource int, Occupation nvarchar(100) WITH Compression, Title nvarchar(100) WITH Compression)"
                Case "Lineage"
                    com.CommandText = "CREATE TABLE [" & strTable & "] (IndividualID Double)"
                Case "Marriages"
                    com.CommandText = "CREATE TABLE [" & strTable & "] (FamilyID int PRIMARY KEY, MarriageDate nvarchar(20) WITH Compression, MarriagePlace nvarchar(100) WITH Compression, MarriageNote nvarchar(200) WITH Compression, MarriageSource int, EngagementDate nvarchar(20) WITH Compression, EngagementPlace nvarchar(200) WITH Compression, Banns nvarchar(100) WITH Compression, DivorceDate nvarchar(25) WITH Compression)"
                Case "MarriageNotes"
                    com.CommandText = "CREATE TABLE [" & strTable & "] (FamilyID int, Description LONGTEXT WITH Compression)"
                Case "Memo"
                    com.CommandText = "CREATE TABLE [" & strTable & "] (IndividualID Double PRIMARY KEY, Beskrivning LONGTEXT WITH Compression)"
                Case "Notes"
                    com.CommandText = "CREATE TABLE [" & strTable & "] (IndividualID Double PRIMARY KEY, Description LONGTEXT WITH Compression)"
                Case "Notis"
                    com.CommandText = "CREATE TABLE [" & strTable & "] (IndividualID Double, SortOrder int, Notis nvarchar(100) WITH Compression)"
                Case "Residences"
                    com.CommandText = "CREATE TABLE [" & strTable & "] (IndividualID Double, Residence nvarchar(200) WITH Compression, ResidenceDate nvarchar(50) WITH Compression)"
                Case "Settings"
                    ' Settings is keyed by its text name, so inserting the same setting twice
                    ' fails on the primary key.
                    com.CommandText = "CREATE TABLE [" & strTable & "] (Setting nvarchar(100) WITH Compression PRIMARY KEY, SettingValue nvarchar(100) WITH Compression)"
                Case "Soldiers"
                    com.CommandText = "CREATE TABLE [" & strTable & "] (IndividualID Double, SortOrder int, Regiment nvarchar(50) WITH Compression, Company nvarchar(50) WITH Compression, Squad nvarchar(50) WITH Compression, SquadNumber nvarchar(50) WITH Compression, Title nvarchar(50) WITH Compression, Recruited nvarchar(50) WITH Compression, Discharged nvarchar(50) WITH Compression)"
                Case "Sources"
                    com.CommandText = "CREATE TABLE [" & strTable & "] (ID int PRIMARY KEY, Xref nvarchar(50) WITH Compression, Title nvarchar(200) WITH Compression)"
                Case "Tags"
                    ' COUNTER makes TagID an autonumber that Jet fills in on insert, unlike
                    ' Sources.ID, which callers number through GetFreeSourceID.
                    com.CommandText = "CREATE TABLE [" & strTable & "] (TagID COUNTER PRIMARY KEY, Description nvarchar(50) WITH Compression)"
                Case "TagsIndividuals"
                    com.CommandText = "CREATE TABLE [" & strTable & "] (TagID int, IndividualID Double)"
            End Select
            Try
                ' Len guards the unknown-name case, where no CommandText was set.
                If Len(com.CommandText) > 0 Then com.ExecuteNonQuery()
            Catch ex As OleDbException
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CreateTable")
            End Try
            com.Dispose()
            conn.Close()
        End If

        conn.Dispose()
    End Sub
    ''' <summary>
    ''' Makes the tables that frmParishes lists. Counties gets the counties of frmParishes' county
    ''' list with their county codes; the parish and municipality registers are not shipped.
    ''' </summary>
    Public Sub CreateTableParishes(strConn As String)
        Dim conn As New OleDbConnection
        Dim com As OleDbCommand

        conn.ConnectionString = strConn

        conn.Open()

        If conn.State = ConnectionState.Open Then
            com = New OleDbCommand
            com.Connection = conn
            Try
                ' Code columns are sized to the code lengths the three tables hold: six characters
                ' for parishes, four for municipalities, two for counties.
                com.CommandText = "CREATE TABLE [Parishes] (Code nvarchar(6) WITH Compression, Parish nvarchar(100) WITH Compression)"
                com.ExecuteNonQuery()
                com.CommandText = "CREATE TABLE [Municipalities] (Code nvarchar(4) WITH Compression, Municipality nvarchar(100) WITH Compression)"
                com.ExecuteNonQuery()
                com.CommandText = "CREATE TABLE [Counties] (Code nvarchar(2) WITH Compression, County nvarchar(100) WITH Compression)"
                com.ExecuteNonQuery()
                ' OLE DB binds ? placeholders by position, so the parameters must be added in
                ' Code, County order; the @ names are only labels.
                com.CommandText = "INSERT INTO [Counties] (Code, County) VALUES (?, ?)"
                For Each strCounty In {"01 Stockholms län", "03 Uppsala län", "04 Södermanlands län", "05 Östergötlands län", "06 Jönköpings län",
                                       "07 Kronobergs län", "08 Kalmar län", "09 Gotlands län", "10 Blekinge län", "11 Kristianstads län",
                                       "12 Malmöhus län", "13 Hallands län", "14 Göteborgs och Bohus län", "15 Älvsborgs län", "16 Skaraborgs län",
                                       "17 Värmlands län", "18 Örebro län", "19 Västmanlands län", "20 Kopparbergs län", "21 Gävleborgs län",
                                       "22 Västernorrlands län", "23 Jämtlands län", "24 Västerbottens län", "25 Norrbottens län"}
                    ' Clearing the collection on each pass stops the parameters from an earlier
                    ' county piling up on the reused command.
                    com.Parameters.Clear()
                    ' Each entry is a two-digit code, a space and a name; for "01 Stockholms län"
                    ' the code is Substring(0, 2) = "01" and the name is Substring(3) =
                    ' "Stockholms län", skipping the space.
                    com.Parameters.AddWithValue("@Code", strCounty.Substring(0, 2))
                    com.Parameters.AddWithValue("@County", strCounty.Substring(3))
                    com.ExecuteNonQuery()
                Next
            Catch ex As OleDbException
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CreateTableParishes")
            End Try
            com.Dispose()
            conn.Close()
        End If

        conn.Dispose()
    End Sub
    ''' <summary>
    ''' All five relative tables get the same columns: the relative's IndividualID, a Generation
    ''' number and copied name, birth date and birth place fields. Each table then gets an index on
    ''' IndividualID.
    ''' </summary>
    Private Sub CreateTableCousins(strConn As String, strTable As String)
        Dim conn As New OleDbConnection
        Dim com As OleDbCommand

        conn.ConnectionString = strConn

        conn.Open()

        If conn.State = ConnectionState.Open Then
            com = New OleDbCommand
            com.Connection = conn
            com.CommandText = "CREATE TABLE [" & strTable & "] (IndividualID Double, Generation int, FirstName nvarchar(50) WITH Compression, LastName nvarchar(50) WITH Compression, BirthDate nvarchar(20) WITH Compression, BirthPlace nvarchar(200) WITH Compression)"
            Try
                If Len(com.CommandText) > 0 Then com.ExecuteNonQuery()
                ' The index is created only after the table statement succeeds; if CREATE TABLE
                ' throws, the handler skips the index as well.
                com.CommandText = "CREATE INDEX IndividualIDIndex ON [" & strTable & "] (IndividualID)"
                com.ExecuteNonQuery()
            Catch ex As OleDbException
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CreateTableCousins")
            End Try
            com.Dispose()
            conn.Close()
        End If

        conn.Dispose()
    End Sub

    ''' <summary>
    ''' Removes a person and the rows tied to that person across the family tables. It returns the
    ''' sum of rows affected by every DELETE, a count mixed across tables, and returns 0 when
    ''' strConn is empty. The steps run in a fixed order because the family checks read the person's
    ''' own Families and Children rows, which are deleted only near the end.
    ''' </summary>
    Public Function DeletePerson(ByVal strConn As String, ByVal lngPersonnr As Long) As Integer
        Dim intAffected As Integer = 0
        Dim conn As OleDbConnection
        Dim com As OleDbCommand
        Dim reader As OleDbDataReader
        Dim data As DataTable

        If Len(strConn) > 0 Then

            conn = New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    ' Delete any marriages, for this person, from tables Marriage and MarriageNotes
                    com = New OleDbCommand
                    com.Connection = conn
                    ' Every family in which the person is a parent loses its Marriages and
                    ' MarriageNotes rows, whether or not a partner remains; for a person in
                    ' families 3 and 7, the rows for 3 and 7 go.
                    com.CommandText = "SELECT FamilyID FROM Families WHERE IndividualID = " & lngPersonnr.ToString
                    reader = com.ExecuteReader
                    If reader.IsClosed = False Then
                        If reader.HasRows Then
                            ' A second command runs the deletes while this reader is still
                            ' positioned on the next FamilyID.
                            Dim com2 As New OleDbCommand
                            com2.Connection = conn
                            Do While reader.Read
                                com2.CommandText = "DELETE FROM Marriages WHERE FamilyID = " & reader(0).ToString
                                com2.ExecuteNonQuery()
                                com2.CommandText = "DELETE FROM MarriageNotes WHERE FamilyID = " & reader(0).ToString
                                com2.ExecuteNonQuery()
                            Loop
                            com2.Dispose()
                        End If
                        reader.Close()
                    End If
                    ' Delete individual
                    com.CommandText = "DELETE FROM Individuals WHERE IndividualID = " & lngPersonnr.ToString
                    ' The Individuals row goes first among the deletes counted in intAffected; the
                    ' Families rows read below are still present at this point.
                    intAffected += com.ExecuteNonQuery()
                    ' Delete any military information
                    If TableExists(strConn, "Soldiers") Then
                        com.CommandText = "DELETE FROM [Soldiers] WHERE IndividualID = " & lngPersonnr.ToString
                        intAffected += com.ExecuteNonQuery()
                    End If
                    ' Delete any homestead information
                    If TableExists(strConn, "Homesteads") Then
                        com.CommandText = "DELETE FROM [Homesteads] WHERE [IndividualID] = " & lngPersonnr.ToString
                        intAffected += com.ExecuteNonQuery()
                    End If
                    ' Delete from lineage table
                    com.CommandText = "DELETE FROM Lineage WHERE IndividualID = " & lngPersonnr.ToString
                    intAffected += com.ExecuteNonQuery()
                    ' Get any marriages
                    data = GetFamilies(conn, lngPersonnr)
                    For Each r As DataRow In data.Rows
                        ' Delete Person and any children if he/she is the only parent
                        If IsSingleParent(conn, CInt(r(0))) Then
                            com.CommandText = "DELETE FROM Children WHERE FamilyID = " & r(0).ToString
                            intAffected += com.ExecuteNonQuery()
                        End If
                        ' Last kid left home and other parent is gone, so remove the record
                        If ChildrenExists(conn, CInt(r(0))) = False Then
                            com.CommandText = "DELETE FROM Families WHERE FamilyID = " & r(0).ToString
                            intAffected += com.ExecuteNonQuery()
                        End If
                    Next
                    data.Clear()
                    ' Get any families
                    data = GetFamiliesAsChild(conn, lngPersonnr)
                    For Each r As DataRow In data.Rows
                        ' Remove any record in Families if last to leave and last children leaves home
                        If IsLastChildInFamily(conn, CInt(r(0))) And IsSingleParent(conn, CInt(r(0))) Then
                            com.CommandText = "DELETE FROM Families WHERE FamilyID = " & r(0).ToString
                            intAffected += com.ExecuteNonQuery()
                        End If
                    Next
                    data.Dispose()
                    ' Delete any child information
                    com.CommandText = "DELETE FROM Children WHERE IndividualID = " & lngPersonnr.ToString
                    intAffected += com.ExecuteNonQuery()
                    ' Delete any images
                    com.CommandText = "DELETE FROM Images WHERE IndividualID = " & lngPersonnr.ToString
                    intAffected += com.ExecuteNonQuery()
                    ' Delete from family table
                    com.CommandText = "DELETE FROM Families WHERE IndividualID = " & lngPersonnr.ToString
                    intAffected += com.ExecuteNonQuery()
                    ' Delete any notes
                    com.CommandText = "DELETE FROM [Notes] WHERE IndividualID = " & lngPersonnr.ToString
                    intAffected += com.ExecuteNonQuery()
                    If TableExists(strConn, "Memo") Then
                        com.CommandText = "DELETE FROM [Memo] WHERE IndividualID = " & lngPersonnr.ToString
                        intAffected += com.ExecuteNonQuery()
                    End If
                    If TableExists(strConn, "Notis") Then
                        com.CommandText = "DELETE FROM [Notis] WHERE IndividualID = " & lngPersonnr.ToString
                        intAffected += com.ExecuteNonQuery()
                    End If
                    ' Delete the person's tags
                    If TableExists(strConn, "TagsIndividuals") Then
                        ' This is the only parameterised delete; the command's Parameters
                        ' collection is still empty here, so the single ? binds to lngPersonnr.
                        com.CommandText = "DELETE FROM [TagsIndividuals] WHERE IndividualID = ?"
                        com.Parameters.AddWithValue("@IndividualID", lngPersonnr)
                        intAffected += com.ExecuteNonQuery()
                    End If
                    com.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "DeletePerson")
            End Try
            conn.Dispose()
        End If
        Return intAffected
    End Function
    ''' <summary>
    ''' Returns the name of the first column, in the table's column order, whose name ends with
    ''' strEnding, ignoring case. For strEnding "id" on Individuals the result is "IndividualID". An
    ''' empty strEnding matches the first column, and no match gives "".
    ''' </summary>
    Public Function GetColumnEndingWith(strConn As String, strTable As String, strEnding As String) As String
        Dim strResult As String = ""

        If Len(strConn) > 0 Then
            Dim conn As New OleDbConnection(strConn)

            conn.Open()
            If conn.State = ConnectionState.Open Then
                Dim tabel As New DataTable
                Dim SelectStr As String = "SELECT TOP 1 * FROM [" & strTable & "]"
                Dim objADP As New OleDbDataAdapter(SelectStr, conn)

                objADP.Fill(tabel)

                ' Both sides are lowered before EndsWith, so "ID", "Id" and "id" all match.
                For Each col As DataColumn In tabel.Columns
                    If col.ColumnName.ToLower.EndsWith(strEnding.ToLower) Then
                        strResult = col.ColumnName
                        Exit For
                    End If
                Next

                objADP.Dispose()
                tabel.Dispose()

                conn.Close()
            End If
            conn.Dispose()
        End If

        Return strResult
    End Function

    ''' <summary>
    ''' Lists every FamilyID in which the person has a Families row, which DeletePerson treats as a
    ''' family where the person is a parent. The result is a one-column DataTable; its column is
    ''' created without a type, so the IDs are stored as strings. NULL IDs are skipped, and a closed
    ''' connection yields an empty table.
    ''' </summary>
    Private Function GetFamilies(ByRef conn As OleDbConnection, lngPersonnr As Long) As DataTable
        Dim resultData As New DataTable
        resultData.Columns.Add("Familjenr")
        Dim com As OleDbCommand
        Dim r As OleDbDataReader

        If conn.State = ConnectionState.Open Then
            com = New OleDbCommand
            com.Connection = conn
            com.CommandText = "SELECT FamilyID FROM Families WHERE IndividualID = " & CStr(lngPersonnr)
            r = com.ExecuteReader
            If r.IsClosed = False Then
                If r.HasRows Then
                    Do While r.Read
                        If IsDBNull(r(0)) = False Then
                            resultData.Rows.Add(r(0).ToString)
                        End If
                    Loop
                End If
                r.Close()
            End If
            com.Dispose()
        End If

        Return resultData
    End Function
    ''' <summary>
    ''' Same shape as GetFamilies, but it reads Children, so it lists the families in which the
    ''' person is recorded as a child.
    ''' </summary>
    Private Function GetFamiliesAsChild(ByRef conn As OleDbConnection, lngPersonnr As Long) As DataTable
        Dim resultData As New DataTable
        resultData.Columns.Add("Familjenr")
        Dim com As OleDbCommand
        Dim r As OleDbDataReader

        If conn.State = ConnectionState.Open Then
            com = New OleDbCommand
            com.Connection = conn
            com.CommandText = "SELECT FamilyID FROM Children WHERE IndividualID = " & CStr(lngPersonnr)
            r = com.ExecuteReader
            If r.IsClosed = False Then
                If r.HasRows Then
                    Do While r.Read
                        If IsDBNull(r(0)) = False Then
                            resultData.Rows.Add(r(0).ToString)
                        End If
                    Loop
                End If
                r.Close()
            End If
            com.Dispose()
        End If

        Return resultData
    End Function
    ''' <summary>
    ''' Finds the smallest positive FamilyID not yet used in Families, reading the IDs in ascending
    ''' order. The n-th distinct ID is compared with n, and the first ID greater than n shows that n
    ''' is free. IDs 1, 2, 4 give 3. With no gap, IDs 1, 2, 3 leave intMax at 3 and the result is 4.
    ''' An empty table gives 1, and an empty strConn returns 0.
    ''' </summary>
    Public Function GetFreeFamiljenr(strConn As String) As Integer
        Dim intResult As Integer = 0

        If Len(strConn) > 0 Then
            Dim intMax As Integer = 0
            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim com As New OleDbCommand
                    com.Connection = conn
                    com.CommandText = "SELECT DISTINCT FamilyID FROM Families ORDER BY FamilyID"
                    Dim r As OleDbDataReader = com.ExecuteReader
                    If r.IsClosed = False Then
                        If r.HasRows Then
                            Do While r.Read
                                intMax = intMax + 1
                                ' r(0) is an Object, so with Option Strict off this is a
                                ' late-bound numeric comparison.
                                If intMax < r(0) Then
                                    intResult = intMax
                                    Exit Do
                                End If
                            Loop
                        End If
                        r.Close()
                    End If
                    com.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetFreeFamiljenr")
            End Try
            conn.Dispose()
            ' These fallbacks run only when the loop found no gap, or an exception stopped it; the
            ' next number after the last one counted is used.
            If intResult = 0 And intMax > 0 Then
                intResult = intMax + 1
            ElseIf intResult = 0 And intMax = 0 Then
                intResult = 1
            End If
        End If

        Return intResult
    End Function
    ''' <summary>
    ''' Uses the same gap search as GetFreeFamiljenr, over Sources.ID, on a connection the caller
    ''' has opened and still owns. It does not close that connection. When the connection is not
    ''' open, the search does not run and the result is 1.
    ''' </summary>
    Public Function GetFreeSourceID(conn As OleDbConnection) As Integer
        Dim intResult As Integer = 0
        Dim intMax As Integer = 0

        Try
            If conn.State = ConnectionState.Open Then
                Dim com As New OleDbCommand
                com.Connection = conn
                com.CommandText = "SELECT DISTINCT ID FROM Sources ORDER BY ID"
                Dim r As OleDbDataReader = com.ExecuteReader
                If r.IsClosed = False Then
                    If r.HasRows Then
                        Do While r.Read
                            intMax = intMax + 1
                            If intMax < r(0) Then
                                intResult = intMax
                                Exit Do
                            End If
                        Loop
                    End If
                    r.Close()
                End If
                com.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetFreeSourceID")
        End Try
        If intResult = 0 And intMax > 0 Then
            intResult = intMax + 1
        ElseIf intResult = 0 And intMax = 0 Then
            intResult = 1
        End If

        Return intResult
    End Function
    ''' <summary>
    ''' Returns the ID of the Sources row whose Title equals the given title exactly. If no such row
    ''' exists, it inserts one under a free ID and returns that ID, so a lookup may write to the
    ''' database. A Nothing title is used as an empty string. The result is "" only when the
    ''' connection is not open.
    ''' </summary>
    Public Function GetSourceID(conn As OleDbConnection, strSourceTitle As String) As String
        Dim strSourceID As String = ""

        If conn.State = ConnectionState.Open Then
            Dim com As New OleDbCommand
            com.Connection = conn
            com.CommandText = "SELECT ID FROM Sources WHERE Title = ?"
            com.Parameters.AddWithValue("@Title", If(strSourceTitle, ""))
            Dim r As OleDbDataReader = com.ExecuteReader
            If r.IsClosed = False Then
                If r.HasRows Then
                    ' If several rows share the title, only the first row read is used.
                    r.Read()
                    If IsDBNull(r(0)) = False Then
                        strSourceID = CStr(r(0))
                    End If
                End If
                ' The reader is closed before GetFreeSourceID runs, because that function opens
                ' its own reader on the same connection.
                r.Close()
            End If
            If strSourceID = "" Then
                ' Create new record
                Dim intNewSourceID As Integer = GetFreeSourceID(conn)
                ' The command is reused for the insert, so its earlier @Title parameter must be
                ' cleared before the two positional values are added.
                com.Parameters.Clear()
                com.CommandText = "INSERT INTO Sources (ID, Title) VALUES (?, ?)"
                com.Parameters.AddWithValue("@ID", intNewSourceID)
                com.Parameters.AddWithValue("@Title", If(strSourceTitle, ""))
                com.ExecuteNonQuery()
                strSourceID = intNewSourceID.ToString
            End If
            com.Dispose()
        End If

        Return strSourceID
    End Function
    ''' <summary>
    ''' Reads the title of one source; the ID string is placed in the SQL as a number literal. A
    ''' missing row or a NULL title gives "".
    ''' </summary>
    Public Function GetSourceTitle(conn As OleDbConnection, strSourceID As String) As String
        Dim strSourceTitle As String = ""

        If conn.State = ConnectionState.Open Then
            Dim com As New OleDbCommand With {.Connection = conn, .CommandText = "SELECT Title FROM Sources WHERE ID = " & strSourceID}
            Dim r As OleDbDataReader = com.ExecuteReader
            If r.IsClosed = False Then
                If r.HasRows Then
                    r.Read()
                    If IsDBNull(r(0)) = False Then
                        strSourceTitle = r(0).ToString
                    End If
                End If
                r.Close()
            End If
            com.Dispose()
        End If

        Return strSourceTitle
    End Function
    ''' <summary>
    ''' Scans the connection's "Tables" schema collection and returns the first table name that ends
    ''' with strEnding, ignoring case and surrounding spaces. It returns "" when no name matches or
    ''' strConn is empty.
    ''' </summary>
    Public Function GetTableEndingWith(strConn As String, strEnding As String) As String
        Dim strResult As String = ""

        If Len(strConn) > 0 Then
            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn

            conn.Open()
            If conn.State = ConnectionState.Open Then
                Dim schemaTable As DataTable
                schemaTable = conn.GetSchema("Tables")
                If schemaTable.Rows.Count > 0 Then
                    For Each r As DataRow In schemaTable.Rows
                        Dim tableName As String = r.Item("TABLE_NAME").ToString.Trim
                        If tableName.ToLower.EndsWith(strEnding.ToLower) Then
                            strResult = tableName
                            Exit For
                        End If
                    Next
                End If
                schemaTable.Dispose()
                conn.Close()
            End If
            conn.Dispose()
        End If

        Return strResult
    End Function
    ''' <summary>
    ''' Looks for primary keys of strTable in the OLE DB Primary_Keys schema; the third restriction
    ''' is the table name. The result is True only if a key is named "PrimaryKey", in any case, so a
    ''' table whose primary key has another name gives False.
    ''' </summary>
    Public Function HasPrimaryKey(strConn As String, strTable As String) As Boolean
        Dim bolResult As Boolean = False
        Dim conn As New OleDbConnection

        conn.ConnectionString = strConn

        conn.Open()
        If conn.State = ConnectionState.Open Then
            Dim schemaTable As DataTable
            schemaTable = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Primary_Keys, New Object() {Nothing, Nothing, strTable})
            For Each r As DataRow In schemaTable.Rows
                Dim pkname As String = r.Item("PK_NAME").ToString.ToLower
                If pkname = "PrimaryKey".ToLower Then
                    bolResult = True
                End If
            Next
            schemaTable.Dispose()
            conn.Close()
        End If
        conn.Dispose()

        Return bolResult
    End Function
    ''' <summary>
    ''' Opens the file with its own Jet connection string and reads the column layout of Individuals
    ''' from at most one row.
    ''' </summary>
    Public Function IsCorrectFormat(strFile As String) As Boolean
        Dim bolResult As Boolean = False

        ' Detects that the columns Individuals.Adress and Individuals.Församling are missing
        Dim strConn As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strFile & ";"
        Dim conn As New OleDbConnection(strConn)

        Try
            conn.Open()
            If conn.State = ConnectionState.Open Then
                Dim tabel As New DataTable
                Dim SelectStr As String = "SELECT TOP 1 * FROM Individuals"
                Dim objADP As New OleDbDataAdapter(SelectStr, conn)

                objADP.Fill(tabel)

                ' The result is True only if both columns are absent; if Adress is present, the
                ' second check is skipped.
                bolResult = tabel.Columns.IndexOf("Adress") = -1
                If bolResult Then bolResult = tabel.Columns.IndexOf("Församling") = -1

                objADP.Dispose()
                tabel.Dispose()

                conn.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "IsCorrectFormat")
        End Try
        conn.Dispose()

        Return bolResult
    End Function
    ''' <summary>
    ''' Returns true if the family has only one child.
    ''' </summary>
    ''' <param name="conn">Connection to the database</param>
    ''' <param name="intFamilyID">FamilyID to check.</param>
    ''' <returns>True if the family has one child only.</returns>
    ''' <remarks>Requires an open connection.</remarks>
    Private Function IsLastChildInFamily(ByRef conn As OleDbConnection, ByVal intFamilyID As Integer) As Boolean
        ' COUNT returns exactly one row even when nothing matches, so the Read below always
        ' reaches a value; 0 or 2 children give False and only 1 gives True.
        Dim bolResult As Boolean = False

        If conn.State = ConnectionState.Open Then
            Dim com As New OleDbCommand With {.Connection = conn, .CommandText = "SELECT COUNT(FamilyID) FROM [Children] WHERE FamilyID = " & intFamilyID.ToString}
            Dim r As OleDbDataReader = com.ExecuteReader
            If r.IsClosed = False Then
                r.Read()
                If IsDBNull(r(0)) = False Then
                    bolResult = (r(0) = 1)
                End If
                r.Close()
            End If
            com.Dispose()
        End If

        Return bolResult
    End Function
    ''' <summary>
    ''' Returns true if the Familjenr only has one parent.
    ''' </summary>
    ''' <param name="conn">Connection to the database</param>
    ''' <param name="intFamiljenr">Familjenr to check.</param>
    ''' <returns>True if the familyb doesn't have two parents.</returns>
    ''' <remarks>Requires an open connection.</remarks>
    Private Function IsSingleParent(ByRef conn As OleDbConnection, ByVal intFamiljenr As Integer) As Boolean
        ' HAVING COUNT = 1 returns a row only when exactly one Families row carries the ID, so an
        ' ID with no Families rows gives False, as does one with three.
        Dim bolResult As Boolean = False

        If conn.State = ConnectionState.Open Then
            Dim com As New OleDbCommand With {.Connection = conn, .CommandText = "SELECT FamilyID FROM Families WHERE FamilyID = " & intFamiljenr.ToString & " GROUP BY FamilyID HAVING COUNT(FamilyID) = 1"}
            Dim r As OleDbDataReader = com.ExecuteReader
            If r.IsClosed = False Then
                bolResult = r.HasRows
                r.Close()
            End If
            com.Dispose()
        End If

        Return bolResult
    End Function
    ''' <summary>
    ''' Converts the source columns from text titles to numbers that refer to Sources. Blank values
    ''' are first set to NULL. Each distinct remaining title is then numbered from 1, Sources is
    ''' refilled with those pairs, and every source field is rewritten with its number. Last, the
    ''' three columns are altered to int. The ALTER statements come last because each column must
    ''' hold only numbers or NULL by then. There is no transaction, so an exception partway through
    ''' leaves the earlier steps applied.
    ''' </summary>
    Public Sub ReorganizeSources(strConn As String)
        If Len(strConn) > 0 Then

            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    ' Städa bort poster som saknar InskrivningKälla och AvlidenKälla
                    Dim com As New OleDbCommand
                    com.Connection = conn
                    com.CommandText = "UPDATE Individuals SET BirthSource = NULL WHERE Len(Trim(BirthSource)) = 0"
                    com.ExecuteNonQuery()
                    com.CommandText = "UPDATE Individuals SET DeathSource = NULL WHERE Len(Trim(DeathSource)) = 0"
                    com.ExecuteNonQuery()
                    com.CommandText = "UPDATE Marriages SET MarriageSource = NULL WHERE Len(Trim(MarriageSource)) = 0"
                    com.ExecuteNonQuery()
                    ' UNION removes duplicates across all three columns, so a title used for a
                    ' birth, a death and a marriage gets a single number.
                    com.CommandText = "SELECT BirthSource FROM [Individuals] WHERE Len(Trim(BirthSource)) > 0 UNION SELECT DeathSource FROM [Individuals] WHERE Len(Trim(DeathSource)) > 0 UNION SELECT MarriageSource FROM [Marriages] WHERE Len(Trim(MarriageSource)) > 0"
                    Dim reader As OleDbDataReader = com.ExecuteReader
                    Dim dataSources As New DataTable
                    dataSources.Columns.Add("ID")
                    dataSources.Columns.Add("Title")
                    If reader.IsClosed = False Then
                        If reader.HasRows Then
                            ' IDs are given in the order the UNION query returns the rows,
                            ' starting at 1.
                            Dim intSourceID As Integer = 1
                            Do While reader.Read
                                Dim row As DataRow = dataSources.NewRow
                                If IsDBNull(reader(0)) = False AndAlso Len(reader(0).ToString.Trim) > 0 Then
                                    row("ID") = intSourceID
                                    row("Title") = reader(0).ToString
                                    dataSources.Rows.Add(row)
                                    intSourceID += 1
                                End If
                            Loop
                        End If
                        reader.Close()
                    End If
                    ' Töm källtablellen
                    com.CommandText = "DELETE FROM Sources"
                    com.ExecuteNonQuery()
                    ' Lägg till poster som inte redan finns i källtablellen
                    ' och ersätt elementet med en siffra
                    For Each row As DataRow In dataSources.Rows
                        com.Parameters.Clear()
                        com.CommandText = "INSERT INTO Sources (ID, Title) VALUES (?, ?)"
                        com.Parameters.AddWithValue("@ID", CInt(row("ID")))
                        com.Parameters.AddWithValue("@Title", row("Title").ToString)
                        com.ExecuteNonQuery()
                    Next
                    com.Parameters.Clear()
                    ' Uppdatera 'Individer.InskrivningKälla' och 'Individer.AvlidenKälla' 
                    com.CommandText = "SELECT BirthSource, DeathSource, IndividualID FROM Individuals"
                    reader = com.ExecuteReader
                    If reader.IsClosed = False Then
                        If reader.HasRows Then
                            Dim com2 As New OleDbCommand
                            com2.Connection = conn
                            Do While reader.Read
                                ' DoEvents lets the window process messages during what can be a
                                ' long pass over every individual.
                                Application.DoEvents()
                                If IsDBNull(reader(0)) = False Then
                                    ' Single quotes are doubled for the DataTable filter, so a
                                    ' title such as O'Brien becomes 'O''Brien' and still matches;
                                    ' a field is rewritten only when exactly one row matches.
                                    Dim rows() As DataRow = dataSources.Select("Title = '" & reader(0).ToString.Replace("'", "''") & "'")
                                    If rows.Count = 1 Then
                                        ' The ID is written in quotes because the column is still
                                        ' text at this point; the ALTER below turns it into an
                                        ' int.
                                        com2.CommandText = "UPDATE Individuals SET BirthSource = '" & rows(0)("ID") & "' WHERE IndividualID = " & reader(2)
                                        com2.ExecuteNonQuery()
                                    End If
                                End If
                                If IsDBNull(reader(1)) = False Then
                                    Dim rows() As DataRow = dataSources.Select("Title = '" & reader(1).ToString.Replace("'", "''") & "'")
                                    If rows.Count = 1 Then
                                        com2.CommandText = "UPDATE Individuals SET DeathSource = '" & rows(0)("ID") & "' WHERE IndividualID = " & reader(2)
                                        com2.ExecuteNonQuery()
                                    End If
                                End If
                            Loop
                            com2.Dispose()
                        End If
                        reader.Close()
                    End If
                    com.CommandText = "SELECT MarriageSource, FamilyID FROM Marriages"
                    reader = com.ExecuteReader
                    If reader.IsClosed = False Then
                        If reader.HasRows Then
                            Dim com2 As New OleDbCommand
                            com2.Connection = conn
                            Do While reader.Read
                                If IsDBNull(reader(0)) = False Then
                                    Dim rows() As DataRow = dataSources.Select("Title = '" & reader(0).ToString.Replace("'", "''") & "'")
                                    If rows.Count = 1 Then
                                        com2.CommandText = "UPDATE Marriages SET MarriageSource = '" & rows(0)("ID") & "' WHERE FamilyID = " & reader(1)
                                        com2.ExecuteNonQuery()
                                    End If
                                End If
                            Loop
                            com2.Dispose()
                        End If
                        reader.Close()
                    End If
                    ' Ändra Individer.InskrivningKälla och AvlidenKälla från text till siffra
                    com.CommandText = "ALTER TABLE Individuals ALTER Column BirthSource int"
                    com.ExecuteNonQuery()
                    com.CommandText = "ALTER TABLE Individuals ALTER Column DeathSource int"
                    com.ExecuteNonQuery()
                    com.CommandText = "ALTER TABLE Marriages ALTER Column MarriageSource int"
                    com.ExecuteNonQuery()

                    dataSources.Dispose()
                    com.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ReorganizeSources")
            End Try
            conn.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' The "Tables" schema restrictions are catalog, schema, table name and table type; only the
    ''' name (index 2) is set, so any table type with that name counts. Each call opens and closes
    ''' its own connection, and an open failure reaches the caller.
    ''' </summary>
    Public Function TableExists(strConn As String, strTable As String) As Boolean
        Dim bolResult As Boolean
        Dim conn As New OleDbConnection
        Dim schemaTable As New DataTable
        Dim Restrictions(3) As String

        ' The result starts True and becomes False only when the schema query returns no rows.
        bolResult = True
        Restrictions(2) = strTable
        conn.ConnectionString = strConn

        conn.Open()
        If conn.State = ConnectionState.Open Then
            schemaTable = conn.GetSchema("Tables", Restrictions)
            If schemaTable.Rows.Count = 0 Then bolResult = False
            schemaTable.Dispose()
            conn.Close()
        End If
        conn.Dispose()

        Restrictions = Nothing

        Return bolResult
    End Function
    ''' <summary>
    ''' Same check as TableExists, but on a connection the caller owns; the connection is left open.
    ''' When the connection is not open, no query runs and the result stays True.
    ''' </summary>
    Public Function TableExistsConn(conn As OleDbConnection, strTable As String) As Boolean
        Dim schemaTable As New DataTable
        Dim Restrictions(3) As String
        Dim bolResult As Boolean = True

        Restrictions(2) = strTable

        If conn.State = ConnectionState.Open Then
            schemaTable = conn.GetSchema("Tables", Restrictions)
            If schemaTable.Rows.Count = 0 Then bolResult = False
            schemaTable.Dispose()
        End If

        Restrictions = Nothing

        Return bolResult
    End Function
End Module
