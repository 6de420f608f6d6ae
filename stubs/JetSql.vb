' Stands in for the Jet 4.0 database engine behind System.Data.OleDb (Microsoft.Jet.OLEDB.4.0):
' turns the Jet SQL the program sends into SQLite SQL (a small tokenizer, no general parser), adds
' the Jet functions and case-insensitive text to SQLite, runs DDL that SQLite lacks (ALTER COLUMN,
' DROP INDEX ... ON, CREATE INDEX ... WITH PRIMARY, SELECT ... INTO) and gives results with Jet's
' column names and types.
Namespace Global.System.Data.OleDb

    ''' <summary>One token of Jet SQL; a parenthesised part is one "g" token holding its items.</summary>
    Friend NotInheritable Class JetToken
        ' w word or [name], s 'string', n number, p parameter, o operator, g (group)
        Public Kind As Char
        Public Text As String
        Public Items As List(Of JetToken)
        Public Space As Boolean = True

        Public Sub New(chKind As Char, strText As String, Optional bolSpace As Boolean = True)
            Kind = chKind
            Text = strText
            Space = bolSpace
        End Sub

        Public Shared Function Group(lst As List(Of JetToken)) As JetToken
            Return New JetToken("g"c, "") With {.Items = lst}
        End Function

        Public Function IsWord(ParamArray strNames() As String) As Boolean
            If Kind <> "w"c OrElse Text.StartsWith("[") Then Return False
            For Each s As String In strNames
                If String.Equals(Text, s, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Public Function IsOp(ParamArray strOps() As String) As Boolean
            Return Kind = "o"c AndAlso Array.IndexOf(strOps, Text) >= 0
        End Function

        ''' <summary>A group that holds a SELECT (subquery or derived table).</summary>
        Public ReadOnly Property IsSubquery As Boolean
            Get
                Return Kind = "g"c AndAlso Items.Count > 0 AndAlso Items(0).IsWord("SELECT")
            End Get
        End Property

        ''' <summary>The name without brackets or quotes.</summary>
        Public ReadOnly Property Name As String
            Get
                If Text.Length >= 2 AndAlso (Text.StartsWith("[") OrElse Text.StartsWith("""")) Then Return Text.Substring(1, Text.Length - 2)
                Return Text
            End Get
        End Property
    End Class

    Friend NotInheritable Class JetSql

        ' Words that end an operand chain of & or +.
        Private Shared ReadOnly strKeywords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "SELECT", "DISTINCT", "TOP", "FROM", "WHERE", "AND", "OR", "NOT", "AS", "ON", "GROUP", "BY", "ORDER", "HAVING",
            "UNION", "ALL", "LIKE", "IS", "IN", "BETWEEN", "EXISTS", "JOIN", "LEFT", "RIGHT", "INNER", "OUTER", "SET",
            "VALUES", "INTO", "ASC", "DESC", "CASE", "WHEN", "THEN", "ELSE", "END", "LIMIT", "INSERT", "UPDATE", "DELETE", "ESCAPE"}

        ' An error found by a Jet function while SQLite runs a statement; raised when the statement ends.
        <ThreadStatic> Friend Shared strPendingError As String

        Shared Sub New()
            For Each typ As Type In {GetType(JetNoCase), GetType(JetLike), GetType(JetAdd), GetType(JetCat), GetType(JetInStr),
                                     GetType(JetLeft), GetType(JetRight), GetType(JetRound), GetType(JetDateDiff), GetType(JetToday),
                                     GetType(JetIsDate), GetType(JetOne)}
                Global.Mono.Data.Sqlite.SqliteFunction.RegisterFunction(typ)
            Next
        End Sub

#Region "Files and connections"

        ''' <summary>The file of "Data Source=..." in a connection string; "\" becomes "/".</summary>
        Friend Shared Function DataSourceOf(strConnect As String) As String
            For Each strPart As String In If(strConnect, "").Split(";"c)
                Dim i As Integer = strPart.IndexOf("="c)
                If i > 0 AndAlso String.Equals(strPart.Substring(0, i).Trim, "Data Source", StringComparison.OrdinalIgnoreCase) Then
                    Return strPart.Substring(i + 1).Trim.Trim(""""c).Replace("\", "/")
                End If
            Next
            Return ""
        End Function

        ''' <summary>Writes an empty database file.</summary>
        Friend Shared Sub CreateFile(strFile As String)
            Dim cnn As New Global.Mono.Data.Sqlite.SqliteConnection("Data Source=" & strFile & ";Version=3;")
            cnn.Open()
            Using cmd As New Global.Mono.Data.Sqlite.SqliteCommand("PRAGMA application_id = 1246057524", cnn)
                cmd.ExecuteNonQuery()
            End Using
            cnn.Close()
            cnn.Dispose()
        End Sub

        ''' <summary>Opens an existing database file; a missing file or another format fails as with Jet.</summary>
        Friend Shared Function OpenFile(strFile As String) As Global.Mono.Data.Sqlite.SqliteConnection
            If strFile = "" OrElse Not IO.File.Exists(strFile) Then Throw New OleDbException("Could not find file '" & strFile & "'.")
            Dim bytHeader(15) As Byte
            Dim intRead As Integer
            Using fs As New IO.FileStream(strFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                intRead = fs.Read(bytHeader, 0, 16)
            End Using
            ' An empty file reads zero bytes, skips this check and is opened, whereas Jet reports
            ' an unrecognized database format for it.
            If intRead > 0 AndAlso Text.Encoding.ASCII.GetString(bytHeader, 0, intRead) <> "SQLite format 3" & ChrW(0) Then
                Throw New OleDbException("Unrecognized database format '" & strFile & "'.")
            End If
            Dim cnn As New Global.Mono.Data.Sqlite.SqliteConnection("Data Source=" & strFile & ";Version=3;")
            cnn.Open()
            Using cmd As New Global.Mono.Data.Sqlite.SqliteCommand("PRAGMA busy_timeout = 10000; PRAGMA synchronous = OFF", cnn)
                cmd.ExecuteNonQuery()
            End Using
            Return cnn
        End Function

        ''' <summary>Runs SQLite SQL on its own connection (for ADOX and JRO).</summary>
        Friend Shared Sub Execute(strConnect As String, strSql As String)
            Using cnn As Global.Mono.Data.Sqlite.SqliteConnection = OpenFile(DataSourceOf(strConnect))
                Try
                    Using cmd As New Global.Mono.Data.Sqlite.SqliteCommand(strSql, cnn)
                        cmd.ExecuteNonQuery()
                    End Using
                Catch ex As Global.Mono.Data.Sqlite.SqliteException
                    Throw New OleDbException(CleanMessage(ex), ex)
                End Try
            End Using
        End Sub

        Friend Shared Function TableExists(strConnect As String, strTable As String) As Boolean
            Using cnn As Global.Mono.Data.Sqlite.SqliteConnection = OpenFile(DataSourceOf(strConnect))
                Return RealTableName(cnn, strTable) IsNot Nothing
            End Using
        End Function

        ''' <summary>The column's name as stored, found without regard to case; Nothing when missing.</summary>
        Friend Shared Function ColumnName(strConnect As String, strTable As String, strColumn As String) As String
            Using cnn As Global.Mono.Data.Sqlite.SqliteConnection = OpenFile(DataSourceOf(strConnect))
                For Each col As String() In TableColumns(cnn, strTable)
                    If String.Equals(col(0), strColumn, StringComparison.OrdinalIgnoreCase) Then Return col(0)
                Next
            End Using
            Return Nothing
        End Function

#End Region

#Region "Schema"

        Private Shared Function Rows(cnn As Global.Mono.Data.Sqlite.SqliteConnection, strSql As String, ParamArray values() As Object) As List(Of Object())
            Dim lst As New List(Of Object())
            Using cmd As New Global.Mono.Data.Sqlite.SqliteCommand(strSql, cnn)
                For Each v As Object In values
                    cmd.Parameters.Add(New Global.Mono.Data.Sqlite.SqliteParameter() With {.Value = v})
                Next
                Using rdr As Global.Mono.Data.Sqlite.SqliteDataReader = cmd.ExecuteReader()
                    Do While rdr.Read()
                        Dim row(rdr.FieldCount - 1) As Object
                        rdr.GetValues(row)
                        lst.Add(row)
                    Loop
                End Using
            End Using
            Return lst
        End Function

        Private Shared Sub Run(cnn As Global.Mono.Data.Sqlite.SqliteConnection, strSql As String)
            Using cmd As New Global.Mono.Data.Sqlite.SqliteCommand(strSql, cnn)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Private Shared Function Quote(strName As String) As String
            Return "[" & strName & "]"
        End Function

        Private Shared Function UserTables(cnn As Global.Mono.Data.Sqlite.SqliteConnection) As List(Of String)
            Dim lst As New List(Of String)
            For Each r As Object() In Rows(cnn, "SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY name")
                If Not CStr(r(0)).StartsWith("sqlite_", StringComparison.OrdinalIgnoreCase) Then lst.Add(CStr(r(0)))
            Next
            Return lst
        End Function

        Friend Shared Function RealTableName(cnn As Global.Mono.Data.Sqlite.SqliteConnection, strTable As String) As String
            For Each s As String In UserTables(cnn)
                If String.Equals(s, strTable, StringComparison.OrdinalIgnoreCase) Then Return s
            Next
            Return Nothing
        End Function

        ''' <summary>Name, declared type, not null, default, primary key position of each column.</summary>
        Private Shared Function TableColumns(cnn As Global.Mono.Data.Sqlite.SqliteConnection, strTable As String) As List(Of String())
            Dim lst As New List(Of String())
            For Each r As Object() In Rows(cnn, "SELECT name, type, ""notnull"", dflt_value, pk FROM pragma_table_info(?)", strTable)
                lst.Add({CStr(r(0)), r(1).ToString, r(2).ToString, If(TypeOf r(3) Is DBNull, Nothing, r(3).ToString), r(4).ToString})
            Next
            Return lst
        End Function

        Friend Shared Function TablesSchema(cnn As Global.Mono.Data.Sqlite.SqliteConnection, strTable As String, strType As String) As DataTable
            Dim tbl As New DataTable("Tables")
            For Each s As String In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE", "TABLE_GUID", "DESCRIPTION"}
                tbl.Columns.Add(s, GetType(String))
            Next
            tbl.Columns.Add("TABLE_PROPID", GetType(Long))
            tbl.Columns.Add("DATE_CREATED", GetType(Date))
            tbl.Columns.Add("DATE_MODIFIED", GetType(Date))
            ' Only user tables are listed, all as TABLE, with DATE_CREATED and DATE_MODIFIED left
            ' null; Jet fills in those dates, lists its own system tables as SYSTEM TABLE or
            ' ACCESS TABLE and lists stored queries as VIEW, none of which appear here.
            If strType IsNot Nothing AndAlso Not String.Equals(strType, "TABLE", StringComparison.OrdinalIgnoreCase) Then Return tbl
            For Each s As String In UserTables(cnn)
                If strTable Is Nothing OrElse String.Equals(s, strTable, StringComparison.OrdinalIgnoreCase) Then
                    tbl.Rows.Add(DBNull.Value, DBNull.Value, s, "TABLE")
                End If
            Next
            Return tbl
        End Function

        ''' <summary>
        ''' PK_NAME is the name given in CREATE INDEX ... WITH PRIMARY; a key made in CREATE TABLE gets a
        ''' generated name, as Jet gives it.
        ''' </summary>
        Friend Shared Function PrimaryKeysSchema(cnn As Global.Mono.Data.Sqlite.SqliteConnection, strTable As String) As DataTable
            Dim tbl As New DataTable("Primary_Keys")
            For Each s As String In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME"}
                tbl.Columns.Add(s, GetType(String))
            Next
            tbl.Columns.Add("COLUMN_GUID", GetType(Guid))
            tbl.Columns.Add("COLUMN_PROPID", GetType(Long))
            tbl.Columns.Add("ORDINAL", GetType(Long))
            tbl.Columns.Add("PK_NAME", GetType(String))
            For Each s As String In UserTables(cnn)
                If strTable IsNot Nothing AndAlso Not String.Equals(s, strTable, StringComparison.OrdinalIgnoreCase) Then Continue For
                For Each col As String() In TableColumns(cnn, s)
                    If col(4) <> "0" Then tbl.Rows.Add(DBNull.Value, DBNull.Value, s, col(0), DBNull.Value, DBNull.Value, CLng(col(4)), GeneratedKeyName(s))
                Next
                For Each idx As Object() In Rows(cnn, "SELECT name FROM pragma_index_list(?)", s)
                    Dim strIndex As String = CStr(idx(0))
                    If Not strIndex.EndsWith(":pk") Then Continue For
                    Dim intOrdinal As Long = 1
                    For Each ic As Object() In Rows(cnn, "SELECT name FROM pragma_index_info(?) ORDER BY seqno", strIndex)
                        tbl.Rows.Add(DBNull.Value, DBNull.Value, s, ic(0), DBNull.Value, DBNull.Value, intOrdinal, JetIndexName(strIndex))
                        intOrdinal += 1
                    Next
                Next
            Next
            Return tbl
        End Function

        Private Shared Function GeneratedKeyName(strTable As String) As String
            Dim lngHash As Long = 17
            For Each ch As Char In strTable.ToUpperInvariant
                lngHash = (lngHash * 31 + AscW(ch)) And &H7FFFFFFFL
            Next
            Dim strHex As String = lngHash.ToString("X8")
            Return "Index_" & strHex.Substring(0, 4) & "_" & strHex.Substring(4)
        End Function

        ' An index made here is named "table:name" in SQLite (Jet index names belong to one table),
        ' and "table:name:pk" when made WITH PRIMARY.
        Private Shared Function JetIndexName(strIndex As String) As String
            Dim strParts() As String = strIndex.Split(":"c)
            Return If(strParts.Length >= 2, strParts(1), strIndex)
        End Function

#End Region

#Region "Tokens"

        ''' <summary>Splits Jet SQL into tokens; '...' and "..." are strings, [..] a name, @name and ? parameters.</summary>
        Friend Shared Function Parse(strSql As String) As List(Of JetToken)
            Dim stack As New Stack(Of List(Of JetToken))
            Dim lst As New List(Of JetToken)
            Dim i As Integer = 0
            Dim bolSpace As Boolean = False
            Do While i < strSql.Length
                Dim ch As Char = strSql(i)
                Dim tok As JetToken = Nothing
                If Char.IsWhiteSpace(ch) Then
                    bolSpace = True
                    i += 1
                    Continue Do
                ElseIf ch = "'"c OrElse ch = """"c Then
                    Dim sb As New Text.StringBuilder
                    Dim j As Integer = i + 1
                    Do While j < strSql.Length
                        If strSql(j) = ch Then
                            If j + 1 < strSql.Length AndAlso strSql(j + 1) = ch Then
                                sb.Append(ch)
                                j += 2
                                Continue Do
                            End If
                            Exit Do
                        End If
                        sb.Append(strSql(j))
                        j += 1
                    Loop
                    tok = New JetToken("s"c, "'" & sb.ToString.Replace("'", "''") & "'", bolSpace)
                    i = j + 1
                ElseIf ch = "["c Then
                    Dim j As Integer = strSql.IndexOf("]"c, i)
                    If j < 0 Then j = strSql.Length - 1
                    tok = New JetToken("w"c, strSql.Substring(i, j - i + 1), bolSpace)
                    i = j + 1
                ElseIf ch = "?"c Then
                    tok = New JetToken("p"c, "?", bolSpace)
                    i += 1
                ElseIf ch = "@"c Then
                    Dim j As Integer = i + 1
                    Do While j < strSql.Length AndAlso (Char.IsLetterOrDigit(strSql(j)) OrElse strSql(j) = "_"c)
                        j += 1
                    Loop
                    tok = New JetToken("p"c, "?", bolSpace)
                    i = j
                ElseIf Char.IsDigit(ch) OrElse (ch = "."c AndAlso i + 1 < strSql.Length AndAlso Char.IsDigit(strSql(i + 1))) Then
                    Dim j As Integer = i
                    Do While j < strSql.Length AndAlso (Char.IsDigit(strSql(j)) OrElse strSql(j) = "."c)
                        j += 1
                    Loop
                    tok = New JetToken("n"c, strSql.Substring(i, j - i), bolSpace)
                    i = j
                ElseIf Char.IsLetter(ch) OrElse ch = "_"c Then
                    Dim j As Integer = i
                    Do While j < strSql.Length AndAlso (Char.IsLetterOrDigit(strSql(j)) OrElse strSql(j) = "_"c)
                        j += 1
                    Loop
                    tok = New JetToken("w"c, strSql.Substring(i, j - i), bolSpace)
                    i = j
                ElseIf ch = "("c Then
                    Dim grp As JetToken = JetToken.Group(New List(Of JetToken))
                    grp.Space = bolSpace
                    lst.Add(grp)
                    stack.Push(lst)
                    lst = grp.Items
                    bolSpace = False
                    i += 1
                    Continue Do
                ElseIf ch = ")"c Then
                    If stack.Count = 0 Then Throw New OleDbException("Syntax error in query expression (extra ')').")
                    lst = stack.Pop()
                    bolSpace = False
                    i += 1
                    Continue Do
                Else
                    Dim strOp As String = ch
                    If i + 1 < strSql.Length AndAlso {"<>", "<=", ">=", "!="}.Contains(strSql.Substring(i, 2)) Then strOp = strSql.Substring(i, 2)
                    tok = New JetToken("o"c, strOp, bolSpace)
                    i += strOp.Length
                End If
                lst.Add(tok)
                bolSpace = False
            Loop
            If stack.Count > 0 Then Throw New OleDbException("Syntax error in query expression (missing ')').")
            Return lst
        End Function

        Friend Shared Function Render(lst As List(Of JetToken)) As String
            Dim sb As New Text.StringBuilder
            RenderTo(sb, lst)
            Return sb.ToString
        End Function

        Private Shared Sub RenderTo(sb As Text.StringBuilder, lst As List(Of JetToken))
            For Each tok As JetToken In lst
                If tok.Space AndAlso sb.Length > 0 AndAlso sb(sb.Length - 1) <> "("c Then sb.Append(" "c)
                If tok.Kind = "g"c Then
                    sb.Append("("c)
                    RenderTo(sb, tok.Items)
                    sb.Append(")"c)
                Else
                    sb.Append(tok.Text)
                End If
            Next
        End Sub

        Private Shared Function CountParameters(lst As List(Of JetToken)) As Integer
            Dim n As Integer = 0
            For Each tok As JetToken In lst
                If tok.Kind = "p"c Then n += 1
                If tok.Kind = "g"c Then n += CountParameters(tok.Items)
            Next
            Return n
        End Function

        ''' <summary>Splits a list at its top-level commas.</summary>
        Private Shared Function SplitCommas(lst As List(Of JetToken)) As List(Of List(Of JetToken))
            Dim parts As New List(Of List(Of JetToken)) From {New List(Of JetToken)}
            For Each tok As JetToken In lst
                If tok.IsOp(",") Then
                    parts.Add(New List(Of JetToken))
                Else
                    parts(parts.Count - 1).Add(tok)
                End If
            Next
            Return parts
        End Function

        Private Shared Function JoinCommas(parts As List(Of List(Of JetToken))) As List(Of JetToken)
            Dim lst As New List(Of JetToken)
            For i As Integer = 0 To parts.Count - 1
                If i > 0 Then lst.Add(New JetToken("o"c, ",", False))
                lst.AddRange(parts(i))
            Next
            Return lst
        End Function

        Private Shared Function Call1(strFunction As String, args As List(Of List(Of JetToken)), Optional bolSpace As Boolean = True) As List(Of JetToken)
            Dim lst As New List(Of JetToken) From {New JetToken("w"c, strFunction, bolSpace), JetToken.Group(JoinCommas(args))}
            lst(1).Space = False
            Return lst
        End Function

#End Region

#Region "Expressions"

        ''' <summary>Rewrites Jet expressions in a token list and its groups for SQLite.</summary>
        Private Shared Sub TranslateList(lst As List(Of JetToken))
            For Each tok As JetToken In lst
                If tok.Kind = "g"c Then TranslateList(tok.Items)
            Next
            ' TOP n -> LIMIT n at the end of the same SELECT.
            For i As Integer = 0 To lst.Count - 3
                ' LIMIT n stops at exactly n rows, whereas Jet's TOP n under ORDER BY also returns
                ' rows tied with the last one. A PERCENT after the number is not turned into a
                ' share of the rows.
                If lst(i).IsWord("TOP") AndAlso lst(i + 1).Kind = "n"c AndAlso i > 0 AndAlso (lst(i - 1).IsWord("SELECT", "DISTINCT")) Then
                    Dim strCount As String = lst(i + 1).Text
                    lst.RemoveRange(i, 2)
                    lst.Add(New JetToken("w"c, "LIMIT"))
                    lst.Add(New JetToken("n"c, strCount))
                    Exit For
                End If
            Next
            Dim k As Integer = 0
            Do While k < lst.Count
                Dim tok As JetToken = lst(k)
                ' True becomes 1 here, while Jet stores and compares True as -1, so a Yes/No value
                ' written as True reads back as 1 rather than -1.
                If tok.IsWord("True") AndAlso Not IsCall(lst, k) Then
                    lst(k) = New JetToken("n"c, "1", tok.Space)
                ElseIf tok.IsWord("False") AndAlso Not IsCall(lst, k) Then
                    lst(k) = New JetToken("n"c, "0", tok.Space)
                ElseIf IsCall(lst, k) Then
                    Dim repl As List(Of JetToken) = TranslateCall(tok, lst(k + 1).Items)
                    If repl IsNot Nothing Then
                        lst.RemoveRange(k, 2)
                        lst.InsertRange(k, repl)
                        k += repl.Count
                        Continue Do
                    End If
                ElseIf tok.IsSubquery AndAlso k > 0 AndAlso lst(k - 1).IsOp("=", "<>", "<", ">", "<=", ">=", "!=") Then
                    GuardScalarSubquery(tok.Items)
                End If
                k += 1
            Loop
            RewriteOperators(lst)
        End Sub

        Private Shared Function IsCall(lst As List(Of JetToken), k As Integer) As Boolean
            Return lst(k).Kind = "w"c AndAlso Not lst(k).Text.StartsWith("[") AndAlso k + 1 < lst.Count AndAlso lst(k + 1).Kind = "g"c AndAlso
                Not (k > 0 AndAlso lst(k - 1).IsOp("."))
        End Function

        ''' <summary>The SQLite form of a Jet function call, or Nothing to keep it.</summary>
        Private Shared Function TranslateCall(tok As JetToken, args As List(Of JetToken)) As List(Of JetToken)
            Dim parts As List(Of List(Of JetToken)) = SplitCommas(args)
            Select Case tok.Text.ToUpperInvariant
                Case "SWITCH"
                    Dim lst As New List(Of JetToken) From {New JetToken("w"c, "CASE", False)}
                    For i As Integer = 0 To parts.Count - 2 Step 2
                        lst.Add(New JetToken("w"c, "WHEN"))
                        lst.Add(JetToken.Group(parts(i)))
                        lst.Add(New JetToken("w"c, "THEN"))
                        lst.Add(JetToken.Group(parts(i + 1)))
                    Next
                    lst.Add(New JetToken("w"c, "END"))
                    Dim grp As JetToken = JetToken.Group(lst)
                    grp.Space = tok.Space
                    Return New List(Of JetToken) From {grp}
                Case "ISNULL"
                    Dim lst As New List(Of JetToken) From {JetToken.Group(args), New JetToken("w"c, "IS"), New JetToken("w"c, "NULL")}
                    lst(0).Space = False
                    Dim grp As JetToken = JetToken.Group(lst)
                    grp.Space = tok.Space
                    Return New List(Of JetToken) From {grp}
                Case "LEN" : Return Call1("length", parts, tok.Space)
                Case "MID" : Return Call1("substr", parts, tok.Space)
                Case "INSTR" : Return Call1("jet_instr", parts, tok.Space)
                Case "LEFT" : Return Call1("jet_left", parts, tok.Space)
                Case "RIGHT" : Return Call1("jet_right", parts, tok.Space)
                Case "ROUND" : Return Call1("jet_round", parts, tok.Space)
                Case "DATEDIFF" : Return Call1("jet_datediff", parts, tok.Space)
                Case "ISDATE" : Return Call1("jet_isdate", parts, tok.Space)
                ' Date() goes to jet_date, which gives text rather than the date value that Jet's
                ' Date() returns.
                Case "DATE" : Return Call1("jet_date", New List(Of List(Of JetToken)) From {New List(Of JetToken)}, tok.Space)
            End Select
            Return Nothing
        End Function

        ''' <summary>A subquery after a comparison must give at most one row, as in Jet.</summary>
        Private Shared Sub GuardScalarSubquery(lst As List(Of JetToken))
            If lst.Count < 2 OrElse lst(1).IsWord("DISTINCT") OrElse lst.Exists(Function(t) t.IsWord("LIMIT", "UNION")) Then Exit Sub
            Dim intFrom As Integer = -1
            For i As Integer = 1 To lst.Count - 1
                If lst(i).IsWord("FROM") Then
                    intFrom = i
                    Exit For
                End If
            Next
            If intFrom < 0 Then Exit Sub
            Dim expr As List(Of JetToken) = lst.GetRange(1, intFrom - 1)
            If SplitCommas(expr).Count <> 1 Then Exit Sub
            If expr.Count > 0 Then expr(0).Space = False
            Dim args As New List(Of List(Of JetToken)) From {Parse("COUNT(*) OVER ()"), expr}
            lst.RemoveRange(1, intFrom - 1)
            lst.InsertRange(1, Call1("jet_one", args))
        End Sub

        ''' <summary>
        ''' Jet's &amp; binds looser than + and *, and + joins text (NULL carries) or adds numbers. Both become
        ''' functions; an operand chain ends at commas, comparisons and keywords.
        ''' </summary>
        Private Shared Sub RewriteOperators(lst As List(Of JetToken))
            Dim intStart As Integer = 0
            Dim i As Integer = 0
            Do While i <= lst.Count
                If i = lst.Count OrElse IsBoundary(lst(i)) Then
                    If i > intStart Then
                        Dim seg As List(Of JetToken) = lst.GetRange(intStart, i - intStart)
                        Dim repl As List(Of JetToken) = RewriteChain(seg, "&", "jet_cat")
                        If repl IsNot seg Then
                            lst.RemoveRange(intStart, seg.Count)
                            lst.InsertRange(intStart, repl)
                            i = intStart + repl.Count
                        End If
                    End If
                    intStart = i + 1
                End If
                i += 1
            Loop
        End Sub

        Private Shared Function IsBoundary(tok As JetToken) As Boolean
            If tok.Kind = "o"c Then Return tok.IsOp(",", "=", "<>", "<", ">", "<=", ">=", "!=", ";")
            Return tok.Kind = "w"c AndAlso Not tok.Text.StartsWith("[") AndAlso strKeywords.Contains(tok.Text)
        End Function

        Private Shared Function RewriteChain(seg As List(Of JetToken), strOp As String, strFunction As String) As List(Of JetToken)
            Dim operands As New List(Of List(Of JetToken)) From {New List(Of JetToken)}
            For j As Integer = 0 To seg.Count - 1
                Dim bolBinary As Boolean = seg(j).IsOp(strOp) AndAlso operands(operands.Count - 1).Count > 0 AndAlso
                    (strOp = "&" OrElse IsOperandEnd(operands(operands.Count - 1).Last))
                If bolBinary Then
                    operands.Add(New List(Of JetToken))
                Else
                    operands(operands.Count - 1).Add(seg(j))
                End If
            Next
            If strOp = "&" Then
                For j As Integer = 0 To operands.Count - 1
                    operands(j) = RewriteChain(operands(j), "+", "jet_add")
                Next
            End If
            If operands.Count = 1 Then Return operands(0)
            Dim bolSpace As Boolean = seg(0).Space
            Dim result As List(Of JetToken) = operands(0)
            For j As Integer = 1 To operands.Count - 1
                If result.Count > 0 Then result(0).Space = False
                If operands(j).Count > 0 Then operands(j)(0).Space = True
                result = Call1(strFunction, New List(Of List(Of JetToken)) From {result, operands(j)})
            Next
            result(0).Space = bolSpace
            Return result
        End Function

        Private Shared Function IsOperandEnd(tok As JetToken) As Boolean
            Select Case tok.Kind
                Case "s"c, "n"c, "p"c, "g"c : Return True
                Case "w"c : Return tok.Text.StartsWith("[") OrElse Not strKeywords.Contains(tok.Text) OrElse tok.IsWord("END")
            End Select
            Return False
        End Function

#End Region

#Region "Column names"

        ''' <summary>
        ''' Jet's names for the columns of a SELECT: under SELECT * over several tables a column that two
        ''' tables share is "alias.Column" (all of them), and an expression without AS is Expr1000,
        ''' Expr1001... by its position. Nothing keeps SQLite's name; the list ends where a * cannot be
        ''' counted.
        ''' </summary>
        Private Shared Function OutputNames(cnn As Global.Mono.Data.Sqlite.SqliteConnection, lst As List(Of JetToken)) As List(Of String)
            Dim names As New List(Of String)
            If lst.Count = 0 OrElse Not lst(0).IsWord("SELECT") Then Return names
            Dim intFrom As Integer = lst.FindIndex(Function(t) t.IsWord("FROM"))
            If intFrom < 0 Then intFrom = lst.FindIndex(Function(t) t.IsWord("UNION", "ORDER"))
            If intFrom < 0 Then intFrom = lst.Count
            Dim intFirst As Integer = 1
            Do While intFirst < intFrom AndAlso lst(intFirst).IsWord("DISTINCT", "ALL")
                intFirst += 1
            Loop
            If intFirst + 1 < intFrom AndAlso lst(intFirst).IsWord("TOP") Then intFirst += 2
            Dim items As List(Of List(Of JetToken)) = SplitCommas(lst.GetRange(intFirst, intFrom - intFirst))
            Dim columns As List(Of List(Of String())) = Nothing
            For Each it As List(Of JetToken) In items
                Dim bolStar As Boolean = it.Count > 0 AndAlso it.Last.IsOp("*") AndAlso (it.Count = 1 OrElse (it.Count = 3 AndAlso it(1).IsOp(".")))
                If bolStar Then
                    If columns Is Nothing Then columns = SourceColumns(cnn, lst, intFrom)
                    If columns Is Nothing Then Return names
                    Dim counts As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
                    For Each lstColumns As List(Of String()) In columns
                        For Each col As String() In lstColumns
                            counts(col(1)) = If(counts.ContainsKey(col(1)), counts(col(1)), 0) + 1
                        Next
                    Next
                    For Each lstColumns As List(Of String()) In columns
                        If it.Count = 3 AndAlso Not String.Equals(lstColumns(0)(0), it(0).Name, StringComparison.OrdinalIgnoreCase) Then Continue For
                        For Each col As String() In lstColumns
                            names.Add(If(counts(col(1)) > 1, col(0) & "." & col(1), Nothing))
                        Next
                    Next
                ElseIf it.Count >= 2 AndAlso it(it.Count - 2).IsWord("AS") Then
                    names.Add(Nothing)
                ElseIf IsColumnReference(it) Then
                    names.Add(Nothing)
                ElseIf it.Count = 1 AndAlso it(0).Kind = "g"c AndAlso IsColumnReference(it(0).Items) Then
                    names.Add(it(0).Items.Last.Name)
                Else
                    names.Add("Expr" & (1000 + names.Count).ToString)
                End If
            Next
            Return names
        End Function

        Private Shared Function IsColumnReference(it As List(Of JetToken)) As Boolean
            If it.Count = 1 Then Return it(0).Kind = "w"c AndAlso Not it(0).IsWord("NULL") AndAlso Not strKeywords.Contains(it(0).Text)
            Return it.Count = 3 AndAlso it(0).Kind = "w"c AndAlso it(1).IsOp(".") AndAlso it(2).Kind = "w"c
        End Function

        ''' <summary>The columns (alias, name) of each source in the FROM clause; Nothing when one is a derived table.</summary>
        Private Shared Function SourceColumns(cnn As Global.Mono.Data.Sqlite.SqliteConnection, lst As List(Of JetToken), intFrom As Integer) As List(Of List(Of String()))
            If intFrom >= lst.Count Then Return Nothing
            Dim intEnd As Integer = lst.FindIndex(intFrom, Function(t) t.IsWord("WHERE", "GROUP", "ORDER", "HAVING", "UNION", "INTO"))
            If intEnd < 0 Then intEnd = lst.Count
            Dim sources As New List(Of String())
            If Not CollectSources(lst.GetRange(intFrom + 1, intEnd - intFrom - 1), sources) Then Return Nothing
            Dim columns As New List(Of List(Of String()))
            For Each src As String() In sources
                Dim lstColumns As New List(Of String())
                For Each col As String() In TableColumns(cnn, src(1))
                    lstColumns.Add({src(0), col(0)})
                Next
                If lstColumns.Count = 0 Then Return Nothing
                columns.Add(lstColumns)
            Next
            Return columns
        End Function

        ''' <summary>Alias and table of each source in a FROM clause; False when a source is a derived table.</summary>
        Private Shared Function CollectSources(lst As List(Of JetToken), sources As List(Of String())) As Boolean
            Dim i As Integer = 0
            Do While i < lst.Count
                Dim tok As JetToken = lst(i)
                If tok.IsWord("ON") Then
                    i += 1
                    Do While i < lst.Count AndAlso Not lst(i).IsWord("LEFT", "RIGHT", "INNER", "JOIN", "OUTER") AndAlso Not lst(i).IsOp(",")
                        i += 1
                    Loop
                    Continue Do
                ElseIf tok.Kind = "g"c Then
                    If tok.IsSubquery Then Return False
                    If Not CollectSources(tok.Items, sources) Then Return False
                ElseIf tok.Kind = "w"c AndAlso Not tok.IsWord("LEFT", "RIGHT", "INNER", "JOIN", "OUTER", "AS") Then
                    Dim strAlias As String = tok.Name
                    Dim j As Integer = i + 1
                    If j < lst.Count AndAlso lst(j).IsWord("AS") Then j += 1
                    If j < lst.Count AndAlso lst(j).Kind = "w"c AndAlso Not lst(j).IsWord("LEFT", "RIGHT", "INNER", "JOIN", "OUTER", "ON") Then
                        strAlias = lst(j).Name
                        i = j
                    End If
                    sources.Add({strAlias, tok.Name})
                End If
                i += 1
            Loop
            Return True
        End Function

#End Region

#Region "Running statements"

        Private Shared Function CleanMessage(ex As Exception) As String
            Dim s As String = Text.RegularExpressions.Regex.Replace(ex.Message, "^\s*SQLite error\s*", "").Replace(vbCr, " ").Replace(vbLf, " ").Trim
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(s, "^no such table: (?:\w+\.)?(.+)$")
            If m.Success Then Return "The Microsoft Jet database engine cannot find the input table or query '" & m.Groups(1).Value & "'.  Make sure it exists and that its name is spelled correctly."
            ' Jet takes an unknown name for a parameter.
            If s.StartsWith("no such column:") Then Return "No value given for one or more required parameters."
            Return s
        End Function

        Private Shared Function MakeCommand(cnn As Global.Mono.Data.Sqlite.SqliteConnection, lst As List(Of JetToken), lstValues As List(Of Object)) As Global.Mono.Data.Sqlite.SqliteCommand
            Dim intMarkers As Integer = CountParameters(lst)
            If lstValues.Count < intMarkers Then Throw New OleDbException("No value given for one or more required parameters.")
            Dim cmd As New Global.Mono.Data.Sqlite.SqliteCommand(Render(lst), cnn)
            For i As Integer = 0 To intMarkers - 1
                Dim v As Object = lstValues(i)
                If v Is Nothing Then
                    cmd.Dispose()
                    Throw New OleDbException("Parameter ?_" & (i + 1).ToString & " has no default value.")
                End If
                If TypeOf v Is Boolean Then
                    ' A Boolean parameter is stored as 1 for True, not as Jet's -1.
                    v = If(CBool(v), 1, 0)
                ElseIf TypeOf v Is Char Then
                    v = v.ToString
                ElseIf TypeOf v Is Decimal OrElse TypeOf v Is Single Then
                    v = CDbl(v)
                ElseIf TypeOf v Is [Enum] Then
                    v = CInt(v)
                End If
                cmd.Parameters.Add(New Global.Mono.Data.Sqlite.SqliteParameter() With {.Value = v})
            Next
            Return cmd
        End Function

        Private Shared Function Normalize(v As Object) As Object
            If TypeOf v Is Long Then
                Dim lng As Long = CLng(v)
                If lng >= Integer.MinValue AndAlso lng <= Integer.MaxValue Then Return CInt(lng)
            ElseIf TypeOf v Is Short OrElse TypeOf v Is Byte Then
                Return CInt(v)
            ElseIf TypeOf v Is Single OrElse TypeOf v Is Decimal Then
                Return CDbl(v)
            End If
            Return v
        End Function

        ''' <summary>
        ''' Long, Short and Byte all report Integer, and Single and Decimal report Double, whereas
        ''' Jet reports the declared field type, such as Byte, Int16, Single or Decimal for
        ''' Currency.
        ''' </summary>
        Private Shared Function NormalType(typ As Type) As Type
            If typ Is GetType(Long) OrElse typ Is GetType(Short) OrElse typ Is GetType(Byte) Then Return GetType(Integer)
            If typ Is GetType(Single) OrElse typ Is GetType(Decimal) Then Return GetType(Double)
            If typ Is Nothing OrElse typ Is GetType(Object) OrElse typ Is GetType(DBNull) Then Return GetType(String)
            Return typ
        End Function

        Private Shared Function FirstWord(lst As List(Of JetToken)) As String
            If lst.Count = 0 Then Return ""
            Return lst(0).Text.ToUpperInvariant
        End Function

        ''' <summary>Runs a SELECT and holds all its rows; another statement runs and gives a closed reader.</summary>
        Friend Shared Function Query(cnn As Global.Mono.Data.Sqlite.SqliteConnection, strSql As String, lstValues As List(Of Object)) As OleDbDataReader
            Dim lst As List(Of JetToken) = Parse(strSql)
            If FirstWord(lst) <> "SELECT" OrElse lst.Exists(Function(t) t.IsWord("INTO")) Then
                NonQuery(cnn, strSql, lstValues)
                Dim rdrDone As New OleDbDataReader(New String() {}, New Type() {}, New List(Of Object()))
                rdrDone.Close()
                Return rdrDone
            End If
            Dim names As List(Of String) = OutputNames(cnn, lst)
            TranslateList(lst)
            strPendingError = Nothing
            Dim rowsRead As New List(Of Object())
            Dim strNames() As String
            Dim typFields() As Type
            Try
                Using cmd As Global.Mono.Data.Sqlite.SqliteCommand = MakeCommand(cnn, lst, lstValues)
                    Using rdr As Global.Mono.Data.Sqlite.SqliteDataReader = cmd.ExecuteReader()
                        Dim n As Integer = rdr.FieldCount
                        ReDim strNames(n - 1)
                        ReDim typFields(n - 1)
                        For i As Integer = 0 To n - 1
                            strNames(i) = rdr.GetName(i)
                            If i < names.Count AndAlso names(i) IsNot Nothing Then strNames(i) = names(i)
                            typFields(i) = NormalType(rdr.GetFieldType(i))
                        Next
                        Do While rdr.Read()
                            Dim row(n - 1) As Object
                            For i As Integer = 0 To n - 1
                                row(i) = Normalize(rdr.GetValue(i))
                            Next
                            rowsRead.Add(row)
                        Loop
                    End Using
                End Using
            Catch ex As Global.Mono.Data.Sqlite.SqliteException
                Throw New OleDbException(CleanMessage(ex), ex)
            End Try
            If strPendingError IsNot Nothing Then
                Dim s As String = strPendingError
                strPendingError = Nothing
                Throw New OleDbException(s)
            End If
            ' A column's type is the one its values share (numbers of both kinds give Double).
            For i As Integer = 0 To typFields.Length - 1
                Dim typSeen As Type = Nothing
                For Each row As Object() In rowsRead
                    If TypeOf row(i) Is DBNull Then Continue For
                    Dim typ As Type = row(i).GetType
                    If typSeen Is Nothing Then
                        typSeen = typ
                    ElseIf typSeen IsNot typ Then
                        If (typSeen Is GetType(Integer) OrElse typSeen Is GetType(Double) OrElse typSeen Is GetType(Long)) AndAlso
                           (typ Is GetType(Integer) OrElse typ Is GetType(Double) OrElse typ Is GetType(Long)) Then
                            typSeen = GetType(Double)
                        Else
                            typSeen = GetType(Object)
                            Exit For
                        End If
                    End If
                Next
                ' The type comes from the values actually read, not from the declared column type
                ' as in Jet. An int column holding 1 and 2.5 reports Double, and a column mixing
                ' text and numbers reports Object.
                If typSeen IsNot Nothing Then typFields(i) = typSeen
                If typSeen Is GetType(Double) Then
                    For Each row As Object() In rowsRead
                        If TypeOf row(i) Is Integer OrElse TypeOf row(i) Is Long Then row(i) = CDbl(row(i))
                    Next
                End If
            Next
            Return New OleDbDataReader(strNames, typFields, rowsRead)
        End Function

        ''' <summary>Runs a statement that gives no rows; returns the rows affected (0 for DDL).</summary>
        Friend Shared Function NonQuery(cnn As Global.Mono.Data.Sqlite.SqliteConnection, strSql As String, lstValues As List(Of Object)) As Integer
            Dim lst As List(Of JetToken) = Parse(strSql)
            Try
                Select Case FirstWord(lst)
                    Case "CREATE" : Return CreateStatement(cnn, lst)
                    Case "DROP" : Return DropStatement(cnn, lst)
                    Case "ALTER" : Return AlterStatement(cnn, lst)
                    Case "SELECT"
                        Dim intInto As Integer = lst.FindIndex(Function(t) t.IsWord("INTO"))
                        If intInto > 0 Then Return SelectInto(cnn, lst, intInto, lstValues)
                End Select
                TranslateList(lst)
                strPendingError = Nothing
                Run(cnn, "SAVEPOINT jet")
                Dim intRows As Integer
                Try
                    Using cmd As Global.Mono.Data.Sqlite.SqliteCommand = MakeCommand(cnn, lst, lstValues)
                        intRows = cmd.ExecuteNonQuery()
                    End Using
                    If strPendingError IsNot Nothing Then Throw New OleDbException(strPendingError)
                Catch
                    Run(cnn, "ROLLBACK TO jet")
                    Run(cnn, "RELEASE jet")
                    Throw
                End Try
                Run(cnn, "RELEASE jet")
                If FirstWord(lst) = "SELECT" Then Return -1
                Return intRows
            Catch ex As Global.Mono.Data.Sqlite.SqliteException
                Throw New OleDbException(CleanMessage(ex), ex)
            Finally
                strPendingError = Nothing
            End Try
        End Function

#End Region

#Region "DDL"

        ''' <summary>The SQLite column type for a Jet type; COUNTER becomes the table's row id.</summary>
        Private Shared Function MapType(strType As String, grpSize As JetToken) As String
            Dim strSize As String = If(grpSize IsNot Nothing, Render(New List(Of JetToken) From {grpSize}), "")
            Select Case strType.ToUpperInvariant
                ' The counter column always becomes the table's INTEGER PRIMARY KEY, while in Jet
                ' a COUNTER field is not a primary key by itself. A table can therefore hold only
                ' one such column.
                Case "COUNTER", "AUTOINCREMENT", "IDENTITY" : Return "INTEGER PRIMARY KEY AUTOINCREMENT"
                ' Yes/No types become a plain int that accepts any integer and NULL, unlike Jet's
                ' Yes/No field, which holds only -1 or 0.
                Case "INT", "INTEGER", "LONG", "INTEGER4", "SMALLINT", "SHORT", "INTEGER2", "BYTE", "TINYINT", "INTEGER1", "BIT", "YESNO", "LOGICAL", "LOGICAL1"
                    Return "int"
                ' Currency, Decimal and Single all become binary floating point, so values Jet
                ' keeps exact, such as 0.1 in a Currency field, are stored as Double
                ' approximations.
                Case "DOUBLE", "FLOAT", "FLOAT8", "NUMBER", "REAL", "SINGLE", "FLOAT4", "IEEESINGLE", "IEEEDOUBLE", "CURRENCY", "MONEY", "NUMERIC", "DECIMAL", "DEC"
                    Return "Double"
                Case "TEXT", "VARCHAR", "NVARCHAR", "CHAR", "NCHAR", "CHARACTER", "STRING", "ALPHANUMERIC", "VARCHAR2"
                    ' SQLite does not enforce the size, so text longer than the declared width is
                    ' stored in full, where Jet refuses it as too large for the field.
                    Return "nvarchar" & If(strSize = "", "(255)", strSize) & " COLLATE NOCASE"
                Case "LONGTEXT", "MEMO", "NTEXT", "NOTE", "LONGCHAR", "HYPERLINK"
                    Return "LONGTEXT COLLATE NOCASE"
                Case "DATETIME", "DATE", "TIME", "TIMESTAMP" : Return "datetime"
                Case "BINARY", "VARBINARY", "IMAGE", "LONGBINARY", "OLEOBJECT", "GENERAL" : Return "BLOB"
                ' A GUID is stored as text here, not as Jet's 16-byte binary GUID.
                Case "GUID", "UNIQUEIDENTIFIER" : Return "nvarchar(38)"
            End Select
            ' An unknown type name goes to SQLite as written, and SQLite accepts it, where Jet
            ' fails with a syntax error in the field definition.
            Return strType & strSize
        End Function

        ''' <summary>One Jet column definition in SQLite words.</summary>
        Private Shared Function ColumnDefinition(def As List(Of JetToken)) As String
            If def.Count = 0 OrElse def(0).IsWord("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN") Then Return Render(def)
            Dim sb As New Text.StringBuilder(Quote(def(0).Name))
            Dim i As Integer = 1
            Dim bolCounter As Boolean = False
            If i < def.Count AndAlso def(i).Kind = "w"c Then
                Dim grpSize As JetToken = If(i + 1 < def.Count AndAlso def(i + 1).Kind = "g"c, def(i + 1), Nothing)
                Dim strType As String = MapType(def(i).Text, grpSize)
                bolCounter = strType.Contains("AUTOINCREMENT")
                sb.Append(" " & strType)
                i += If(grpSize IsNot Nothing, 2, 1)
            End If
            Do While i < def.Count
                ' WITH COMPRESSION is dropped and has no effect.
                If def(i).IsWord("WITH") AndAlso i + 1 < def.Count AndAlso def(i + 1).IsWord("COMPRESSION", "COMP") Then
                    i += 2
                ElseIf bolCounter AndAlso def(i).IsWord("PRIMARY") AndAlso i + 1 < def.Count AndAlso def(i + 1).IsWord("KEY") Then
                    i += 2
                Else
                    sb.Append(" " & Render(New List(Of JetToken) From {def(i)}).Trim)
                    i += 1
                End If
            Loop
            Return sb.ToString
        End Function

        ''' <summary>A column of an existing table as a definition (for rebuilding and copying tables).</summary>
        Private Shared Function StoredColumn(col As String(), bolKeepKey As Boolean, bolAutoIncrement As Boolean) As String
            Dim strType As String = col(1)
            Dim strUpper As String = strType.ToUpperInvariant
            If strUpper = "INTEGER" AndAlso (Not bolKeepKey OrElse col(4) = "0") Then strType = "int"
            Dim s As String = Quote(col(0)) & " " & strType
            If strUpper.Contains("CHAR") OrElse strUpper.Contains("TEXT") OrElse strUpper.Contains("CLOB") Then s &= " COLLATE NOCASE"
            If bolKeepKey AndAlso col(4) = "1" Then
                s &= " PRIMARY KEY"
                If strUpper = "INTEGER" AndAlso bolAutoIncrement Then s &= " AUTOINCREMENT"
            End If
            If col(2) = "1" Then s &= " NOT NULL"
            If col(3) IsNot Nothing Then s &= " DEFAULT " & col(3)
            Return s
        End Function

        Private Shared Function RequireTable(cnn As Global.Mono.Data.Sqlite.SqliteConnection, strTable As String) As String
            Dim strReal As String = RealTableName(cnn, strTable)
            If strReal Is Nothing Then Throw New OleDbException("The Microsoft Jet database engine cannot find the input table or query '" & strTable & "'. Make sure it exists and that its name is spelled correctly.")
            Return strReal
        End Function

        Private Shared Function CreateStatement(cnn As Global.Mono.Data.Sqlite.SqliteConnection, lst As List(Of JetToken)) As Integer
            If lst.Count >= 4 AndAlso lst(1).IsWord("TABLE") AndAlso lst(3).Kind = "g"c Then
                Dim defs As New List(Of String)
                For Each def As List(Of JetToken) In SplitCommas(lst(3).Items)
                    defs.Add(ColumnDefinition(def))
                Next
                Run(cnn, "CREATE TABLE " & Quote(lst(2).Name) & " (" & String.Join(", ", defs) & ")")
                Return 0
            End If
            Dim i As Integer = 1
            Dim bolUnique As Boolean = False
            If lst(i).IsWord("UNIQUE") Then
                bolUnique = True
                i += 1
            End If
            If lst.Count >= i + 5 AndAlso lst(i).IsWord("INDEX") AndAlso lst(i + 2).IsWord("ON") AndAlso lst(i + 4).Kind = "g"c Then
                Dim strTable As String = RequireTable(cnn, lst(i + 3).Name)
                Dim bolPrimary As Boolean = False
                For j As Integer = i + 5 To lst.Count - 1
                    ' Of the WITH options only PRIMARY is honored; DISALLOW NULL and IGNORE NULL
                    ' are ignored. A WITH PRIMARY index becomes a unique index that still lets
                    ' several rows hold NULL, whereas Jet's primary key rejects nulls.
                    If lst(j).IsWord("PRIMARY") Then bolPrimary = True
                Next
                Dim strName As String = strTable & ":" & lst(i + 1).Name & If(bolPrimary, ":pk", "")
                Run(cnn, "CREATE " & If(bolUnique OrElse bolPrimary, "UNIQUE ", "") & "INDEX " & Quote(strName) & " ON " & Quote(strTable) & " " &
                    Render(New List(Of JetToken) From {lst(i + 4)}).Trim)
                Return 0
            End If
            Throw New OleDbException("Syntax error in CREATE statement.")
        End Function

        Private Shared Function DropStatement(cnn As Global.Mono.Data.Sqlite.SqliteConnection, lst As List(Of JetToken)) As Integer
            If lst.Count = 3 AndAlso lst(1).IsWord("TABLE") Then
                Run(cnn, "DROP TABLE " & Quote(RequireTable(cnn, lst(2).Name)))
                Return 0
            End If
            If lst.Count = 5 AndAlso lst(1).IsWord("INDEX") AndAlso lst(3).IsWord("ON") Then
                Dim strTable As String = RequireTable(cnn, lst(4).Name)
                For Each idx As Object() In Rows(cnn, "SELECT name FROM pragma_index_list(?)", strTable)
                    If String.Equals(JetIndexName(CStr(idx(0))), lst(2).Name, StringComparison.OrdinalIgnoreCase) Then
                        Run(cnn, "DROP INDEX " & Quote(CStr(idx(0))))
                        Return 0
                    End If
                Next
                Throw New OleDbException("Cannot find index '" & lst(2).Name & "'.")
            End If
            Throw New OleDbException("Syntax error in DROP TABLE or DROP INDEX.")
        End Function

        Private Shared Function AlterStatement(cnn As Global.Mono.Data.Sqlite.SqliteConnection, lst As List(Of JetToken)) As Integer
            If lst.Count < 5 OrElse Not lst(1).IsWord("TABLE") Then Throw New OleDbException("Syntax error in ALTER TABLE statement.")
            Dim strTable As String = RequireTable(cnn, lst(2).Name)
            Dim i As Integer = 4
            If lst(i).IsWord("COLUMN") Then i += 1
            Dim def As List(Of JetToken) = lst.GetRange(i, lst.Count - i)
            If lst(3).IsWord("ADD") Then
                Run(cnn, "ALTER TABLE " & Quote(strTable) & " ADD COLUMN " & ColumnDefinition(def))
            ElseIf lst(3).IsWord("DROP") Then
                Run(cnn, "ALTER TABLE " & Quote(strTable) & " DROP COLUMN " & Quote(def(0).Name))
            ElseIf lst(3).IsWord("ALTER") Then
                AlterColumn(cnn, strTable, def)
            Else
                Throw New OleDbException("Syntax error in ALTER TABLE statement.")
            End If
            Return 0
        End Function

        ''' <summary>SQLite cannot change a column's type, so the table is rebuilt with the new type.</summary>
        Private Shared Sub AlterColumn(cnn As Global.Mono.Data.Sqlite.SqliteConnection, strTable As String, def As List(Of JetToken))
            Dim columns As List(Of String()) = TableColumns(cnn, strTable)
            Dim strSql As String = CStr(Rows(cnn, "SELECT sql FROM sqlite_master WHERE type = 'table' AND name = ?", strTable)(0)(0))
            Dim bolAuto As Boolean = strSql.ToUpperInvariant.Contains("AUTOINCREMENT")
            Dim defs As New List(Of String)
            Dim bolFound As Boolean = False
            For Each col As String() In columns
                If String.Equals(col(0), def(0).Name, StringComparison.OrdinalIgnoreCase) Then
                    Dim strNew As String = ColumnDefinition(def)
                    If col(4) = "1" AndAlso Not strNew.Contains("PRIMARY KEY") Then strNew &= " PRIMARY KEY"
                    defs.Add(strNew)
                    bolFound = True
                Else
                    defs.Add(StoredColumn(col, True, bolAuto))
                End If
            Next
            If Not bolFound Then Throw New OleDbException("Field '" & def(0).Name & "' doesn't exist in table '" & strTable & "'.")
            Dim lstIndexes As New List(Of String)
            For Each r As Object() In Rows(cnn, "SELECT sql FROM sqlite_master WHERE type = 'index' AND tbl_name = ? AND sql IS NOT NULL", strTable)
                lstIndexes.Add(CStr(r(0)))
            Next
            Dim strTemp As String = strTable & "__jet_rebuild"
            Run(cnn, "SAVEPOINT jet_alter")
            Try
                Run(cnn, "CREATE TABLE " & Quote(strTemp) & " (" & String.Join(", ", defs) & ")")
                Run(cnn, "INSERT INTO " & Quote(strTemp) & " SELECT * FROM " & Quote(strTable))
                Run(cnn, "DROP TABLE " & Quote(strTable))
                Run(cnn, "ALTER TABLE " & Quote(strTemp) & " RENAME TO " & Quote(strTable))
                For Each s As String In lstIndexes
                    Run(cnn, s)
                Next
            Catch
                Run(cnn, "ROLLBACK TO jet_alter")
                Run(cnn, "RELEASE jet_alter")
                Throw
            End Try
            Run(cnn, "RELEASE jet_alter")
        End Sub

        ''' <summary>SELECT ... INTO t FROM ...: a new table with the columns' types, without keys or indexes.</summary>
        Private Shared Function SelectInto(cnn As Global.Mono.Data.Sqlite.SqliteConnection, lst As List(Of JetToken), intInto As Integer, lstValues As List(Of Object)) As Integer
            Dim strNew As String = lst(intInto + 1).Name
            If RealTableName(cnn, strNew) IsNot Nothing Then Throw New OleDbException("Table '" & strNew & "' already exists.")
            lst.RemoveRange(intInto, 2)
            If lst.Count = 4 AndAlso lst(1).IsOp("*") AndAlso lst(2).IsWord("FROM") AndAlso lst(3).Kind = "w"c Then
                Dim strSource As String = RequireTable(cnn, lst(3).Name)
                Dim defs As New List(Of String)
                For Each col As String() In TableColumns(cnn, strSource)
                    defs.Add(StoredColumn(col, False, False))
                Next
                Run(cnn, "CREATE TABLE " & Quote(strNew) & " (" & String.Join(", ", defs) & ")")
                Using cmd As New Global.Mono.Data.Sqlite.SqliteCommand("INSERT INTO " & Quote(strNew) & " SELECT * FROM " & Quote(strSource), cnn)
                    Return cmd.ExecuteNonQuery()
                End Using
            End If
            TranslateList(lst)
            Using cmd As Global.Mono.Data.Sqlite.SqliteCommand = MakeCommand(cnn, lst, lstValues)
                cmd.CommandText = "CREATE TABLE " & Quote(strNew) & " AS " & cmd.CommandText
                cmd.ExecuteNonQuery()
            End Using
            Return CInt(Rows(cnn, "SELECT COUNT(*) FROM " & Quote(strNew))(0)(0))
        End Function

#End Region

#Region "Jet values"

        Friend Shared Function IsNullValue(v As Object) As Boolean
            Return v Is Nothing OrElse TypeOf v Is DBNull
        End Function

        ''' <summary>A value as Jet turns it into text (numbers in the system's format).</summary>
        Friend Shared Function JetText(v As Object) As String
            If IsNullValue(v) Then Return ""
            If TypeOf v Is Double Then Return CDbl(v).ToString(Globalization.CultureInfo.CurrentCulture)
            Return Convert.ToString(v, Globalization.CultureInfo.CurrentCulture)
        End Function

        ''' <summary>A value as a number; Nothing when it is text that is not one.</summary>
        Friend Shared Function JetNumber(v As Object) As Object
            If TypeOf v Is Long OrElse TypeOf v Is Integer Then Return CLng(v)
            If TypeOf v Is Double Then Return v
            Dim s As String = JetText(v).Trim
            Dim lng As Long
            If Long.TryParse(s, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, lng) Then Return lng
            Dim dbl As Double
            If Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dbl) Then Return dbl
            If Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, dbl) Then Return dbl
            Return Nothing
        End Function

        Friend Shared Function JetDate(v As Object, ByRef dat As Date) As Boolean
            If IsNullValue(v) Then Return False
            Dim s As String = JetText(v).Trim
            ' Text shorter than six characters, such as a day and month alone like "1/2", is never
            ' taken as a date here, though Jet reads such text as a date.
            If s.Length < 6 OrElse Not s.Any(Function(c) Not Char.IsDigit(c)) Then Return False
            Return Date.TryParse(s, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.AllowWhiteSpaces, dat) OrElse
                Date.TryParse(s, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AllowWhiteSpaces, dat)
        End Function

        Friend Shared Sub Fail(strMessage As String)
            If strPendingError Is Nothing Then strPendingError = strMessage
        End Sub

