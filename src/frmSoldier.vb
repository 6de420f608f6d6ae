''' <summary>
''' Edits one person's military service records, held as rows of the Soldiers table for
''' frmMain.lngProband and ordered by a 1-based SortOrder. On load the rows are read into an array
''' whose index is SortOrder minus one, and the first record is shown. Previous and Next step
''' through the array, and each text box's Tag keeps the shown value so that Save turns on only
''' after an edit. New appends an empty slot and marks a pending insert; Save inserts or updates the
''' shown row and closes the form; Delete removes the shown row, renumbers the later rows and
''' reloads. The add, update, delete and load routines each open their own OleDb connection from
''' frmMain.strConn and show any exception in a message box.
''' </summary>
Public Class frmSoldier

    ''' <summary>
    ''' Records of the current person in SortOrder order. Element i matches the row with SortOrder i
    ''' + 1, and the array is Nothing when the person has no rows.
    ''' </summary>
    Private arrSoldat() As SOLDATINFO
    ''' <summary>
    ''' True while a New record is pending. Save then inserts instead of updating, and a second New
    ''' is ignored.
    ''' </summary>
    Private bolNewState As Boolean = False
    ''' <summary>
    ''' Index in arrSoldat of the record shown, or -1 when none is. UpdateSoldier and Delete turn it
    ''' into a SortOrder by adding 1.
    ''' </summary>
    Private intCurrentSoldier As Integer = -1

    ''' <summary>
    ''' One Soldiers row held in memory. A field stays Nothing when its column is null.
    ''' </summary>
    Structure SOLDATINFO
        Dim strRegemente As String
        Dim strKompani As String
        Dim strRote As String
        Dim strRoteNr As String
        Dim strTitel As String
        Dim strAntagning As String
        Dim strAvsked As String
    End Structure

    ''' <summary>
    ''' Steps forward one record and turns Next off on reaching the last index. For example, with
    ''' three records (UBound 2), moving from 1 to 2 disables Next.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        btnPrevious.Enabled = True
        intCurrentSoldier += 1
        btnNext.Enabled = Not (intCurrentSoldier = UBound(arrSoldat))
        SwitchInfo(intCurrentSoldier)

    End Sub

    ''' <summary>
    ''' Mirror of Next: stepping back to index 0 (LBound) disables Previous, and Next is re-enabled
    ''' because a later record now exists.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        btnNext.Enabled = True
        intCurrentSoldier -= 1
        btnPrevious.Enabled = Not (intCurrentSoldier = LBound(arrSoldat))
        SwitchInfo(intCurrentSoldier)

    End Sub

    ''' <summary>
    ''' Disposing on Closing frees the form when it is closed from its window frame as well as from
    ''' the toolbar.
    ''' </summary>
    Private Sub frmSoldier_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Builds the toolbar in code. Later code finds the items by the Name set here, so New, Save,
    ''' Delete and Exit must match the Select Case in tsSoldier_ItemClicked. Both navigation buttons
    ''' start off until GetSoldierInfo enables them.
    ''' </summary>
    Private Sub frmSoldier_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Soldat"
        btnPrevious.Enabled = False
        btnNext.Enabled = False
        With tsSoldier
            .ImageList = frmMain.ils32
            .ImageScalingSize = New System.Drawing.Size(32, 32)
            ' Items(0) to Items(3) refer to the items in the order they were added, so each Name
            ' and tooltip must follow its own Add.
            .Items.Add("", frmMain.ils32.Images("New"))
            .Items(0).Name = "New"
            .Items(0).ToolTipText = "Ny tjänstgöring"
            .Items.Add("", frmMain.ils32.Images("Save"))
            .Items(1).Name = "Save"
            ' Save stays off until CheckFields sees an edited field.
            .Items(1).Enabled = False
            .Items(1).ToolTipText = "Spara tjänstgöring"
            .Items.Add("", frmMain.ils32.Images("Delete"))
            .Items(2).Name = "Delete"
            .Items(2).ToolTipText = "Ta bort tjänstgöring"
            .Items.Add("", frmMain.ils32.Images("Exit"))
            .Items(3).Name = "Exit"
            .Items(3).ToolTipText = "Stäng"
        End With
        ' When the table has to be created it holds no rows, so arrSoldat stays Nothing and
        ' intCurrentSoldier stays -1, and the first Save inserts.
        If TableExists(frmMain.strConn, "Soldiers") Then
            GetSoldierInfo(frmMain.strConn, frmMain.lngProband)
        Else
            CreateTable(frmMain.strConn, "Soldiers")
        End If
    End Sub

    Private Sub frmSoldier_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Keeps a minimum size of 360 by 320 pixels, but not while the form is minimized.
        If Me.WindowState <> FormWindowState.Minimized Then
            If Me.Height < 320 Then
                Me.Height = 320
            End If
            If Me.Width < 360 Then
                Me.Width = 360
            End If
        End If

    End Sub

    Private Sub tsSoldier_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsSoldier.ItemClicked
        Select Case e.ClickedItem.Name
            Case "New"
                ' A second New while one is pending would add another empty slot, so it is
                ' ignored.
                If bolNewState Then Exit Select
                bolNewState = True
                ClearFields()
                ' The new record goes after the last one, whichever record is shown.
                If arrSoldat IsNot Nothing Then intCurrentSoldier = UBound(arrSoldat)
                ' With three loaded records (UBound 2) the index becomes 3 and the array grows to
                ' four elements, the new one left empty. With no records the index goes from -1 to
                ' 0 and the array gets its first element.
                intCurrentSoldier += 1
                ReDim Preserve arrSoldat(intCurrentSoldier)
                ' Previous is enabled only if earlier records exist; Next is off because the new
                ' slot is last.
                If UBound(arrSoldat) > 0 Then btnPrevious.Enabled = True
                btnNext.Enabled = False
            Case "Save"
                ' A pending new record, or a person with no loaded record, is inserted. Anything
                ' else updates the row at the current index + 1. When no row was saved the form
                ' stays open with the typed data.
                If bolNewState Or intCurrentSoldier = -1 Then
                    If AddSoldier(frmMain.strConn, frmMain.lngProband, txtRegemente.Text, txtKompani.Text, txtRote.Text, txtRoteNr.Text, txtTitel.Text, txtAntagning.Text, txtAvsked.Text) = 1 Then
                        bolNewState = False
                    Else
                        Exit Select
                    End If
                Else
                    If UpdateSoldier(frmMain.strConn, frmMain.lngProband, txtRegemente.Text, txtKompani.Text, txtRote.Text, txtRoteNr.Text, txtTitel.Text, txtAntagning.Text, txtAvsked.Text) <> 1 Then Exit Select
                End If
                ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
                Me.Close()
                Me.Dispose()
            Case "Delete"
                If MsgBox("Är du säker på att du vill ta bort denna tjänstgöring?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Radera tjänstgöring") = MsgBoxResult.Yes Then
                    ' The shown index plus 1 is the SortOrder to delete. DeleteSoldier reloads the
                    ' form itself when a row is removed.
                    DeleteSoldier(frmMain.strConn, frmMain.lngProband, intCurrentSoldier + 1)
                End If
            Case "Exit"
                ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
                Me.Close()
                Me.Dispose()
        End Select

    End Sub

    ''' <summary>
    ''' Every text box sends its changes to CheckFields, so the Save button tracks edits in any
    ''' field.
    ''' </summary>
    Private Sub txtAntagning_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAntagning.TextChanged
        CheckFields()

    End Sub

    Private Sub txtAvsked_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAvsked.TextChanged
        CheckFields()

    End Sub

    Private Sub txtKompani_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKompani.TextChanged
        CheckFields()

    End Sub

    Private Sub txtRegemente_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRegemente.TextChanged
        CheckFields()

    End Sub

    Private Sub txtRote_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRote.TextChanged
        CheckFields()

    End Sub

    Private Sub txtRoteNr_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRoteNr.TextChanged
        CheckFields()

    End Sub

    Private Sub txtTitel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTitel.TextChanged
        CheckFields()

    End Sub

    ''' <summary>
    ''' Inserts one row for the person at the next free SortOrder and returns the number of rows
    ''' affected, which the Save branch expects to be 1. The result stays 0 when the connection
    ''' string is empty or anything throws; in the second case the error is shown first.
    ''' </summary>
    Private Function AddSoldier(ByVal strConn As String, ByVal lngPersonnr As Long, ByVal strRegemente As String, ByVal strKompani As String, ByVal strRote As String, ByVal strRoteNr As String, ByVal strTitel As String, ByVal strAntagning As String, ByVal strAvsked As String) As Integer
        Dim intResult As Integer

        If Len(strConn) > 0 Then
            Dim conn As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim comm As New OleDb.OleDbCommand
                    comm.Connection = conn

                    ' Called on the connection that is already open, so no second connection is
                    ' needed.
                    Dim intNewOrdning As Integer = GetFreeSoldierOrdning(conn, lngPersonnr)
                    ' Empty text is stored as null rather than an empty string, and GetSoldierInfo
                    ' reads a null back as an empty field.
                    Dim strReg As Object = IIf(Len(strRegemente) > 0, strRegemente, DBNull.Value)
                    Dim strKomp As Object = IIf(Len(strKompani) > 0, strKompani, DBNull.Value)
                    Dim strR As Object = IIf(Len(strRote) > 0, strRote, DBNull.Value)
                    Dim strRN As Object = IIf(Len(strRoteNr) > 0, strRoteNr, DBNull.Value)
                    Dim strTit As Object = IIf(Len(strTitel) > 0, strTitel, DBNull.Value)
                    Dim strAnt As Object = IIf(Len(strAntagning) > 0, strAntagning, DBNull.Value)
                    Dim strAved As Object = IIf(Len(strAvsked) > 0, strAvsked, DBNull.Value)
                    ' The person and SortOrder are numbers written straight into the SQL. The
                    ' seven text values go in as ? placeholders, which OleDb fills by position, so
                    ' the Parameters.Add calls below must follow this column list.
                    comm.CommandText = "INSERT INTO Soldiers (IndividualID, SortOrder, Regiment, Company, Squad, SquadNumber, Title, Recruited, Discharged) VALUES(" & lngPersonnr & ", " & intNewOrdning & ", ?, ?, ?, ?, ?, ?, ?)"
                    comm.Parameters.Add("@Regiment", OleDb.OleDbType.VarWChar).Value = strReg
                    comm.Parameters.Add("@Company", OleDb.OleDbType.VarWChar).Value = strKomp
                    comm.Parameters.Add("@Squad", OleDb.OleDbType.VarWChar).Value = strR
                    comm.Parameters.Add("@SquadNumber", OleDb.OleDbType.VarWChar).Value = strRN
                    comm.Parameters.Add("@Title", OleDb.OleDbType.VarWChar).Value = strTit
                    comm.Parameters.Add("@Recruited", OleDb.OleDbType.VarWChar).Value = strAnt
                    comm.Parameters.Add("@Discharged", OleDb.OleDbType.VarWChar).Value = strAved
                    intResult = comm.ExecuteNonQuery
                    comm.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddSoldier")
            End Try
            conn.Dispose()
        End If

        Return intResult

    End Function

    Private Sub CheckFields()
        ' Each Tag holds the value last loaded or cleared, so Save is on exactly when at least one
        ' field differs from it. If every Text equals its Tag, Save is off; changing one character
        ' in any field turns it on.
        tsSoldier.Items("Save").Enabled = (txtRegemente.Text <> txtRegemente.Tag Or txtKompani.Text <> txtKompani.Tag Or txtRote.Text <> txtRote.Tag Or txtRoteNr.Text <> txtRoteNr.Tag Or txtTitel.Text <> txtTitel.Tag Or txtAntagning.Text <> txtAntagning.Tag Or txtAvsked.Text <> txtAvsked.Tag)

    End Sub

    ''' <summary>
    ''' Empties every field and its Tag together, so a blank form counts as unchanged. The
    ''' TextChanged events raised while clearing Text may briefly enable Save, which is why Save is
    ''' disabled at the end.
    ''' </summary>
    Private Sub ClearFields()
        txtRegemente.Text = ""
        txtRegemente.Tag = ""
        txtKompani.Text = ""
        txtKompani.Tag = ""
        txtRote.Text = ""
        txtRote.Tag = ""
        txtRoteNr.Text = ""
        txtRoteNr.Tag = ""
        txtTitel.Text = ""
        txtTitel.Tag = ""
        txtAntagning.Text = ""
        txtAntagning.Tag = ""
        txtAvsked.Text = ""
        txtAvsked.Tag = ""
        tsSoldier.Items("Save").Enabled = False

    End Sub

    ''' <summary>
    ''' Deletes the person's row with the given SortOrder and returns the number of rows affected.
    ''' The result is 0 on an empty connection string or an error.
    ''' </summary>
    Private Function DeleteSoldier(ByVal strConn As String, ByVal lngPersonnr As Long, ByVal intOrdning As Integer) As Integer
        Dim intResult As Integer

        If Len(strConn) > 0 Then
            Dim conn As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then

                    Dim comm As New OleDb.OleDbCommand
                    comm.Connection = conn

                    comm.CommandText = "DELETE FROM Soldiers WHERE IndividualID = " & lngPersonnr & " AND SortOrder = " & intOrdning
                    intResult = comm.ExecuteNonQuery
                    If intResult = 1 Then
                        ' Closes the gap left by the deleted row, so SortOrders stay 1, 2, 3 and
                        ' keep matching array index plus 1. For example, deleting 2 from rows 1 to
                        ' 4 turns 3 and 4 into 2 and 3.
                        comm.CommandText = "UPDATE Soldiers SET SortOrder = SortOrder - 1 WHERE IndividualID = " & lngPersonnr & " AND SortOrder > " & intOrdning
                        comm.ExecuteNonQuery()

                        ' Reloads so the array and buttons match the renumbered rows.
                        ' GetSoldierInfo resets the index and shows the first record if any
                        ' remain.
                        ClearFields()
                        GetSoldierInfo(strConn, lngPersonnr)
                    End If

                    comm.Dispose()
                    conn.Close()

                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "DeleteSoldier")
            End Try
            conn.Dispose()
        End If

        Return intResult

    End Function

    ''' <summary>
    ''' Returns the SortOrder for the person's next new row, using the caller's open connection. The
    ''' result is 1 when the person has no rows and the highest SortOrder plus 1 otherwise.
    ''' </summary>
    Private Function GetFreeSoldierOrdning(ByVal conn As System.Data.OleDb.OleDbConnection, ByVal lngPersonnr As Long) As Integer
        Dim intOrd As Integer = 1
        Dim intLast As Integer = 0

        Try
            If conn.State = ConnectionState.Open Then
                Dim comm As New OleDb.OleDbCommand
                comm.Connection = conn

                comm.CommandText = "SELECT SortOrder FROM Soldiers WHERE IndividualID = " & lngPersonnr & " ORDER BY SortOrder"

                Dim oleDBR As OleDb.OleDbDataReader
                oleDBR = comm.ExecuteReader
                If Not oleDBR.IsClosed Then
                    If oleDBR.HasRows Then
                        ' Rows arrive in ascending SortOrder, so after the loop intLast holds the
                        ' last non-null value plus one; rows 1, 2, 3 give 4. If every SortOrder is
                        ' null, intLast stays 0 and 0 is returned.
                        Do While oleDBR.Read
                            If Not IsDBNull(oleDBR(0)) Then
                                intLast = oleDBR(0) + 1
                            End If
                        Loop
                        intOrd = intLast

                    End If
                    oleDBR.Close()
                End If
                comm.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetFreeSoldierOrdning")
        End Try

        Return intOrd

    End Function

    ''' <summary>
    ''' Loads all of the person's rows into arrSoldat, shows the first record and sets the
    ''' navigation buttons. It also switches the Soldier icon on frmMain's input toolbar between two
    ''' images to show whether the person has records.
    ''' </summary>
    Private Sub GetSoldierInfo(ByVal strConn As String, ByVal lngPersonnr As Long)
        If Len(strConn) > 0 Then
            Dim conn As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim comm As New OleDb.OleDbCommand
                    comm.Connection = conn
                    comm.CommandText = "SELECT * FROM Soldiers WHERE IndividualID = " & lngPersonnr & " ORDER BY SortOrder"

                    Dim oleDBR As OleDb.OleDbDataReader
                    oleDBR = comm.ExecuteReader
                    If Not oleDBR.IsClosed Then
                        ' A reload starts afresh: no values or pending new record are kept from
                        ' before, and with no rows no record is shown and the next Save inserts.
                        Erase arrSoldat
                        intCurrentSoldier = -1
                        bolNewState = False
                        If oleDBR.HasRows Then
                            ' The "SoldierLight" image marks the person as having service records
                            ' in the main form.
                            frmMain.tsInput.Items("Soldier").Image = frmMain.ils16.Images("SoldierLight")
                            Dim intOrd As Integer = 0
                            Do While oleDBR.Read
                                ' The array grows by one element per row read, so its size equals
                                ' the row count after the loop.
                                ReDim Preserve arrSoldat(intOrd)
                                If Not IsDBNull(oleDBR("Regiment")) Then
                                    arrSoldat(intOrd).strRegemente = oleDBR("Regiment")
                                End If
                                If Not IsDBNull(oleDBR("Company")) Then
                                    arrSoldat(intOrd).strKompani = oleDBR("Company")
                                End If
                                If Not IsDBNull(oleDBR("Squad")) Then
                                    arrSoldat(intOrd).strRote = oleDBR("Squad")
                                End If
                                If Not IsDBNull(oleDBR("SquadNumber")) Then
                                    arrSoldat(intOrd).strRoteNr = oleDBR("SquadNumber")
                                End If
                                If Not IsDBNull(oleDBR("Title")) Then
                                    arrSoldat(intOrd).strTitel = oleDBR("Title")
                                End If
                                If Not IsDBNull(oleDBR("Recruited")) Then
                                    arrSoldat(intOrd).strAntagning = oleDBR("Recruited")
                                End If
                                If Not IsDBNull(oleDBR("Discharged")) Then
                                    arrSoldat(intOrd).strAvsked = oleDBR("Discharged")
                                End If

                                ' Only the first row is shown, as soon as it is read; later rows
                                ' are only stored.
                                If intOrd = 0 Then
                                    SwitchInfo(intOrd)
                                    intCurrentSoldier = 0
                                End If
                                intOrd += 1
                            Loop
                            ' The first record is shown, so stepping back is off and stepping forward is
                            ' enabled only when there is more than one record (also after a delete).
                            btnPrevious.Enabled = False
                            btnNext.Enabled = (UBound(arrSoldat) > 0)
                        Else
                            ' With no rows the plain icon returns and Next is turned off, since
                            ' there is nothing to step to.
                            frmMain.tsInput.Items("Soldier").Image = frmMain.ils16.Images("Soldier")
                            btnNext.Enabled = False
                        End If
                        oleDBR.Close()
                    End If
                    comm.Dispose()
                End If
                conn.Dispose()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetSoldierInfo")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Copies record intIndex into the text boxes and stores each shown text in its Tag as the
    ''' unchanged baseline; intIndex must lie within arrSoldat. CheckFields runs last because the
    ''' TextChanged events raised while filling the boxes compared each Text against the previous
    ''' Tag.
    ''' </summary>
    Private Sub SwitchInfo(ByVal intIndex As Integer)
        txtRegemente.Text = arrSoldat(intIndex).strRegemente
        txtRegemente.Tag = txtRegemente.Text
        txtKompani.Text = arrSoldat(intIndex).strKompani
        txtKompani.Tag = txtKompani.Text
        txtRote.Text = arrSoldat(intIndex).strRote
        txtRote.Tag = txtRote.Text
        txtRoteNr.Text = arrSoldat(intIndex).strRoteNr
        txtRoteNr.Tag = txtRoteNr.Text
        txtTitel.Text = arrSoldat(intIndex).strTitel
        txtTitel.Tag = txtTitel.Text
        txtAntagning.Text = arrSoldat(intIndex).strAntagning
        txtAntagning.Tag = txtAntagning.Text
        txtAvsked.Text = arrSoldat(intIndex).strAvsked
        txtAvsked.Tag = txtAvsked.Text
        CheckFields()

    End Sub

    ''' <summary>
    ''' Overwrites the row whose SortOrder is intCurrentSoldier + 1 with the seven values, writing
    ''' null for empty ones, and returns the number of rows affected. A result of 0 means no row
    ''' matched or the call failed.
    ''' </summary>
    Private Function UpdateSoldier(ByVal strConn As String, ByVal lngPersonnr As Long, ByVal strRegemente As String, ByVal strKompani As String, ByVal strRote As String, ByVal strRoteNr As String, ByVal strTitel As String, ByVal strAntagning As String, ByVal strAvsked As String) As Integer
        Dim intResult As Integer

        If Len(strConn) > 0 Then
            Dim conn As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim comm As New OleDb.OleDbCommand
                    comm.Connection = conn

                    Dim intOrdning As Integer = intCurrentSoldier + 1
                    Dim strReg As Object = IIf(Len(strRegemente) > 0, strRegemente, DBNull.Value)
                    Dim strKomp As Object = IIf(Len(strKompani) > 0, strKompani, DBNull.Value)
                    Dim strR As Object = IIf(Len(strRote) > 0, strRote, DBNull.Value)
                    Dim strRN As Object = IIf(Len(strRoteNr) > 0, strRoteNr, DBNull.Value)
                    Dim strTit As Object = IIf(Len(strTitel) > 0, strTitel, DBNull.Value)
                    Dim strAnt As Object = IIf(Len(strAntagning) > 0, strAntagning, DBNull.Value)
                    Dim strAved As Object = IIf(Len(strAvsked) > 0, strAvsked, DBNull.Value)
                    ' As in AddSoldier, OleDb fills the placeholders by position, so the
                    ' Parameters.Add order must follow the SET list.
                    comm.CommandText = "UPDATE Soldiers SET Regiment = ?, Company = ?, Squad = ?, SquadNumber = ?, Title = ?, Recruited = ?, Discharged = ?" & _
                        " WHERE IndividualID = " & lngPersonnr & " AND SortOrder = " & intOrdning
                    comm.Parameters.Add("@Regiment", OleDb.OleDbType.VarWChar).Value = strReg
                    comm.Parameters.Add("@Company", OleDb.OleDbType.VarWChar).Value = strKomp
                    comm.Parameters.Add("@Squad", OleDb.OleDbType.VarWChar).Value = strR
                    comm.Parameters.Add("@SquadNumber", OleDb.OleDbType.VarWChar).Value = strRN
                    comm.Parameters.Add("@Title", OleDb.OleDbType.VarWChar).Value = strTit
                    comm.Parameters.Add("@Recruited", OleDb.OleDbType.VarWChar).Value = strAnt
                    comm.Parameters.Add("@Discharged", OleDb.OleDbType.VarWChar).Value = strAved
                    intResult = comm.ExecuteNonQuery
                    comm.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddSoldier")
            End Try
            conn.Dispose()
        End If

        Return intResult

    End Function

End Class
