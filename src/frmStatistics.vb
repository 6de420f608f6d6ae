' When the form loads, it reads the database named by the connection string and fills two labels:
' the number of individuals, and the average lifespan grouped by birth decade. GetStatistics opens
' one connection and reuses one command for both queries in turn. Each query's reader is closed
' before the next query runs. Resize enforces a minimum size and lays out the tab control and
' chart.
Option Explicit On
Imports System.Data.OleDb

Public Class frmStatistics

    Private Sub frmStatistics_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strConn As String

        Me.Text = "Statistik"
        lblAmount.Text = ""  '-> Reset
        lblAmount.Font = My.Settings.Font
        lblAverageAge.Font = My.Settings.Font
        strConn = GetConnectionString(True)
        Call GetStatistics(strConn)

    End Sub

    Private Sub frmStatistics_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' The 420 by 400 minimum keeps the tab control at least 340 by 330 after the offsets
        ' below.
        If Me.Width < 420 Then
            Me.Width = 420
        End If
        If Me.Height < 400 Then
            Me.Height = 400
        End If
        tabStatistics.Width = Me.Width - 80
        tabStatistics.Height = Me.Height - 70
        ' The chart sits 20 pixels to the right of the tab control, so it follows the tab's width.
        picChart.Left = tabStatistics.Width + 20

    End Sub


    Private Sub GetStatistics(ByVal strConn As String)

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim conn As OleDbConnection

        ' With an empty connection string nothing is queried, and lblAmount stays blank from Load.
        If Len(strConn) > 0 Then
            conn = New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    ' Get the number of individuals in the database
                    cmd = New OleDbCommand
                    cmd.Connection = conn
                    cmd.CommandText = "SELECT COUNT(IndividualID) FROM Individuals"
                    rdr = cmd.ExecuteReader()
                    If Not rdr.IsClosed Then
                        If rdr.HasRows Then
                            rdr.Read()
                            ' The count label is only filled when the query returns a non-null
                            ' value.
                            If Not IsDBNull(rdr(0)) Then
                                lblAmount.Text = "Databas: " & My.Settings.Database & vbCrLf & "Antal personer: " & rdr(0).ToString
                            End If
                        End If
                        rdr.Close()
                    End If
                    ' Get the average age with respect to the decade
                    cmd.CommandText = "SELECT Left(BirthDate, 3) * 10 & ' - ' & 9 + Left(BirthDate, 3) * 10 AS decade, " & _
                                      "Round(Avg(DateDiff('M', BirthDate, DeathDate)) / 12, 0) AS average " & _
                                      "FROM [Individuals] " & _
                                      "WHERE IsDate(BirthDate) = true " & _
                                      "AND IsDate(DeathDate) = true " & _
                                      "AND IndividualID IN (SELECT IndividualID FROM Individuals " & _
                                      "WHERE DateDiff('yyyy', BirthDate, Date()) < 240 AND DateDiff('yyyy', BirthDate, Date()) > 100 AND IsDate(BirthDate) = true " & _
                                      "AND IsDate(DeathDate) = true) " & _
                                      "GROUP BY Left(BirthDate, 3) " & _
                                      "ORDER BY Left(BirthDate, 3)" ' -> Filtering out all with reasonable ages
                    ' Each decade key takes the first three characters of BirthDate times ten. A
                    ' BirthDate starting "1852" gives 185, so the row reads "1850 - 1859". The
                    ' average is months lived divided by 12 and rounded, so 840 months gives 70.
                    ' Only people with valid birth and death dates, born between 100 and 240 years
                    ' ago, are counted.
                    rdr = cmd.ExecuteReader()
                    If Not rdr.IsClosed Then
                        If rdr.HasRows Then
                            ' The heading is written only when some decade has data, so with no
                            ' rows the label keeps its previous text.
                            lblAverageAge.Text = "Medellivslängd per födelseår" & vbCrLf
                            While rdr.Read
                                lblAverageAge.Text &= rdr(0).ToString & ": " & rdr(1).ToString & " år" & vbCrLf
                            End While
                        End If
                        rdr.Close()
                    End If
                    cmd.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                ' Errors go only to the console, and the labels keep whatever was set before the
                ' failure.
                Console.WriteLine(ex.Message)
            End Try
            ' This runs after the Try block, so the connection is disposed whether or not a query
            ' failed.
            conn.Dispose()
        End If

    End Sub

End Class
