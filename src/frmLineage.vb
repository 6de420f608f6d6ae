' Builds the Lineage table for the proband selected in frmMain. After the user confirms, Anlinje
' empties Lineage and walks upward from the proband one generation at a time, using GetParents to
' fill an in-memory table of person numbers and generations. It then drops repeated person numbers
' and inserts each remaining one into Lineage. lblGeneration shows progress during the walk and
' has ". Klart." appended once Anlinje returns.
Option Explicit On
Imports System.Data.OleDb

Public Class frmLineage

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Me.Close()
        Dispose()
    End Sub

    Private Sub btnLineage_Click(sender As Object, e As EventArgs) Handles btnLineage.Click
        Dim strConn As String

        strConn = GetConnectionString(True)
        If (frmMain.lngProband > 0) Then
            If (MsgBox("Vill du skapa eget led för " + GetName(strConn, frmMain.lngProband) + "?", vbQuestion + vbYesNo) = vbYes) Then
                ' The button stays disabled while Anlinje runs because its DoEvents calls could
                ' otherwise let a second click start another run.
                btnLineage.Enabled = False
                Anlinje(strConn, frmMain.lngProband)
                lblGeneration.Text += ". Klart."
                btnLineage.Enabled = True
            End If
        Else
            MsgBox("Hittar inget proband.", vbInformation)
        End If
    End Sub

    Private Sub frmLineage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Eget led"
    End Sub

    '-----------------------------------------------------------------
    ' EGET LED
    '-----------------------------------------------------------------
    'Skapar ett eget led med probanden i fokus

    Private Sub Anlinje(strConn As String, lngPersonnr As Long)
        Dim cnn As OleDbConnection
        Dim cmd As OleDbCommand
        Dim funnen As DataTable
        Dim row As DataRow
        Dim generation As Integer
        Dim parent1, parent2 As Long
        Dim intParentGeneration As Integer
        Dim strFilter As String
        Dim results() As DataRow
        Dim x As DataRow
        Dim intFamiljenr As Integer
        Dim newTable As DataTable

        If (Len(strConn) = 0) Then Exit Sub

        cnn = New OleDbConnection
        cnn.ConnectionString = strConn

        Try
            cnn.Open()
            If (cnn.State = ConnectionState.Open) Then

                cmd = New OleDbCommand
                cmd.Connection = cnn: cmd.CommandText = "DELETE FROM Lineage"
                cmd.ExecuteNonQuery()

                ' Columns added without a type are String columns, so Generation holds text and
                ' the filter below compares it with a quoted value.
                funnen = New DataTable
                funnen.Columns.Add("Personnr")
                funnen.Columns.Add("Generation")

                row = funnen.NewRow
                row.Item("Personnr") = lngPersonnr
                row.Item("Generation") = 1
                funnen.Rows.Add(row)

                generation = 1
                parent1 = 0
                parent2 = 0

                ' On the first pass results is still Nothing, and OrElse keeps results.Count from
                ' being evaluated. The loop ends at the first generation whose Select returns no
                ' rows.
                Do While (generation = 1) OrElse (results.Count > 0)

                    ' For example, with generation 2 the filter is Generation = '2', which selects
                    ' the parents that the proband's pass added.
                    strFilter = "Generation = '" + CStr(generation) + "'"
                    lblGeneration.Text = "Generation: " & generation.ToString

                    results = funnen.Select(strFilter)
                    For Each x In results

                        ' Lets the label repaint and the form respond during a long walk.
                        System.Windows.Forms.Application.DoEvents()

                        intFamiljenr = 0
                        ' The code reads parent1, parent2 and intParentGeneration after this call.
                        ' Each parent number above zero becomes a new row, which the next pass
                        ' picks up through the generation filter.
                        GetParents(cnn, x("Personnr"), x("Generation"), parent1, parent2, intParentGeneration, intFamiljenr)

                        If (parent1 > 0) Then
                            row = funnen.NewRow
                            row.Item("Personnr") = parent1
                            row.Item("Generation") = intParentGeneration
                            funnen.Rows.Add(row)
                        End If

                        If (parent2 > 0) Then
                            row = funnen.NewRow
                            row.Item("Personnr") = parent2
                            row.Item("Generation") = intParentGeneration
                            funnen.Rows.Add(row)
                        End If

                    Next

                    generation = generation + 1
                Loop

                ' An ancestor reached along more than one line appears once per line, so only the
                ' first row for each Personnr is kept before inserting.
                newTable = RemoveDuplicateRows(funnen, "Personnr")
                For Each orginalRow As DataRow In newTable.Rows
                    ' OleDb binds the ? placeholders by position, so the parameter name is
                    ' ignored. Clearing first means each insert carries exactly one value.
                    cmd.CommandText = "INSERT INTO Lineage (IndividualID) VALUES(?)"
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@IndividualID", CLng(orginalRow("Personnr")))
                    cmd.ExecuteNonQuery()
                Next

                cmd.Dispose()
                funnen.Dispose()
                cnn.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation, "Anlinje")
        End Try
        ' Placed after the Try block so the connection is disposed on both the normal path and the
        ' caught-exception path.
        cnn.Dispose()
    End Sub

    Private Function RemoveDuplicateRows(ByVal dTable As DataTable, ByVal colName As String) As DataTable
        ' Declaramos una tabla HashTable.
        Dim hTable As New Hashtable()
        ' Declaramos un ArrayList.
        Dim duplicateList As New ArrayList()


        ' Inicializamos la HashTable y añadimos todas las filas duplicadas

        ' en un ArrayList.
        For Each drow As DataRow In dTable.Rows
            ' Keys are the column values, here strings. The first row with each value is kept, and
            ' every later row with that value is recorded for removal.
            If hTable.Contains(drow(colName)) Then
                duplicateList.Add(drow)
            Else
                hTable.Add(drow(colName), [String].Empty)
            End If
        Next

        ' Comprobamos los duplicados de la lista - duplicateRows.
        For Each dRow As DataRow In duplicateList
            ' Borramos los registros de la tabla.
            dTable.Rows.Remove(dRow)
        Next

        ' Rows are removed only after the first loop has finished, because removing them while
        ' enumerating dTable.Rows would throw. The caller's table is changed in place and then
        ' returned.
        Return dTable
    End Function

End Class
