' Stands in for JRO (Microsoft Jet and Replication Objects): JetEngine.CompactDatabase writes a
' compacted copy of a Jet database to another file. The copy is made by SQLite (VACUUM INTO).
Namespace Global.JRO

    Public Class JetEngine

        Public Sub CompactDatabase(SourceConnection As String, Destconnection As String)
            Dim strDest As String = Global.System.Data.OleDb.JetSql.DataSourceOf(Destconnection)
            If Global.System.IO.File.Exists(strDest) Then Throw New Global.System.Runtime.InteropServices.COMException("Database already exists.")
            Global.System.Data.OleDb.JetSql.Execute(SourceConnection, "VACUUM INTO '" & strDest.Replace("'", "''") & "'")
        End Sub

    End Class

End Namespace
