' Fills a ListView with parishes read over OleDb, each joined to its municipality and county
' through the leading digits of its code. The SQL is a fixed base plus optional filters, and each
' filter adds its placeholder value as it appends its clause, because OleDb binds ? by position.
' Errors are shown in a message box, and the list keeps any rows added before the failure.
#Region "Imports statements"
Imports System.Data.OleDb
Imports Genealogen.modGeneral
#End Region

Partial Public Class frmParishes
    Inherits System.Windows.Forms.Form

#Region "Methods"

    ''' <summary>
    ''' List parishes.
    ''' </summary>
    ''' <param name="strConn">Connection string (String).</param>
    ''' <param name="lvw">Reference to list view (ListView).</param>
    ''' <param name="intStatus">Status IDs to show (Integer).</param>
    ''' <param name="strCounty">County to filter. Show all filter is empty string (String).</param>
    ''' <param name="strSearch">Search in parish (String).</param>
    ''' <remarks></remarks>
    Private Sub ListParishes(ByVal strConn As String, ByRef lvw As ListView, ByVal intStatus As Integer, ByVal strCounty As String, ByVal strSearch As String)
        Dim cnPar As OleDb.OleDbConnection
        Dim cmdPar As OleDb.OleDbCommand
        Dim lviPar As ListViewItem
        Dim readerPar As OleDb.OleDbDataReader
        Dim strWhere As String

        ' An empty connection string returns before the list is cleared, so the rows already shown
        ' stay.
        If Len(strConn) = 0 Then Exit Sub

        'Töm listview
        lvw.Items.Clear()

        cnPar = New OleDb.OleDbConnection
        With cnPar
            .ConnectionString = strConn
            Try
                'Öppna anslutning
                .Open()

                If .State = ConnectionState.Open Then
                    'Skapa commandobjektet
                    cmdPar = New OleDb.OleDbCommand
                    cmdPar.Connection = cnPar

                    ' Each filter clause starts with AND, so it follows the join conditions of the
                    ' fixed WHERE. The joins use LEFT(f.Code, 4) for the municipality and
                    ' LEFT(f.Code, 2) for the county, so code 123401 maps to municipality 1234 and
                    ' county 12.
                    strWhere = ""
                    ' Status 0 hides codes ending in "00", which is the same test the Switch uses
                    ' for "Inte aktuell". Any other value shows every row.
                    If intStatus = 0 Then
                        strWhere = strWhere & "AND RIGHT(f.Code, 2) <> '00' "
                    End If
                    'Visa för vald region
                    If Len(strCounty) > 0 AndAlso strCounty <> "Alla län" Then
                        ' The County parameter must be added before Search, because the
                        ' placeholders are filled in the order they appear.
                        strWhere = strWhere & "AND l.County = ? "
                        cmdPar.Parameters.AddWithValue("@County", strCounty)
                    End If
                    If Not String.IsNullOrEmpty(strSearch) Then
                        strWhere = strWhere & " AND Parish LIKE ? "
                        ' The search text is wrapped in %, so "berg" matches any parish whose name
                        ' contains it.
                        cmdPar.Parameters.AddWithValue("@Search", "%" & strSearch & "%")
                    End If
                    'Ange SQL-sats
                    cmdPar.CommandText = "SELECT f.Parish, k.Municipality, l.County, Switch (RIGHT(f.Code, 2) = '00', 'Inte aktuell', True, 'Aktuell') AS Status FROM Parishes f, " & _
                        "Municipalities k, Counties l WHERE LEFT(f.Code, 4) = k.Code AND LEFT(f.Code, 2) = l.Code " & strWhere & _
                        "ORDER BY l.County, k.Municipality, f.Parish"
                    'Skapa reader
                    readerPar = cmdPar.ExecuteReader

                    'Om connection inte är stängd
                    If readerPar.IsClosed = False Then
                        'Kontrollera om det finns rader
                        If readerPar.HasRows Then

                            'Fyll lvw med data
                            Do While readerPar.Read()
                                'Nytt listviewobjekt
                                lviPar = New ListViewItem
                                ' A null parish name gives an empty row text.
                                If Not IsDBNull(readerPar.Item(0)) Then
                                    lviPar.Text = readerPar.Item(0).ToString
                                Else
                                    lviPar.Text = ""
                                End If
                                ' Null municipality or county values are skipped rather than
                                ' padded, which moves any later value one column to the left.
                                If Not IsDBNull(readerPar.Item(1)) Then
                                    lviPar.SubItems.Add(readerPar.Item(1).ToString)
                                End If
                                If Not IsDBNull(readerPar.Item(2)) Then
                                    lviPar.SubItems.Add(readerPar.Item(2).ToString)
                                End If
                                ' The colour follows the computed Status, so rows whose code ends
                                ' in "00" are shown in gray.
                                If readerPar.Item("Status").ToString = "Inte aktuell" Then
                                    lviPar.ForeColor = Color.Gray
                                Else
                                    lviPar.ForeColor = Color.Black
                                End If
                                lvw.Items.Add(lviPar)
                            Loop
                        End If
                        'Stäng reader
                        readerPar.Close()
                    End If
                    'Släpp command
                    cmdPar.Dispose()
                    'Stäng anslutning
                    .Close()
                End If
            Catch ex As Exception
                ' The method name is the message box title. cnPar is still disposed after the With
                ' block.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ListParishes")
            End Try
        End With
        'Släpp connection
        cnPar.Dispose()

    End Sub

#End Region

End Class
