''' <summary>
''' Shared helpers for a genealogy database file opened through the Jet or ACE OleDb provider, plus
''' small builders for WinForms controls and HTML output. Connection strings come from
''' GetConnectionString or GetConnectionStringCousins. Methods that take such a string open, use and
''' dispose their own connection, and return zero, empty or nothing when the string is empty;
''' methods that take an OleDbConnection expect the caller to have opened it and leave it open.
''' People are linked through two tables: Children maps an individual to the FamilyID they were born
''' into, and Families holds the partner rows of each FamilyID, so parent and spouse lookups join
''' those two. Dates travel as text of the form "date prefix", where the prefix is one of the words
''' EnumPrefixDate puts in a combo box; GetDateAndPrefix splits such text back into the box and
''' FormatDateSQL turns it into an SQL value.
''' </summary>
Module modGeneral
    ''' <summary>
    ''' Ingen is fixed at 0 and the remaining members take 1 to 9 in the order written, so inserting
    ''' or reordering members changes the integer each name maps to.
    ''' </summary>
    Enum RELATIONS
        Ingen = 0
        Far
        Mor
        Farfar
        Farmor
        Morfar
        Mormor
        Son
        Dotter
        Gemål
    End Enum

    ''' <summary>
    ''' Module-level field, so a single value is shared by every form that touches it for the life
    ''' of the process; it starts as Ingen.
    ''' </summary>
    Public Relation As RELATIONS = RELATIONS.Ingen

    Enum SORTDIRECTION
        Up
        Down
    End Enum

    ''' <summary>
    ''' A value type whose eight fields are all strings, dates included, so no date parsing or
    ''' validation happens when values are assigned.
    ''' </summary>
    Structure PERSON
        Public Personnr As String
        Public Förnamn As String
        Public Efternamn As String
        Public Gender As String
        Public BirthDate As String
        Public BirthPlace As String
        Public DeathDate As String
        Public DeathPlace As String
    End Structure

    ''' <summary>
    ''' Fills the text box's suggestion list from distinct non-empty database values: strType
    ''' "Place" gathers birth, death and marriage places, and "Source" gathers source titles. The
    ''' caller owns the connection, which is neither opened nor closed here. Any failure is
    ''' swallowed and the text box keeps its previous autocomplete settings. This includes a strType
    ''' other than those two, which leaves the command without text.
    ''' </summary>
    Public Sub AutoComplete(ByVal conn As OleDb.OleDbConnection, ByRef txt As TextBox, ByVal strType As String)
        Dim com As OleDb.OleDbCommand
        Dim ds As DataSet
        Dim da As OleDb.OleDbDataAdapter
        Dim acsc As AutoCompleteStringCollection
        Dim w As Integer

        Try
            ' A closed connection is a silent no-op rather than an error, so callers can pass the
            ' result of GetConnection without checking it first.
            If Not conn.State = ConnectionState.Open Then Exit Sub

            com = New OleDb.OleDbCommand
            com.Connection = conn

            Select Case strType
                Case "Place"
                    ' UNION merges the three place columns and already drops duplicates. The outer
                    ' filter excludes empty strings, and NULL places fall out as well, because
                    ' comparing NULL with '' is not true.
                    com.CommandText = "SELECT DISTINCT a.Place AS Item FROM (" & _
                    "SELECT BirthPlace AS Place FROM [Individuals] UNION " & _
                    "SELECT DeathPlace AS Place FROM [Individuals] UNION " & _
                    "SELECT MarriagePlace AS Place FROM Marriages) a " & _
                    "WHERE a.Place <> ''"
                Case "Source"
                    com.CommandText = "SELECT DISTINCT [Title] AS Item FROM Sources " & _
                    "WHERE [Title] <> ''"
            End Select

            ds = New DataSet
            da = New OleDb.OleDbDataAdapter(com)
            da.Fill(ds, "list")
            acsc = New AutoCompleteStringCollection

            ' Both queries alias their column as Item, which is why one read loop serves either
            ' strType.
            For w = 0 To ds.Tables(0).Rows.Count - 1
                acsc.Add(ds.Tables(0).Rows(w).Item("Item").ToString)
            Next

            With txt
                ' AutoCompleteCustomSource is only consulted when the source is CustomSource;
                ' Suggest shows a drop-down of matches without filling in the typed text.
                .AutoCompleteSource = AutoCompleteSource.CustomSource
                .AutoCompleteCustomSource = acsc
                .AutoCompleteMode = AutoCompleteMode.Suggest
            End With

            com.Dispose()

        Catch ex As Exception
            'Hantera inte fel
        End Try
    End Sub

    ''' <summary>
    ''' Resets the combo box to the four date prefix words in a fixed order and selects Exakt.
    ''' GetDateAndPrefix later selects among these by text, and FormatDateSQL recognises the same
    ''' words, so renaming one item means changing all three places.
    ''' </summary>
    Public Sub EnumPrefixDate(ByVal cbo As ComboBox)
        'Build Enum on events combobox
        With cbo
            ' Clearing first keeps repeated calls on the same box from stacking duplicate entries.
            .Items.Clear()
            .Items.Add("Exakt")
            .Items.Add("Cirka")
            .Items.Add("Före")
            .Items.Add("Efter")
            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' Turns date text of the form "date" or "date prefix" into a value for SQL. The value is
    ''' quoted with apostrophes for string-built statements, or bare when bolParameterized is True.
    ''' A prefix of exakt in any case is dropped; other prefixes are appended after the date as
    ''' given. Example: "1850-3-7 Cirka", when the date parses, yields '1850-03-07 Cirka', or
    ''' 1850-03-07 Cirka when parameterized. Empty input, or a prefix word with no date, yields
    ''' NULL, or an empty string when parameterized.
    ''' </summary>
    Public Function FormatDateSQL(ByVal strDate As String, Optional ByVal bolParameterized As Boolean = False) As String
        Dim x As String = ""
        Dim arrDate As String()
        Dim strQuotes As String

        If Len(strDate) > 0 Then
            x = ""
            ' Split on single spaces: one part means no prefix, and two parts mean date plus
            ' prefix. Three or more parts match no case, so x stays empty and the whole original
            ' text, spaces included, is treated as the date.
            arrDate = strDate.Split(" ")

            Select Case arrDate.Length
                Case 1
                    x = ""
                Case 2
                    strDate = arrDate(0)
                    ' Only the comparison is done in lower case; a kept prefix is written out with
                    ' the casing it arrived in.
                    If Not arrDate(1).ToLower = "exakt" Then x = arrDate(1)
            End Select

            ' IIf returns Object, hence the CStr; strQuotes is the empty-or-apostrophe wrapper
            ' used by every branch below.
            strQuotes = CStr(IIf(bolParameterized = False, "'", ""))

            If IsDate(strDate) Then
                ' Counts hyphens to decide how much of the date to rewrite. Two hyphens give
                ' year-month-day and one gives year-month. Any other form that IsDate accepts,
                ' such as a date written with slashes, passes through as typed.
                Select Case strDate.Split("-").Length - 1
                    Case 2
                        Dim dat As Date
                        DateTime.TryParse(strDate, dat)
                        ' Month and day are zero-padded and the year is written unpadded; Trim
                        ' removes the trailing space when there is no prefix, so "1850-3-7" gives
                        ' '1850-03-07'.
                        x = strQuotes & Trim(dat.Year.ToString & "-" & dat.Month.ToString.PadLeft(2, "0") & "-" & dat.Day.ToString.PadLeft(2, "0") & " " & x) & strQuotes

                    Case 1
                        Dim dat As Date
                        DateTime.TryParse(strDate, dat)
                        ' Only year and month are written, so any day the parser supplied is
                        ' discarded.
                        x = strQuotes & Trim(dat.Year.ToString & "-" & dat.Month.ToString.PadLeft(2, "0") & " " & x) & strQuotes

                    Case Else
                        x = strQuotes & Trim(strDate & " " & x) & strQuotes

                End Select
            Else
                ' Text that is not a date is kept with its prefix after it and quoted like a date
                ' would be.
                strDate = Trim(strDate & " " & x)
                x = strQuotes & strDate & strQuotes
                ' x equals two apostrophes only when the text was empty after trimming. For
                ' example, input of a single space splits into two empty parts. That case and a
                ' lone prefix word such as "Cirka" both become NULL, or an empty string when
                ' parameterized.
                If x = "''" Or strDate.ToLower = "exakt" Or strDate.ToLower = "cirka" Or strDate.ToLower = "före" Or strDate.ToLower = "efter" Then
                    x = CStr(IIf(bolParameterized = False, "NULL", ""))
                End If
            End If
        Else
            ' Len returns 0 for Nothing, so a Nothing argument also takes this branch.
            x = CStr(IIf(bolParameterized = False, "NULL", ""))
        End If

        Return x
    End Function

    ''' <summary>
    ''' Looks up the family a person was born into and returns four values in order: that FamilyID,
    ''' the person's SortOrder among its children, the number of children in the family and the
    ''' number of Families rows for it. An empty connection string, or a person with no Children
    ''' row, leaves the IDs at 0; in the latter case the two counts still run for FamilyID 0. No
    ''' exception is caught here, so a failure to open or query reaches the caller.
    ''' </summary>
    Public Function GetChildFamily(ByVal strConn As String, ByVal intChild As Integer) As ValueTuple(Of Integer, Integer, Integer, Integer)
        Dim intFamilyID As Integer = 0
        Dim intSortOrder As Integer = 0
        Dim intChilds As Integer = 0
        Dim intPartners As Integer = 0
        Dim conn As OleDb.OleDbConnection
        Dim com As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader

        If Len(strConn) > 0 Then
            conn = New OleDb.OleDbConnection
            conn.ConnectionString = strConn
            conn.Open()

            If conn.State = ConnectionState.Open Then
                com = New OleDb.OleDbCommand
                com.Connection = conn
                ' Only the first returned row is read, so if the person has several Children rows,
                ' one of them is used without any ordering.
                com.CommandText = "SELECT * FROM Children WHERE IndividualID = " & CStr(intChild)

                rs = com.ExecuteReader()
                If Not rs.IsClosed Then
                    If rs.HasRows Then
                        rs.Read()
                        If Not IsDBNull(rs("FamilyID")) Then intFamilyID = CInt(rs("FamilyID"))
                        If Not IsDBNull(rs("SortOrder")) Then intSortOrder = CInt(rs("SortOrder"))
                    End If
                    rs.Close()
                End If

                ' The count includes the person themself, so an only child gives 1.
                com.CommandText = "SELECT COUNT(IndividualID) FROM Children WHERE FamilyID = " & intFamilyID
                rs = com.ExecuteReader()
                If Not rs.IsClosed Then
                    If rs.HasRows Then
                        rs.Read()
                        If Not IsDBNull(rs(0)) Then intChilds = CInt(rs(0))
                    End If
                    rs.Close()
                End If

                ' Counts the rows Families holds for this FamilyID, one per recorded partner, so a
                ' family with two partners gives 2.
                com.CommandText = "SELECT COUNT(IndividualID) FROM Families WHERE FamilyID = " & intFamilyID
                rs = com.ExecuteReader()
                If Not rs.IsClosed Then
                    If rs.HasRows Then
                        rs.Read()
                        If Not IsDBNull(rs(0)) Then intPartners = CInt(rs(0))
                    End If
                    rs.Close()
                End If

                com.Dispose()
                conn.Close()
            End If
            conn.Dispose()
        End If

        Return New ValueTuple(Of Integer, Integer, Integer, Integer)(intFamilyID, intSortOrder, intChilds, intPartners)
    End Function

    ''' <summary>
    ''' Returns an opened connection only when the Database setting names an existing file.
    ''' Otherwise the connection comes back closed with no connection string, so callers must check
    ''' State and always dispose it.
    ''' </summary>
    Public Function GetConnection() As OleDb.OleDbConnection
        Dim conn As New OleDb.OleDbConnection

        If My.Settings.Database.Length > 0 Then
            If My.Computer.FileSystem.FileExists(My.Settings.Database) Then
                ' Open is not inside a Try, so a file the provider cannot open throws to the
                ' caller.
                conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & My.Settings.Database
                conn.Open()
            End If
        End If

        Return conn
    End Function

    ''' <summary>
    ''' Builds a provider string for the database file named in settings, Jet by default or ACE when
    ''' bolUseJet is False. An empty setting or missing file yields an empty string, which the
    ''' methods here that take strConn treat as a reason to do nothing and return their defaults.
    ''' </summary>
    Public Function GetConnectionString(Optional ByVal bolUseJet As Boolean = True) As String
        Dim strConn As String = ""
        If My.Settings.Database.Length > 0 Then
            If My.Computer.FileSystem.FileExists(My.Settings.Database) Then
                If bolUseJet Then
                    strConn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & My.Settings.Database
                Else
                    strConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & My.Settings.Database & ";Persist Security Info=False;"
                End If
            End If
        End If

        Return strConn
    End Function

    ''' <summary>
    ''' Same pattern as GetConnectionString but for Cousins.mdb in the application's startup folder,
    ''' independent of the Database setting; it returns an empty string when that file is absent.
    ''' </summary>
    Public Function GetConnectionStringCousins(Optional ByVal bolUseJet As Boolean = True) As String
        Dim strConn As String = ""
        Dim strMdb As String = Application.StartupPath & "\Cousins.mdb"

        If My.Computer.FileSystem.FileExists(strMdb) Then
            If bolUseJet Then
                strConn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strMdb
            Else
                strConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strMdb & ";Persist Security Info=False;"
            End If
        End If

        Return strConn
    End Function

    ''' <summary>
    ''' Reverses the combined "date prefix" text: selects the prefix in a combo box filled by
    ''' EnumPrefixDate and returns only the date. Example: "1850-03-07 Cirka" selects Cirka and
    ''' returns 1850-03-07, while "1850" or an empty string selects Exakt and comes back unchanged.
    ''' </summary>
    Public Function GetDateAndPrefix(ByVal strDate As String, ByVal cbo As ComboBox) As String
        Dim arr As String()
        Dim strPrefix As String

        'Split date and prefix
        arr = strDate.Split(" ")
        ' Text with more than one space is returned unchanged and leaves the combo box selection
        ' as it was.
        Select Case arr.Length
            Case 1
                strPrefix = "Exakt"
            Case 2
                strPrefix = arr(1)
                strDate = arr(0)
            Case Else
                Return strDate
        End Select
        'Select value in combobox from prefix
        cbo.SelectedIndex = cbo.FindString(strPrefix)

        Return strDate
    End Function

    ''' <summary>
    ''' Returns the FamilyID of a family in which both people have a row in Families, found by
    ''' joining Families to itself on FamilyID; it returns 0 when they share none or the string is
    ''' empty. When several families qualify, the first row returned is used. Passing the same ID
    ''' twice returns any family that person belongs to, since both aliases can match one row.
    ''' </summary>
    Public Function GetFamilyNumber(ByVal strConn As String, ByVal lngProband As Long, ByVal lngSpouse As Long) As Integer
        Dim intFamilyID As Integer = 0
        Dim conn As OleDb.OleDbConnection
        Dim com As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader

        If Len(strConn) > 0 Then
            conn = New OleDb.OleDbConnection
            conn.ConnectionString = strConn
            conn.Open()

            If conn.State = ConnectionState.Open Then
                com = New OleDb.OleDbCommand
                com.Connection = conn
                com.CommandText = "SELECT f1.FamilyID FROM Families f1, Families f2 " & _
                "WHERE f1.FamilyID = f2.FamilyID " & _
                "AND f1.IndividualID = " & CStr(lngProband) & " " & _
                "AND f2.IndividualID = " & CStr(lngSpouse)
                rs = com.ExecuteReader()
                If Not rs.IsClosed Then
                    If rs.HasRows Then
                        rs.Read()
                        If Not IsDBNull(rs(0)) Then intFamilyID = CInt(rs(0))
                    End If
                    rs.Close()
                End If
                com.Dispose()
                conn.Close()
            End If
            conn.Dispose()
        End If

        Return intFamilyID
    End Function

    ''' <summary>
    ''' Returns the proband's SortOrder in the family shared with the spouse. It uses the same
    ''' self-join as GetFamilyNumber, nested as a subquery correlated on the proband's row, and
    ''' returns 0 when no such row or value exists.
    ''' </summary>
    Public Function GetFamilySortOrder(ByVal strConn As String, ByVal lngProband As Long, ByVal lngSpouse As Long) As Integer
        Dim intSortOrder As Integer = 0
        Dim conn As OleDb.OleDbConnection
        Dim com As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader

        If Len(strConn) > 0 Then
            conn = New OleDb.OleDbConnection
            conn.ConnectionString = strConn
            conn.Open()

            If conn.State = ConnectionState.Open Then
                com = New OleDb.OleDbCommand
                com.Connection = conn
                com.CommandText = _
                "SELECT SortOrder FROM Families f WHERE f.IndividualID = " & CStr(lngProband) & " " & _
                "AND f.FamilyID = " & _
                "(SELECT f1.FamilyID FROM Families f1, Families f2 " & _
                "WHERE f1.FamilyID = f2.FamilyID AND f1.IndividualID = f.IndividualID " & _
                "AND f2.IndividualID = " & CStr(lngSpouse) & ")"
                rs = com.ExecuteReader()
                If Not rs.IsClosed Then
                    If rs.HasRows Then
                        rs.Read()
                        If Not IsDBNull(rs(0)) Then intSortOrder = CInt(rs(0))
                    End If
                    rs.Close()
                End If
                com.Dispose()
                conn.Close()
            End If
            conn.Dispose()
        End If

        Return intSortOrder
    End Function

    ''' <summary>
    ''' Returns one of five embedded icon resources as base64 text of the bytes ImageConverter
    ''' produces for the bitmap.
    ''' </summary>
    Public Function GetImageString(ByVal strImage As String) As String
        Dim bmp As Bitmap = Nothing

        ' The name must equal one of these Case labels as written to select an icon.
        Select Case strImage
            Case "Boy16"
                bmp = My.Resources.Boy16.ToBitmap
            Case "Girl16"
                bmp = My.Resources.Girl16.ToBitmap
            Case "Man16"
                bmp = My.Resources.Man16.ToBitmap
            Case "NotepadLight16"
                bmp = My.Resources.NotepadLight16.ToBitmap
            Case "Woman16"
                bmp = My.Resources.Woman16.ToBitmap
        End Select

        ' Names other than the five listed leave bmp as Nothing. The bitmap is released once
        ' converted.
        GetImageString = Convert.ToBase64String(CType(New ImageConverter().ConvertTo(bmp, GetType(Byte())), Byte()))
        bmp.Dispose()
    End Function

    ''' <summary>
    ''' Returns the same CSS block on every call, wrapped in a style element with a CRLF after each
    ''' rule. The classes defined here take effect only where markup uses those class names.
    ''' </summary>
    Public Function GetInlineStyle() As String
        Return "<style type=""text/css"">" & vbCrLf & _
            "body {font-family: ""Segoe UI"", Verdana;}" & vbCrLf & _
            "p {font-size: 1rem;}" & vbCrLf & _
            "table {border-collapse:collapse;} td {border:1px solid #ddd;padding:4px;}" & vbCrLf & _
            ".d-block {display:block!important;}" & vbCrLf & _
            ".pagebreak {page-break-before: always;}" & vbCrLf & _
            ".img {max-width:300px;height:auto;}" & vbCrLf & _
            ".mb-0 {margin-bottom:0;}" & vbCrLf & _
            ".mb-1 {margin-bottom:.25rem;}" & vbCrLf & _
            ".mb-2 {margin-bottom:.5rem;}" & vbCrLf & _
            ".bg-green {background-color:#e4ffde;}" & vbCrLf & _
            ".bg-blue {background-color:#d0fffe;}" & vbCrLf & _
            ".bg-yellow {background-color:#fbffde;}" & vbCrLf & _
            ".bg-red {background-color:#ffd1d1;}" & vbCrLf & _
            ".bg-gray {background-color:#fbfbfb;}" & vbCrLf & _
            "</style>" & vbCrLf
    End Function

    ''' <summary>
    ''' Returns "FirstName LastName" for an IndividualID, adding the space only when both parts are
    ''' present and trimming the result. Example: FirstName "A" with LastName NULL gives "A", and
    ''' both NULL or no matching row gives an empty string. Open or query errors are shown in a
    ''' message box, and the empty or partial name is returned.
    ''' </summary>
    Public Function GetName(ByVal sConn As String, ByVal lngPersonnr As Long) As String
        Dim strName As String = ""
        Dim conn As OleDb.OleDbConnection
        Dim com As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader

        If Len(sConn) > 0 Then
            conn = New OleDb.OleDbConnection
            conn.ConnectionString = sConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    com = New OleDb.OleDbCommand
                    com.Connection = conn
                    com.CommandText = "SELECT FirstName, LastName FROM Individuals WHERE IndividualID = " & lngPersonnr.ToString
                    rs = com.ExecuteReader()
                    If Not rs.IsClosed Then
                        If rs.HasRows Then
                            rs.Read()
                            If Not IsDBNull(rs("FirstName")) Then
                                strName = rs("FirstName").ToString
                                If Not IsDBNull(rs("LastName")) Then strName &= " "
                            End If
                            If Not IsDBNull(rs("LastName")) Then strName &= rs("LastName").ToString
                        End If
                        rs.Close()
                    End If
                    com.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetName")
            End Try
            conn.Dispose()
        End If

        Return strName.Trim
    End Function

    ''' <summary>
    ''' Finds up to two parents of a person through the family they are a child in and returns them
    ''' through the ByRef arguments. Both parent IDs are reset to 0, and intParentGeneration is set
    ''' to one more than intPersonGeneration, before any lookup, so those values hold even when
    ''' nothing is found or an error is swallowed. intFamiljenr is not reset and keeps the caller's
    ''' value when no row is read.
    ''' </summary>
    Public Sub GetParents(ByRef conn As OleDb.OleDbConnection, ByVal lngPersonnr As Long, ByVal intPersonGeneration As Integer, ByRef lngParent1 As Long, ByRef lngParent2 As Long, ByRef intParentGeneration As Integer, Optional ByRef intFamiljenr As Integer = 0)
        Dim strSQL As String
        Dim com As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader

        lngParent1 = 0
        lngParent2 = 0
        intParentGeneration = intPersonGeneration + 1

        Try
            If conn.State = ConnectionState.Open Then
                'Initialize Command object
                com = New OleDb.OleDbCommand
                com.Connection = conn
                'Create strSQL
                strSQL = _
                "SELECT p.IndividualID, f.FamilyID FROM Individuals p, Families f WHERE p.IndividualID = f.IndividualID " & _
                "AND FamilyID = (SELECT FamilyID FROM Children WHERE IndividualID = " & lngPersonnr.ToString & ")"
                'Read data into data reader
                com.CommandText = strSQL
                rs = com.ExecuteReader
                'Check the parents
                If Not rs.IsClosed Then
                    If rs.HasRows Then
                        ' With no ORDER BY, which partner becomes lngParent1 follows the order
                        ' rows come back, and rows beyond the second fill nothing.
                        Do While rs.Read()
                            If Not IsDBNull(rs("IndividualID")) Then
                                If lngParent1 = 0 Then
                                    lngParent1 = CLng(rs("IndividualID"))
                                ElseIf lngParent1 > 0 AndAlso lngParent2 = 0 Then
                                    lngParent2 = CLng(rs("IndividualID"))
                                End If
                            End If
                            ' Every row carries the same FamilyID, so the last one read is the
                            ' family number returned.
                            If Not IsDBNull(rs("FamilyID")) Then intFamiljenr = CInt(rs("FamilyID"))
                        Loop
                    End If
                    rs.Close()
                End If
                com.Dispose()
            End If
        Catch ex As Exception
            'Hantera inte fel
        End Try
    End Sub

    ''' <summary>
    ''' Fills two labels with a three-line summary of each parent (name, birth, death) and returns
    ''' their IDs, using the family in which the person is a child. Gender M goes to the father
    ''' label and F to the mother; other or NULL genders are skipped. Nothing is cleared first, so a
    ''' parent who is not found leaves the label text and ID the caller passed in. Two parents of
    ''' the same gender leave the later row in place.
    ''' </summary>
    Public Sub GetParentsInfo(ByRef conn As OleDb.OleDbConnection, _
    ByVal lngPersonnr As Long, _
    ByRef lblFather As Label, ByRef lblMother As Label, _
    ByRef lngFather As Long, ByRef lngMother As Long)
        Dim strSQL As String
        Dim com As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader

        Try
            If conn.State = ConnectionState.Open Then
                'Initialize Command object
                com = New OleDb.OleDbCommand
                com.Connection = conn
                'Create strSQL
                strSQL = "SELECT * FROM Individuals WHERE IndividualID IN " & _
                "(SELECT IndividualID FROM Families WHERE FamilyID = " & _
                "(SELECT FamilyID FROM Children WHERE IndividualID = " & lngPersonnr.ToString & "))"
                'Read data into data reader
                com.CommandText = strSQL
                rs = com.ExecuteReader
                'Read the parents
                If Not rs.IsClosed Then
                    If rs.HasRows Then
                        Do While rs.Read()
                            ' Declared with initialisers inside the loop, so each row starts from
                            ' empty strings.
                            Dim strName As String = ""
                            Dim strBirth As String = ""
                            Dim strDeath As String = ""
                            If Not IsDBNull(rs("Gender")) Then
                                'First name
                                If Not IsDBNull(rs("FirstName")) Then
                                    strName = rs("FirstName").ToString
                                End If
                                'Lastname
                                If Not IsDBNull(rs("LastName")) Then
                                    strName = Trim(strName & " " & rs("LastName").ToString)
                                End If
                                'Birth
                                If Not IsDBNull(rs("BirthDate")) Then
                                    ' Dates are lower-cased for display, so stored text like
                                    ' "1850-03-07 Cirka" shows as "1850-03-07 cirka".
                                    strBirth = rs("BirthDate").ToString.ToLower
                                End If
                                If Not IsDBNull(rs("BirthPlace")) Then
                                    strBirth = strBirth & " " & rs("BirthPlace").ToString
                                End If
                                strBirth = strBirth.Trim
                                ' The marker is added only when a date or place exists; with
                                ' neither, the line is empty but its CRLF still appears in the
                                ' label.
                                If Len(strBirth) > 0 Then strBirth = "* " & strBirth
                                'Death
                                If Not IsDBNull(rs("DeathDate")) Then
                                    strDeath = rs("DeathDate").ToString.ToLower
                                End If
                                If Not IsDBNull(rs("DeathPlace")) Then
                                    strDeath = strDeath & " " & rs("DeathPlace").ToString
                                End If
                                strDeath = strDeath.Trim
                                If Len(strDeath) > 0 Then strDeath = CStr(Chr(134)) & " " & strDeath
                                'Final result
                                Select Case rs("Gender").ToString
                                    Case "M"
                                        lblFather.Text = strName & vbCrLf & strBirth & vbCrLf & strDeath
                                        lngFather = CLng(rs("IndividualID"))
                                    Case "F"
                                        lblMother.Text = strName & vbCrLf & strBirth & vbCrLf & strDeath
                                        lngMother = CLng(rs("IndividualID"))
                                End Select
                            End If
                        Loop
                    End If
                    rs.Close()
                End If
                com.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetParentsInfo")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the StartUp value from Settings and parses it as a Long ID. A missing row, NULL,
    ''' non-numeric text, an empty connection string or an error all give 0, and an error also shows
    ''' a message box.
    ''' </summary>
    Public Function GetStartUp(ByVal strConn As String) As Long
        Dim lngStartUpID As Long = 0
        Dim conn As OleDb.OleDbConnection
        Dim com As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader

        If Len(strConn) > 0 Then
            conn = New OleDb.OleDbConnection
            conn.ConnectionString = strConn

            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    com = New OleDb.OleDbCommand
                    com.Connection = conn
                    com.CommandText = "SELECT [SettingValue] FROM [Settings] WHERE Setting = 'StartUp'"
                    rs = com.ExecuteReader
                    If Not rs.IsClosed Then
                        If rs.HasRows Then
                            rs.Read()
                            ' TryParse leaves lngStartUpID at 0 when the text is not a whole
                            ' number.
                            If Not IsDBNull(rs(0)) Then Long.TryParse(rs(0).ToString, lngStartUpID)
                        End If
                        rs.Close()
                    End If
                    com.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetStartUp")
            End Try
            conn.Dispose()
        End If

        Return lngStartUpID
    End Function

    ''' <summary>
    ''' Tells whether the person has any row in Lineage, using the caller's connection, which must
    ''' already be open. State is not checked here, so a closed connection fails in ExecuteReader; a
    ''' message box then shows the error and False is returned.
    ''' </summary>
    Public Function IsLineage(ByRef conn As OleDb.OleDbConnection, ByVal lngPersonnr As Long) As Boolean
        Dim bolResult As Boolean = False
        Dim com As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader

        com = New OleDb.OleDbCommand
        com.Connection = conn
        com.CommandText = "SELECT IndividualID FROM Lineage WHERE IndividualID = " & lngPersonnr

        Try
            rs = com.ExecuteReader
            If Not rs.IsClosed Then
                ' HasRows answers the question without reading a row.
                bolResult = rs.HasRows
                rs.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "IsLineage")
        End Try


        com.Dispose()
        Return bolResult
    End Function

    ''' <summary>
    ''' Lists every tag with the number of individuals carrying it, sorted by description, and
    ''' stores each TagID in the item's Tag for UpdateTags to read back. The list is cleared before
    ''' anything else, so an empty connection string or an error leaves it empty or partly filled.
    ''' </summary>
    Public Sub ListTags(ByVal strConn As String, ByRef lvw As ListView)
        Dim conn As OleDb.OleDbConnection
        Dim com As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader

        lvw.Items.Clear()

        If Len(strConn) = 0 Then Exit Sub

        conn = New OleDb.OleDbConnection
        conn.ConnectionString = strConn

        Try
            conn.Open()

            If conn.State = ConnectionState.Open Then
                com = New OleDb.OleDbCommand
                com.Connection = conn
                ' LEFT JOIN keeps tags that no individual has, and COUNT on the joined column
                ' gives 0 for them because it skips NULLs.
                com.CommandText = "SELECT t.TagID, t.Description, COUNT(ti.IndividualID) FROM [Tags] t LEFT JOIN [TagsIndividuals] ti " & _
                "ON t.TagID = ti.TagID GROUP BY t.TagID, t.Description ORDER BY t.Description"

                rs = com.ExecuteReader
                If Not rs.IsClosed Then
                    If rs.HasRows Then
                        Do While rs.Read()
                            Dim lvi As New ListViewItem

                            If Not IsDBNull(rs("Description")) Then
                                lvi = lvw.Items.Add(rs("Description").ToString)
                            Else
                                lvi = lvw.Items.Add("")
                            End If
                            ' The count is added as a subitem only when the list view has exactly
                            ' two columns, so a one-column list shows descriptions alone.
                            If lvw.Columns.Count = 2 Then
                                If Not IsDBNull(rs(2)) Then
                                    lvi.SubItems.Add(rs(2))
                                End If
                            End If

                            lvi.Tag = rs("TagID")
                        Loop
                    End If
                    rs.Close()
                End If
                com.Dispose()
                conn.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ListTags")
        End Try
        conn.Dispose()
    End Sub

    ''' <summary>
    ''' Stores lngPersonnr as the StartUp setting, inserting the row if it is absent and updating it
    ''' otherwise, and returns the row count ExecuteNonQuery reports. A result of 0 comes from an
    ''' empty connection string or from an error, which is shown in a message box.
    ''' </summary>
    Public Function SetStartUp(ByVal strConn As String, ByVal lngPersonnr As Long) As Integer
        Dim intResult As Integer = 0
        Dim conn As OleDb.OleDbConnection
        Dim com As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader

        If Len(strConn) > 0 Then
            conn = New OleDb.OleDbConnection
            conn.ConnectionString = strConn

            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    com = New OleDb.OleDbCommand
                    com.Connection = conn
                    com.CommandText = "SELECT * FROM [Settings] WHERE Setting = 'StartUp'"
                    rs = com.ExecuteReader
                    Dim bolExists As Boolean = False
                    If Not rs.IsClosed Then
                        bolExists = rs.HasRows
                        rs.Close()
                    End If

                    If Not bolExists Then
                        ' The ID is written as text, which GetStartUp parses back into a Long.
                        com.CommandText = "INSERT INTO [Settings] (Setting, [SettingValue]) VALUES('StartUp', '" & _
                        lngPersonnr.ToString & "')"
                    Else
                        com.CommandText = "UPDATE [Settings] SET [SettingValue] = '" & _
                        lngPersonnr.ToString & "' WHERE Setting = 'StartUp'"
                    End If

                    intResult = com.ExecuteNonQuery()

                    com.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SetStartUp")
            End Try
            conn.Dispose()
        End If

        Return intResult
    End Function

    ''' <summary>
    ''' Replaces the tags of one individual with the checked items of the list view. Every existing
    ''' TagsIndividuals row for that person is deleted, then one row is inserted per checked item,
    ''' using the TagID held in its Tag. The connection must be open and stays open. strIndividualID
    ''' must convert with CInt; otherwise the conversion throws before the delete and the error
    ''' appears in a message box.
    ''' </summary>
    Public Sub UpdateTags(ByVal conn As OleDb.OleDbConnection, ByVal strIndividualID As String, ByVal lvw As ListView)
        Dim com As OleDb.OleDbCommand

        Try
            If conn.State = ConnectionState.Open Then
                com = New OleDb.OleDbCommand
                com.Connection = conn
                ' OleDb binds ? placeholders by position, not by the names given here, so
                ' parameters must be added in the order the placeholders appear.
                com.CommandText = "DELETE FROM TagsIndividuals WHERE IndividualID = ?"
                com.Parameters.AddWithValue("@IndividualID", CInt(strIndividualID))
                com.ExecuteNonQuery()
                ' With no checked items, only the delete runs and the person ends up with no tags.
                For Each lvi As ListViewItem In lvw.CheckedItems
                    ' The same command is reused, so the previous parameters are cleared to leave
                    ' exactly two, in placeholder order, for each insert.
                    com.Parameters.Clear()
                    com.CommandText = "INSERT INTO [TagsIndividuals] (TagID, IndividualID) VALUES (?, ?)"
                    com.Parameters.AddWithValue("@TagID", lvi.Tag)
                    com.Parameters.AddWithValue("@IndividualID", CInt(strIndividualID))
                    com.ExecuteNonQuery()
                Next
                com.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "UpdateTags")
        End Try
    End Sub

End Module
