' Stands in for ADOX (Microsoft ADO Extensions for DDL and Security, the COM catalog of a Jet
' database): Catalog.Create makes an empty database file, and Tables(t).Name and
' Tables(t).Columns(c).Name rename a table or a column at once. The work goes to SQLite.
Namespace Global.ADOX

    Public Class Catalog
        Private strConnection As String = ""

        ''' <summary>
        ''' Holds and returns a connection string, unlike ADOX, where reading ActiveConnection gives
        ''' the catalog's ADO Connection object.
        ''' </summary>
        Public Property ActiveConnection As Object
            Get
                Return strConnection
            End Get
            Set(value As Object)
                strConnection = CStr(value)
            End Set
        End Property

        Public Sub let_ActiveConnection(value As Object)
            ActiveConnection = value
        End Sub

        ''' <summary>Makes the empty database file; fails when the file exists, as Jet does.</summary>
        Public Function Create(strConnect As String) As Object
            Dim strFile As String = Global.System.Data.OleDb.JetSql.DataSourceOf(strConnect)
            If Global.System.IO.File.Exists(strFile) Then Throw New Global.System.Runtime.InteropServices.COMException("Database already exists.")
            Global.System.Data.OleDb.JetSql.CreateFile(strFile)
            ' Only the string is kept and no connection stays open; ADOX's Create opens a
            ' connection to the new catalog and sets ActiveConnection to it.
            strConnection = strConnect
            Return Nothing
        End Function

        Public ReadOnly Property Tables As Tables
            Get
                Return New Tables(strConnection)
            End Get
        End Property
    End Class

    Public Class Tables
        Private ReadOnly strConnection As String

        Friend Sub New(strConnect As String)
            strConnection = strConnect
        End Sub

        ''' <summary>
        ''' Looks up only by name, not by ordinal as ADOX also allows, and checks the file on each
        ''' access; there is no Count, Append, Delete or Refresh as on the ADOX collection.
        ''' </summary>
        Default Public ReadOnly Property Item(strName As String) As Table
            Get
                If Not Global.System.Data.OleDb.JetSql.TableExists(strConnection, strName) Then Throw New Global.System.Runtime.InteropServices.COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                Return New Table(strConnection, strName)
            End Get
        End Property
    End Class

    Public Class Table
        Private ReadOnly strConnection As String
        Private strTable As String

        Friend Sub New(strConnect As String, strName As String)
            strConnection = strConnect
            strTable = strName
        End Sub

        Public Property Name As String
            Get
                Return strTable
            End Get
            Set(value As String)
                If value = strTable Then Exit Property
                ' SQLite takes no rename that changes only the case, so that one goes through a
                ' temporary name.
                If String.Equals(value, strTable, StringComparison.OrdinalIgnoreCase) Then
                    Global.System.Data.OleDb.JetSql.Execute(strConnection, "ALTER TABLE [" & strTable & "] RENAME TO [" & strTable & "_adox]")
                    strTable &= "_adox"
                End If
                Global.System.Data.OleDb.JetSql.Execute(strConnection, "ALTER TABLE [" & strTable & "] RENAME TO [" & value & "]")
                strTable = value
            End Set
        End Property

        Public ReadOnly Property Columns As Columns
            Get
                Return New Columns(strConnection, strTable)
            End Get
        End Property
    End Class

    Public Class Columns
        Private ReadOnly strConnection As String
        Private ReadOnly strTable As String

        Friend Sub New(strConnect As String, strName As String)
            strConnection = strConnect
            strTable = strName
        End Sub

        Default Public ReadOnly Property Item(strName As String) As Column
            Get
                Dim strReal As String = Global.System.Data.OleDb.JetSql.ColumnName(strConnection, strTable, strName)
                If strReal Is Nothing Then Throw New Global.System.Runtime.InteropServices.COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                Return New Column(strConnection, strTable, strReal)
            End Get
        End Property
    End Class

    Public Class Column
        Private ReadOnly strConnection As String
        Private ReadOnly strTable As String
        Private strColumn As String

        Friend Sub New(strConnect As String, strTableName As String, strName As String)
            strConnection = strConnect
            strTable = strTableName
            strColumn = strName
        End Sub

        Public Property Name As String
            Get
                Return strColumn
            End Get
            Set(value As String)
                If value = strColumn Then Exit Property
                Global.System.Data.OleDb.JetSql.Execute(strConnection, "ALTER TABLE [" & strTable & "] RENAME COLUMN [" & strColumn & "] TO [" & value & "]")
                strColumn = value
            End Set
        End Property
    End Class

End Namespace