#End Region

    End Class

#Region "SQLite functions"

    ''' <summary>Text compares and sorts without regard to case, also outside ASCII.</summary>
    <Global.Mono.Data.Sqlite.SqliteFunctionAttribute(Name:="NOCASE", FuncType:=Global.Mono.Data.Sqlite.FunctionType.Collation)>
    Friend NotInheritable Class JetNoCase
        Inherits Global.Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Compare(param1 As String, param2 As String) As Integer
            Return String.Compare(param1, param2, Globalization.CultureInfo.CurrentCulture, Globalization.CompareOptions.IgnoreCase)
        End Function
    End Class

    ''' <summary>LIKE with % and _ (as through OLE DB) and [..], ignoring case.</summary>
    <Global.Mono.Data.Sqlite.SqliteFunctionAttribute(Name:="like", Arguments:=2, FuncType:=Global.Mono.Data.Sqlite.FunctionType.Scalar)>
    Friend NotInheritable Class JetLike
        Inherits Global.Mono.Data.Sqlite.SqliteFunction
        Private Shared ReadOnly dicPatterns As New Dictionary(Of String, Text.RegularExpressions.Regex)

        Public Overrides Function Invoke(args() As Object) As Object
            If JetSql.IsNullValue(args(0)) OrElse JetSql.IsNullValue(args(1)) Then Return DBNull.Value
            Dim strPattern As String = JetSql.JetText(args(0))
            Dim rx As Text.RegularExpressions.Regex = Nothing
            SyncLock dicPatterns
                If Not dicPatterns.TryGetValue(strPattern, rx) Then
                    Dim sb As New Text.StringBuilder("^")
                    Dim i As Integer = 0
                    Do While i < strPattern.Length
                        Dim ch As Char = strPattern(i)
                        If ch = "%"c Then
                            sb.Append(".*")
                        ElseIf ch = "_"c Then
                            sb.Append(".")
                        ElseIf ch = "["c AndAlso strPattern.IndexOf("]"c, i + 1) > i + 1 Then
                            Dim j As Integer = strPattern.IndexOf("]"c, i + 1)
                            Dim strSet As String = strPattern.Substring(i + 1, j - i - 1)
                            If strSet.StartsWith("!") Then strSet = "^" & strSet.Substring(1)
                            sb.Append("[" & strSet.Replace("\", "\\") & "]")
                            i = j
                        Else
                            sb.Append(Text.RegularExpressions.Regex.Escape(ch))
                        End If
                        i += 1
                    Loop
                    sb.Append("$")
                    rx = New Text.RegularExpressions.Regex(sb.ToString, Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
                    dicPatterns(strPattern) = rx
                End If
            End SyncLock
            ' A match gives 1, where a Jet comparison yields -1 for true.
            Return If(rx.IsMatch(JetSql.JetText(args(1))), 1L, 0L)
        End Function
    End Class

    ''' <summary>Jet's +: text + text joins, otherwise numbers add; NULL gives NULL.</summary>
    <Global.Mono.Data.Sqlite.SqliteFunctionAttribute(Name:="jet_add", Arguments:=2, FuncType:=Global.Mono.Data.Sqlite.FunctionType.Scalar)>
    Friend NotInheritable Class JetAdd
        Inherits Global.Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetSql.IsNullValue(args(0)) OrElse JetSql.IsNullValue(args(1)) Then Return DBNull.Value
            If TypeOf args(0) Is String AndAlso TypeOf args(1) Is String Then Return CStr(args(0)) & CStr(args(1))
            Dim a As Object = JetSql.JetNumber(args(0))
            Dim b As Object = JetSql.JetNumber(args(1))
            If a Is Nothing OrElse b Is Nothing Then
                JetSql.Fail("Data type mismatch in criteria expression.")
                Return DBNull.Value
            End If
            If TypeOf a Is Long AndAlso TypeOf b Is Long Then Return CLng(a) + CLng(b)
            Return CDbl(a) + CDbl(b)
        End Function
    End Class

    ''' <summary>Jet's &amp;: joins values as text; NULL counts as empty text.</summary>
    <Global.Mono.Data.Sqlite.SqliteFunctionAttribute(Name:="jet_cat", Arguments:=2, FuncType:=Global.Mono.Data.Sqlite.FunctionType.Scalar)>
    Friend NotInheritable Class JetCat
        Inherits Global.Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetSql.IsNullValue(args(0)) AndAlso JetSql.IsNullValue(args(1)) Then Return DBNull.Value
            Return JetSql.JetText(args(0)) & JetSql.JetText(args(1))
        End Function
    End Class

    ''' <summary>InStr([start,] text, search), ignoring case; 0 when not found.</summary>
    <Global.Mono.Data.Sqlite.SqliteFunctionAttribute(Name:="jet_instr", Arguments:=-1, FuncType:=Global.Mono.Data.Sqlite.FunctionType.Scalar)>
    Friend NotInheritable Class JetInStr
        Inherits Global.Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Dim intStart As Long = 1
            Dim intFirst As Integer = 0
            If args.Length = 3 Then
                If JetSql.IsNullValue(args(0)) Then Return DBNull.Value
                intStart = CLng(JetSql.JetNumber(args(0)))
                intFirst = 1
            End If
            If JetSql.IsNullValue(args(intFirst)) OrElse JetSql.IsNullValue(args(intFirst + 1)) Then Return DBNull.Value
            Dim s As String = JetSql.JetText(args(intFirst))
            If intStart < 1 Then
                JetSql.Fail("Invalid procedure call or argument.")
                Return DBNull.Value
            End If
            If intStart > s.Length + 1 Then Return 0L
            Return CLng(Globalization.CultureInfo.CurrentCulture.CompareInfo.IndexOf(s, JetSql.JetText(args(intFirst + 1)), CInt(intStart - 1), Globalization.CompareOptions.IgnoreCase) + 1)
        End Function
    End Class

    <Global.Mono.Data.Sqlite.SqliteFunctionAttribute(Name:="jet_left", Arguments:=2, FuncType:=Global.Mono.Data.Sqlite.FunctionType.Scalar)>
    Friend NotInheritable Class JetLeft
        Inherits Global.Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetSql.IsNullValue(args(0)) OrElse JetSql.IsNullValue(args(1)) Then Return DBNull.Value
            Dim n As Long = CLng(JetSql.JetNumber(args(1)))
            If n < 0 Then
                JetSql.Fail("Invalid procedure call or argument.")
                Return DBNull.Value
            End If
            Dim s As String = JetSql.JetText(args(0))
            Return s.Substring(0, CInt(Math.Min(n, s.Length)))
        End Function
    End Class

    <Global.Mono.Data.Sqlite.SqliteFunctionAttribute(Name:="jet_right", Arguments:=2, FuncType:=Global.Mono.Data.Sqlite.FunctionType.Scalar)>
    Friend NotInheritable Class JetRight
        Inherits Global.Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetSql.IsNullValue(args(0)) OrElse JetSql.IsNullValue(args(1)) Then Return DBNull.Value
            Dim n As Long = CLng(JetSql.JetNumber(args(1)))
            If n < 0 Then
                JetSql.Fail("Invalid procedure call or argument.")
                Return DBNull.Value
            End If
            Dim s As String = JetSql.JetText(args(0))
            Return s.Substring(s.Length - CInt(Math.Min(n, s.Length)))
        End Function
    End Class

    ''' <summary>Round(x[, places]) rounds halves to even, as Jet does.</summary>
    <Global.Mono.Data.Sqlite.SqliteFunctionAttribute(Name:="jet_round", Arguments:=-1, FuncType:=Global.Mono.Data.Sqlite.FunctionType.Scalar)>
    Friend NotInheritable Class JetRound
        Inherits Global.Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetSql.IsNullValue(args(0)) Then Return DBNull.Value
            Dim x As Object = JetSql.JetNumber(args(0))
            If x Is Nothing Then
                JetSql.Fail("Data type mismatch in criteria expression.")
                Return DBNull.Value
            End If
            Dim intPlaces As Integer = If(args.Length > 1 AndAlso Not JetSql.IsNullValue(args(1)), CInt(JetSql.JetNumber(args(1))), 0)
            Return Math.Round(CDbl(x), intPlaces, MidpointRounding.ToEven)
        End Function
    End Class

    ''' <summary>DateDiff(interval, date1, date2) counts interval boundaries; NULL when a date is not one.</summary>
    <Global.Mono.Data.Sqlite.SqliteFunctionAttribute(Name:="jet_datediff", Arguments:=-1, FuncType:=Global.Mono.Data.Sqlite.FunctionType.Scalar)>
    Friend NotInheritable Class JetDateDiff
        Inherits Global.Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Dim d1, d2 As Date
            If args.Length < 3 OrElse Not JetSql.JetDate(args(1), d1) OrElse Not JetSql.JetDate(args(2), d2) Then Return DBNull.Value
            Select Case JetSql.JetText(args(0)).ToLowerInvariant
                Case "yyyy" : Return CLng(d2.Year - d1.Year)
                Case "q" : Return CLng((d2.Year - d1.Year) * 4 + ((d2.Month - 1) \ 3 - (d1.Month - 1) \ 3))
                Case "m" : Return CLng((d2.Year - d1.Year) * 12 + d2.Month - d1.Month)
                Case "d", "y" : Return CLng((d2.Date - d1.Date).TotalDays)
                ' "ww" is handled the same as "w" here, as whole seven-day spans. Jet's "ww"
                ' counts the Sundays crossed. The h, n and s cases count whole elapsed units
                ' rather than boundaries crossed, so 10:59 to 11:00 gives 0 hours here and 1 in
                ' Jet.
                Case "w", "ww" : Return CLng(Math.Floor((d2.Date - d1.Date).TotalDays / 7))
                Case "h" : Return CLng(Math.Floor((d2 - d1).TotalHours))
                Case "n" : Return CLng(Math.Floor((d2 - d1).TotalMinutes))
                Case "s" : Return CLng(Math.Floor((d2 - d1).TotalSeconds))
            End Select
            JetSql.Fail("Invalid procedure call or argument.")
            Return DBNull.Value
        End Function
    End Class

    ''' <summary>Date() as text yyyy-MM-dd (read back by the date functions).</summary>
    <Global.Mono.Data.Sqlite.SqliteFunctionAttribute(Name:="jet_date", Arguments:=0, FuncType:=Global.Mono.Data.Sqlite.FunctionType.Scalar)>
    Friend NotInheritable Class JetToday
        Inherits Global.Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            ' The result is text, not a date value as from Jet's Date(). Comparing it with a
            ' stored date therefore depends on how that date was written.
            Return Date.Today.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    <Global.Mono.Data.Sqlite.SqliteFunctionAttribute(Name:="jet_isdate", Arguments:=1, FuncType:=Global.Mono.Data.Sqlite.FunctionType.Scalar)>
    Friend NotInheritable Class JetIsDate
        Inherits Global.Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Dim d As Date
            ' True is given as 1, where Jet's IsDate gives -1.
            Return If(JetSql.JetDate(args(0), d), 1L, 0L)
        End Function
    End Class

    ''' <summary>jet_one(rows, value): a subquery used as one value that has more rows is an error.</summary>
    <Global.Mono.Data.Sqlite.SqliteFunctionAttribute(Name:="jet_one", Arguments:=2, FuncType:=Global.Mono.Data.Sqlite.FunctionType.Scalar)>
    Friend NotInheritable Class JetOne
        Inherits Global.Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If Not JetSql.IsNullValue(args(0)) AndAlso CLng(args(0)) > 1 Then JetSql.Fail("At most one record can be returned by this subquery.")
            Return args(1)
        End Function
    End Class

#End Region

End Namespace
