' Stands in for System.Data.OleDb with the Microsoft.Jet.OLEDB.4.0 provider (Access/Jet
' databases), which Mono does not implement. Only the members the program calls are here. The
' statements go to SQLite through Mono.Data.Sqlite after JetSql has turned Jet SQL into SQLite SQL.
' A reader holds its whole result, so readers, writes and other connections never block each other.
Namespace Global.System.Data.OleDb

    Public Enum OleDbType
        [Integer] = 3
        [Double] = 5
        VarWChar = 202
        LongVarWChar = 203
    End Enum

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Primary_Keys As New Guid("c8b522c5-5cf3-11ce-ade5-00aa0044773d")
    End Class

    ''' <summary>
    ''' Unlike the real OleDbException, which is sealed and has no public constructor, this class
    ''' can be built and inherited; it carries only a message and an inner exception, with no Errors
    ''' collection or provider error codes.
    ''' </summary>
    Public Class OleDbException
        Inherits Common.DbException

        Public Sub New(strMessage As String, Optional exInner As Exception = Nothing)
            MyBase.New(strMessage, exInner)
        End Sub
    End Class

    Public Class OleDbConnection
        Implements IDisposable

        Private strConnection As String = ""
        Private cnnState As ConnectionState = ConnectionState.Closed
        Friend cnnSqlite As Global.Mono.Data.Sqlite.SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(strConnect As String)
            strConnection = strConnect
        End Sub

        Public Property ConnectionString As String
            Get
                Return strConnection
            End Get
            Set(value As String)
                If cnnState = ConnectionState.Open Then Throw New InvalidOperationException("Not allowed to change the 'ConnectionString' property. The connection's current state is open.")
                strConnection = If(value, "")
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return cnnState
            End Get
        End Property

        Public Sub Open()
            If cnnState = ConnectionState.Open Then Throw New InvalidOperationException("The connection was not closed. The connection's current state is open.")
            If strConnection = "" Then Throw New InvalidOperationException("The ConnectionString property has not been initialized.")
            cnnSqlite = JetSql.OpenFile(JetSql.DataSourceOf(strConnection))
            cnnState = ConnectionState.Open
        End Sub

        Public Sub Close()
            If cnnSqlite IsNot Nothing Then
                cnnSqlite.Close()
                cnnSqlite.Dispose()
                cnnSqlite = Nothing
            End If
            cnnState = ConnectionState.Closed
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Friend Sub CheckOpen()
            If cnnState <> ConnectionState.Open Then Throw New InvalidOperationException("ExecuteReader requires an open and available Connection. The connection's current state is closed.")
        End Sub

        ''' <summary>The "Tables" collection: TABLE_CATALOG, TABLE_SCHEMA, TABLE_NAME, TABLE_TYPE; restriction 2 is the table name, 3 the type.</summary>
        Public Function GetSchema(strCollection As String) As DataTable
            Return GetSchema(strCollection, Nothing)
        End Function

        Public Function GetSchema(strCollection As String, Restrictions() As String) As DataTable
            CheckOpen()
            ' Only the Tables collection is served here, and only restrictions 2 and 3 are read;
            ' the real provider also returns collections such as Columns, Indexes and Views, which
            ' throw ArgumentException in this stub.
            If Not String.Equals(strCollection, "Tables", StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("The requested collection (" & strCollection & ") is not defined.")
            Dim strTable As String = Nothing
            Dim strType As String = Nothing
            If Restrictions IsNot Nothing Then
                If Restrictions.Length > 2 Then strTable = Restrictions(2)
                If Restrictions.Length > 3 Then strType = Restrictions(3)
            End If
            Return JetSql.TablesSchema(cnnSqlite, strTable, strType)
        End Function

        Public Function GetOleDbSchemaTable(schema As Guid, Restrictions() As Object) As DataTable
            CheckOpen()
            Dim strTable As String = Nothing
            If Restrictions IsNot Nothing AndAlso Restrictions.Length > 2 AndAlso Restrictions(2) IsNot Nothing Then strTable = CStr(Restrictions(2))
            ' Any schema Guid other than Primary_Keys throws here, whereas the real
            ' GetOleDbSchemaTable also answers Guids such as those for tables and columns.
            If schema = OleDbSchemaGuid.Primary_Keys Then Return JetSql.PrimaryKeysSchema(cnnSqlite, strTable)
            Throw New ArgumentException("The schema is not supported.")
        End Function
    End Class

    Public Class OleDbParameter
        Public Property ParameterName As String = ""
        Public Property Value As Object
        Public Property OleDbType As OleDbType = OleDbType.VarWChar
        Public Property Size As Integer
        Public Property SourceColumn As String = ""

        Public Sub New(strName As String, objValue As Object)
            ParameterName = strName
            Value = objValue
        End Sub

        Public Sub New(strName As String, dbType As OleDbType, Optional intSize As Integer = 0, Optional strSourceColumn As String = "")
            ParameterName = strName
            OleDbType = dbType
            Size = intSize
            SourceColumn = strSourceColumn
        End Sub
    End Class

    ''' <summary>Parameters bind by position, as with Jet; the names only find a parameter in the collection.</summary>
    Public Class OleDbParameterCollection

        Private ReadOnly lstParameters As New List(Of OleDbParameter)

        Public Function Add(param As OleDbParameter) As OleDbParameter
            lstParameters.Add(param)
            Return param
        End Function

        Public Function Add(strName As String, dbType As OleDbType) As OleDbParameter
            Return Add(New OleDbParameter(strName, dbType))
        End Function

        Public Function Add(strName As String, dbType As OleDbType, intSize As Integer) As OleDbParameter
            Return Add(New OleDbParameter(strName, dbType, intSize))
        End Function

        Public Function Add(strName As String, dbType As OleDbType, intSize As Integer, strSourceColumn As String) As OleDbParameter
            Return Add(New OleDbParameter(strName, dbType, intSize, strSourceColumn))
        End Function

        Public Function AddWithValue(strName As String, objValue As Object) As OleDbParameter
            Return Add(New OleDbParameter(strName, objValue))
        End Function

        Public Sub Clear()
            lstParameters.Clear()
        End Sub

        Default Public ReadOnly Property Item(strName As String) As OleDbParameter
            Get
                For Each p As OleDbParameter In lstParameters
                    If String.Equals(p.ParameterName, strName, StringComparison.OrdinalIgnoreCase) Then Return p
                Next
                Throw New IndexOutOfRangeException("An OleDbParameter with ParameterName '" & strName & "' is not contained by this OleDbParameterCollection.")
            End Get
        End Property

        ''' <summary>
        ''' Only each Value goes on, in the order added; OleDbType, Size and SourceColumn are
        ''' dropped, whereas the real provider binds each value using its declared OleDbType and
        ''' Size.
        ''' </summary>
        Friend Function Values() As List(Of Object)
            Dim lst As New List(Of Object)
            For Each p As OleDbParameter In lstParameters
                lst.Add(p.Value)
            Next
            Return lst
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String = ""
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(strSql As String, cnn As OleDbConnection)
            CommandText = strSql
            Connection = cnn
        End Sub

        Private Function OpenConnection() As Global.Mono.Data.Sqlite.SqliteConnection
            If Connection Is Nothing Then Throw New InvalidOperationException("ExecuteReader: Connection property has not been initialized.")
            Connection.CheckOpen()
            Return Connection.cnnSqlite
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return JetSql.Query(OpenConnection(), CommandText, Parameters.Values())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return JetSql.NonQuery(OpenConnection(), CommandText, Parameters.Values())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A forward-only reader over a result held in memory.</summary>
    Public Class OleDbDataReader
        Implements IDisposable

        Private ReadOnly strNames() As String
        Private ReadOnly typFields() As Type
        Private ReadOnly lstRows As List(Of Object())
        Private intRow As Integer = -1
        Private bolClosed As Boolean = False

        Friend Sub New(names() As String, types() As Type, rows As List(Of Object()))
            strNames = names
            typFields = types
            lstRows = rows
        End Sub

        Public Function Read() As Boolean
            If bolClosed Then Throw New InvalidOperationException("Invalid attempt to call Read when reader is closed.")
            If intRow < lstRows.Count Then intRow += 1
            Return intRow < lstRows.Count
        End Function

        Public ReadOnly Property HasRows As Boolean
            Get
                Return lstRows.Count > 0
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean
            Get
                Return bolClosed
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return strNames.Length
            End Get
        End Property

        Public Sub Close()
            bolClosed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public Function GetName(intIndex As Integer) As String
            Return strNames(intIndex)
        End Function

        Friend Function GetFieldType(intIndex As Integer) As Type
            Return typFields(intIndex)
        End Function

        Private Function GetOrdinal(strName As String) As Integer
            For i As Integer = 0 To strNames.Length - 1
                If strNames(i) = strName Then Return i
            Next
            For i As Integer = 0 To strNames.Length - 1
                If String.Equals(strNames(i), strName, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Throw New IndexOutOfRangeException(strName)
        End Function

        Private Function GetValue(intIndex As Integer) As Object
            If bolClosed Then Throw New InvalidOperationException("Invalid attempt to read when reader is closed.")
            If intRow < 0 OrElse intRow >= lstRows.Count Then Throw New InvalidOperationException("No data exists for the row/column.")
            Return lstRows(intRow)(intIndex)
        End Function

        Default Public ReadOnly Property Item(intIndex As Integer) As Object
            Get
                Return GetValue(intIndex)
            End Get
        End Property

        Default Public ReadOnly Property Item(strName As String) As Object
            Get
                Return GetValue(GetOrdinal(strName))
            End Get
        End Property
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Public Property SelectCommand As OleDbCommand

        Public Sub New(cmd As OleDbCommand)
            SelectCommand = cmd
        End Sub

        Public Sub New(strSql As String, cnn As OleDbConnection)
            SelectCommand = New OleDbCommand(strSql, cnn)
        End Sub

        ''' <summary>Adds missing columns (also when there are no rows) and fills columns already made by name.</summary>
        Public Function Fill(tbl As DataTable) As Integer
            Dim bolOpened As Boolean = False
            If SelectCommand.Connection IsNot Nothing AndAlso SelectCommand.Connection.State <> ConnectionState.Open Then
                SelectCommand.Connection.Open()
                bolOpened = True
            End If
            Dim intCount As Integer = 0
            Try
                Dim rdr As OleDbDataReader = SelectCommand.ExecuteReader()
                Dim intColumn(rdr.FieldCount - 1) As Integer
                For i As Integer = 0 To rdr.FieldCount - 1
                    intColumn(i) = tbl.Columns.IndexOf(rdr.GetName(i))
                    If intColumn(i) = -1 Then
                        tbl.Columns.Add(rdr.GetName(i), rdr.GetFieldType(i))
                        intColumn(i) = tbl.Columns.Count - 1
                    End If
                Next
                tbl.BeginLoadData()
                Do While rdr.Read()
                    Dim row As DataRow = tbl.NewRow()
                    For i As Integer = 0 To rdr.FieldCount - 1
                        row(intColumn(i)) = rdr(i)
                    Next
                    tbl.Rows.Add(row)
                    intCount += 1
                Loop
                tbl.EndLoadData()
                tbl.AcceptChanges()
                rdr.Close()
            Finally
                If bolOpened Then SelectCommand.Connection.Close()
            End Try
            Return intCount
        End Function

        Public Function Fill(ds As DataSet, strTable As String) As Integer
            If Not ds.Tables.Contains(strTable) Then ds.Tables.Add(strTable)
            Return Fill(ds.Tables(strTable))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
