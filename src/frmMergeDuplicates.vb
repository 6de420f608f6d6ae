' A form for merging two records of the Individuals table. The person to keep (frmMain.lngProband)
' is loaded into column 1 when the form opens. A duplicate goes into column 2 when GetInfo is
' called with intPerson 2, and that call also enables Merge. A radio pair for each field picks
' which column's value survives, and SwitchFields greys out the box that was not picked. On merge,
' MergePersons repoints families from the duplicate to the kept person, overwrites the kept row
' with the chosen values and then deletes the duplicate, each step opening its own OleDb
' connection.
Imports System.Data
Imports System.Data.OleDb

Public Class frmMergeDuplicates

    ''' <summary>
    ''' ID of the record to merge away. Nothing in this class assigns it, so it stays 0 until set
    ''' from outside, and btnMerge writes nothing while it is 0.
    ''' </summary>
    Public lngDuplicate As Long

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Me.Close()

        Me.Dispose()

    End Sub

    Private Sub btnMerge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMerge.Click

        ' Nothing is written unless both the kept record and a duplicate other than it are set
        ' (merging a person into itself would delete it); the window closes either way.
        If frmMain.lngProband > 0 AndAlso lngDuplicate > 0 AndAlso lngDuplicate <> frmMain.lngProband Then

            ' Column 1 holds the kept person and column 2 the duplicate, and each radio pair picks
            ' the column. For example, with rbFirstName2 checked the first name comes from
            ' txtFirstName2. IIf returns Object, which is converted to String here.
            Dim strFirstname As String = IIf(rbFirstName1.Checked, txtFirstName1.Text, txtFirstName2.Text)
            Dim strLastname As String = IIf(rbLastName1.Checked, txtLastName1.Text, txtLastName2.Text)
            Dim strBirthDate As String = IIf(rbBirthDate1.Checked, txtBirthDate1.Text, txtBirthDate2.Text)
            Dim strBirthPlace As String = IIf(rbBirthPlace1.Checked, txtBirthPlace1.Text, txtBirthPlace2.Text)
            Dim strDeathDate As String = IIf(rbDeathDate1.Checked, txtDeathDate1.Text, txtDeathDate2.Text)
            Dim strDeathPlace As String = IIf(rbDeathPlace1.Checked, txtDeathPlace1.Text, txtDeathPlace2.Text)

            ' The kept ID goes first and the duplicate second. MergePersons keeps lngPerson1 and
            ' passes lngPerson2 to DeletePerson, so swapping the two would delete the record meant
            ' to be kept.
            MergePersons(frmMain.strConn, frmMain.lngProband, lngDuplicate, strFirstname, strLastname, strBirthDate,
                         strBirthPlace, strDeathDate, strDeathPlace)

        End If

        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Me.Close()

        Me.Dispose()

    End Sub

    Private Sub btnPerson2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPerson2.Click

        ' A new instance: the default one may already be open beside the main window (Find).
        Using frm As New frmSearch
            ' ShowDialog blocks until the search window closes, and Using disposes that instance
            ' afterwards.
            frm.ShowDialog(Me)
        End Using

    End Sub

    Private Sub frmMergeDuplicates_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' This also runs when the window is closed from its frame, so disposal does not depend on
        ' the two buttons.
        Me.Dispose()

    End Sub

    Private Sub frmMergeDuplicates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = "Slå samman dubbletter"

        ' GetInfo with 1 sets Enabled to False again after its query, so this line decides the
        ' state only when the connection string is empty and GetInfo does nothing.
        btnMerge.Enabled = False

        Dim strConn As String = GetConnectionString(True)

        ' Fills column 1, including the parent boxes and their Tag IDs, from the kept person's
        ' row.
        GetInfo(strConn, frmMain.lngProband, 1)

        ' Setting Checked raises each CheckedChanged handler, so SwitchFields makes every column-1
        ' box white and enabled and every column-2 box grey and disabled.
        rbFirstName1.Checked = True
        rbLastName1.Checked = True
        rbBirthDate1.Checked = True
        rbBirthPlace1.Checked = True
        rbDeathDate1.Checked = True
        rbDeathPlace1.Checked = True

        ' Parents have no radio pair and MergePersons takes no parent values, so column 1 is
        ' styled as the kept side and column 2 is shown read-only.
        txtFather1.BackColor = Color.White
        txtMother1.BackColor = Color.White
        txtFather2.BackColor = Color.LightGray
        txtMother2.BackColor = Color.LightGray
        txtFather2.Enabled = False
        txtMother2.Enabled = False

    End Sub

    Private Sub frmMergeDuplicates_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize

        ' Enforces a minimum size of 800 by 600 by setting it back after each resize. The check is
        ' skipped while minimized, since a minimized window reports a smaller size.
        If Not WindowState = FormWindowState.Minimized Then
            If Width < 800 Then
                Width = 800
            End If
            If Height < 600 Then
                Height = 600
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each radio button has its own handler, which passes itself, its own column's box to
    ''' highlight and the other column's box. The handlers for column 2 mirror these arguments.
    ''' </summary>
    Private Sub rbBirthDate1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbBirthDate1.CheckedChanged

        SwitchFields(rbBirthDate1, txtBirthDate1, txtBirthDate2)

    End Sub

    Private Sub rbBirthDate2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbBirthDate2.CheckedChanged

        SwitchFields(rbBirthDate2, txtBirthDate2, txtBirthDate1)

    End Sub

    Private Sub rbBirthPlace1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbBirthPlace1.CheckedChanged

        SwitchFields(rbBirthPlace1, txtBirthPlace1, txtBirthPlace2)

    End Sub

    Private Sub rbBirthPlace2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbBirthPlace2.CheckedChanged

        SwitchFields(rbBirthPlace2, txtBirthPlace2, txtBirthPlace1)

    End Sub

    Private Sub rbDeathDate1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDeathDate1.CheckedChanged

        SwitchFields(rbDeathDate1, txtDeathDate1, txtDeathDate2)

    End Sub

    Private Sub rbDeathDate2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDeathDate2.CheckedChanged

        SwitchFields(rbDeathDate2, txtDeathDate2, txtDeathDate1)

    End Sub

    Private Sub rbDeathPlace1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDeathPlace1.CheckedChanged

        SwitchFields(rbDeathPlace1, txtDeathPlace1, txtDeathPlace2)

    End Sub

    Private Sub rbDeathPlace2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDeathPlace2.CheckedChanged

        SwitchFields(rbDeathPlace2, txtDeathPlace2, txtDeathPlace1)

    End Sub

    Private Sub rbFirstName1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFirstName1.CheckedChanged

        SwitchFields(rbFirstName1, txtFirstName1, txtFirstName2)

    End Sub

    Private Sub rbFirstName2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFirstName2.CheckedChanged

        SwitchFields(rbFirstName2, txtFirstName2, txtFirstName1)

    End Sub

    Private Sub rbLastName1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLastName1.CheckedChanged

        SwitchFields(rbLastName1, txtLastName1, txtLastName2)

    End Sub

    Private Sub rbLastName2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLastName2.CheckedChanged

        SwitchFields(rbLastName2, txtLastName2, txtLastName1)

    End Sub

    ''' <summary>
    ''' Loads one Individuals row into column intPerson, which is 1 or 2. Any other value fills no
    ''' box, but the parent lookup still runs and Merge is disabled. A null column leaves that box's
    ''' previous text unchanged, so reloading a column can keep text from the person shown before.
    ''' </summary>
    Public Sub GetInfo(ByVal strConn As String, ByVal lngPerson As Long, ByVal intPerson As Integer)

        If Not String.IsNullOrEmpty(strConn) Then

            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn

            Try

                conn.Open()

                If conn.State = ConnectionState.Open Then

                    Dim command As New OleDbCommand
                    command.Connection = conn
                    ' lngPerson is a Long, so its ToString yields only digits and a possible minus
                    ' sign.
                    command.CommandText = "SELECT * FROM Individuals WHERE IndividualID = " & lngPerson.ToString
                    Dim reader As OleDbDataReader = command.ExecuteReader

                    If Not reader.IsClosed Then
                        If reader.HasRows Then
                            ' Only the first matching row is read.
                            reader.Read()

                            If Not IsDBNull(reader("FirstName")) Then
                                Select Case intPerson
                                    Case 1 : txtFirstName1.Text = reader("FirstName").ToString
                                    Case 2 : txtFirstName2.Text = reader("FirstName").ToString
                                End Select
                            End If

                            If Not IsDBNull(reader("LastName")) Then
                                Select Case intPerson
                                    Case 1 : txtLastName1.Text = reader("LastName").ToString
                                    Case 2 : txtLastName2.Text = reader("LastName").ToString
                                End Select
                            End If

                            If Not IsDBNull(reader("BirthDate")) Then
                                Select Case intPerson
                                    Case 1 : txtBirthDate1.Text = reader("BirthDate").ToString
                                    Case 2 : txtBirthDate2.Text = reader("BirthDate").ToString
                                End Select
                            End If

                            If Not IsDBNull(reader("BirthPlace")) Then
                                Select Case intPerson
                                    Case 1 : txtBirthPlace1.Text = reader("BirthPlace").ToString
                                    Case 2 : txtBirthPlace2.Text = reader("BirthPlace").ToString
                                End Select
                            End If

                            If Not IsDBNull(reader("DeathDate")) Then
                                Select Case intPerson
                                    Case 1 : txtDeathDate1.Text = reader("DeathDate").ToString
                                    Case 2 : txtDeathDate2.Text = reader("DeathDate").ToString
                                End Select
                            End If

                            If Not IsDBNull(reader("DeathPlace")) Then
                                Select Case intPerson
                                    Case 1 : txtDeathPlace1.Text = reader("DeathPlace").ToString
                                    Case 2 : txtDeathPlace2.Text = reader("DeathPlace").ToString
                                End Select
                            End If

                        End If
                        reader.Close()
                    End If
                    ' The reader is closed and the command disposed before GetParents runs its own
                    ' command on the same open connection.
                    command.Dispose()

                    ' Both start at 0 and stay 0 when no parent of that gender is found, so the
                    ' Tag then holds 0.
                    Dim lngFather, lngMother As Long

                    Select Case intPerson

                        ' A property passed ByRef is copied in and written back after the call.
                        ' The box therefore shows whatever GetParents left, which is its old text
                        ' when no parent of that gender was found.
                        Case 1 : GetParents(conn, lngPerson, lngFather, lngMother, txtFather1.Text, txtMother1.Text)
                            txtFather1.Tag = lngFather
                            txtMother1.Tag = lngMother

                        Case 2 : GetParents(conn, lngPerson, lngFather, lngMother, txtFather2.Text, txtMother2.Text)
                            txtFather2.Tag = lngFather
                            txtMother2.Tag = lngMother

                    End Select

                    conn.Close()

                End If

            Catch ex As Exception
                ' Any failure, including failing to open, only shows a message. The button update
                ' below still runs.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetInfo")
            End Try
            conn.Dispose()

            ' Only loading a duplicate enables Merge, and reloading column 1 disables it again.
            btnMerge.Enabled = (intPerson = 2)

        End If

    End Sub

    ''' <summary>
    ''' Does nothing unless conn is already open. It finds the person's FamilyID in Children, then
    ''' the Families rows of that family, then those individuals. Gender "M" fills the father
    ''' outputs and "F" the mother outputs; any other or null gender is skipped. If two rows share a
    ''' gender, the last row read wins.
    ''' </summary>
    Private Sub GetParents(ByVal conn As OleDbConnection, ByVal lngPerson As Long, ByRef lngFather As Long, ByRef lngMother As Long,
                           ByRef strFatherText As String, ByRef strMotherText As String)

        If conn.State = ConnectionState.Open Then

            Dim command As New OleDbCommand
            command.Connection = conn
            ' reader(4) and reader(5) below are BirthDate and DeathDate by their position in this
            ' column list, so reordering it changes what is shown.
            command.CommandText = "SELECT IndividualID, Gender, FirstName, LastName, BirthDate, DeathDate FROM Individuals WHERE IndividualID IN " &
                                  "(SELECT IndividualID FROM Families WHERE FamilyID = " &
                                    "(SELECT FamilyID FROM Children WHERE IndividualID = " & lngPerson.ToString & "))"
            Dim reader As OleDbDataReader = command.ExecuteReader

            If Not reader.IsClosed Then
                If reader.HasRows Then
                    While reader.Read()
                        If Not IsDBNull(reader("Gender")) Then
                            Select Case reader("Gender").ToString
                                Case "M"
                                    lngFather = reader("IndividualID")
                                    ' Builds "First Last (birth-death)". For example, Erik, Lund,
                                    ' 1820 and a null death date give "Erik Lund (1820-)". The
                                    ' trim removes the leading space left when FirstName is null.
                                    strFatherText = ""
                                    If Not IsDBNull(reader("FirstName")) Then
                                        strFatherText = reader("FirstName").ToString
                                    End If
                                    If Not IsDBNull(reader("LastName")) Then
                                        strFatherText = strFatherText & " " & reader("LastName").ToString
                                    End If
                                    strFatherText = strFatherText.Trim
                                    ' The bracket appears when either date is present; with both
                                    ' dates null the text is only the name.
                                    If Not IsDBNull(reader(4)) Or Not IsDBNull(reader(5)) Then
                                        strFatherText = strFatherText & " ("
                                        If Not IsDBNull(reader(4)) Then
                                            strFatherText = strFatherText & reader(4).ToString
                                        End If
                                        strFatherText = strFatherText & "-"
                                        If Not IsDBNull(reader(5)) Then
                                            strFatherText = strFatherText & reader(5).ToString
                                        End If
                                        strFatherText = strFatherText & ")"
                                    End If
                                    ' Trims again so that a person with no names but a date shows
                                    ' as "(1820-1890)" without a leading space.
                                    strFatherText = strFatherText.Trim
                                ' Same construction as the father branch, written to the mother
                                ' outputs.
                                Case "F"
                                    lngMother = reader("IndividualID")
                                    strMotherText = ""
                                    If Not IsDBNull(reader("FirstName")) Then
                                        strMotherText = reader("FirstName").ToString
                                    End If
                                    If Not IsDBNull(reader("LastName")) Then
                                        strMotherText = strMotherText & " " & reader("LastName").ToString
                                    End If
                                    strMotherText = strMotherText.Trim
                                    If Not IsDBNull(reader(4)) Or Not IsDBNull(reader(5)) Then
                                        strMotherText = strMotherText & " ("
                                        If Not IsDBNull(reader(4)) Then
                                            strMotherText = strMotherText & reader(4).ToString
                                        End If
                                        strMotherText = strMotherText & "-"
                                        If Not IsDBNull(reader(5)) Then
                                            strMotherText = strMotherText & reader(5).ToString
                                        End If
                                        strMotherText = strMotherText & ")"
                                    End If
                                    strMotherText = strMotherText.Trim
                            End Select
                        End If
                    End While
                End If
                reader.Close()
            End If
            command.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' lngPerson1 is kept and lngPerson2 removed. On one connection, the Families rows are
    ''' repointed first and then the kept row's six fields are overwritten. Last, DeletePerson is
    ''' called with the connection string rather than this connection.
    ''' </summary>
    Private Sub MergePersons(ByVal strConn As String, ByVal lngPerson1 As Long, ByVal lngPerson2 As Long,
                             ByVal strFirstName As String, ByVal strLastName As String, ByVal strBirthDate As String,
                             ByVal strBirthPlace As String, ByVal strDeathDate As String, ByVal strDeathPlace As String)

        If Not String.IsNullOrEmpty(strConn) Then

            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn

            Try

                conn.Open()

                If conn.State = ConnectionState.Open Then

                    Dim command As New OleDbCommand
                    command.Connection = conn
                    ' Every Families row that named the duplicate now names the kept person, and
                    ' rows already naming the kept person are unchanged.
                    command.CommandText = "UPDATE Families SET IndividualID = " & lngPerson1.ToString & " WHERE IndividualID = " & lngPerson2.ToString
                    command.ExecuteNonQuery()

                    ' Dates go through FormatDateSQL with True before storing, and the length of
                    ' that result decides between NULL and a value.
                    Dim strTempBirthDate As String = FormatDateSQL(strBirthDate, True)
                    Dim strTempDeathDate As String = FormatDateSQL(strDeathDate, True)

                    ' OleDb binds parameters by position, not by name, so the Add calls below must
                    ' stay in the same order as the placeholders in this statement. Each declared
                    ' size is the string's length, which is 0 for an empty choice.
                    command.CommandText = "UPDATE Individuals SET FirstName = @FirstName, LastName = @LastName, BirthDate = @BirthDate, BirthPlace = @BirthPlace," &
                                                                 " DeathDate = @DeathDate, DeathPlace = @DeathPlace WHERE IndividualID = " & lngPerson1.ToString
                    command.Parameters.Add("@FirstName", OleDbType.LongVarWChar, Len(strFirstName), "FirstName")
                    command.Parameters.Add("@LastName", OleDbType.LongVarWChar, Len(strLastName), "LastName")
                    command.Parameters.Add("@BirthDate", OleDbType.LongVarWChar, Len(strTempBirthDate), "BirthDate")
                    command.Parameters.Add("@BirthPlace", OleDbType.LongVarWChar, Len(strBirthPlace), "BirthPlace")
                    command.Parameters.Add("@DeathDate", OleDbType.LongVarWChar, Len(strTempDeathDate), "DeathDate")
                    command.Parameters.Add("@DeathPlace", OleDbType.LongVarWChar, Len(strDeathPlace), "DeathPlace")
                    ' Len of Nothing or of an empty string is 0, so an empty choice stores NULL.
                    ' The length check comes before Trim, so a value of only spaces is stored as
                    ' an empty string rather than NULL.
                    If Len(strFirstName) > 0 Then
                        command.Parameters("@FirstName").Value = strFirstName.Trim
                    Else
                        command.Parameters("@FirstName").Value = DBNull.Value
                    End If
                    If Len(strLastName) > 0 Then
                        command.Parameters("@LastName").Value = strLastName.Trim
                    Else
                        command.Parameters("@LastName").Value = DBNull.Value
                    End If
                    If Len(strTempBirthDate) > 0 Then
                        command.Parameters("@BirthDate").Value = strTempBirthDate.Trim
                    Else
                        command.Parameters("@BirthDate").Value = DBNull.Value
                    End If
                    If Len(strBirthPlace) > 0 Then
                        command.Parameters("@BirthPlace").Value = strBirthPlace.Trim
                    Else
                        command.Parameters("@BirthPlace").Value = DBNull.Value
                    End If
                    If Len(strTempDeathDate) > 0 Then
                        command.Parameters("@DeathDate").Value = strTempDeathDate.Trim
                    Else
                        command.Parameters("@DeathDate").Value = DBNull.Value
                    End If
                    If Len(strDeathPlace) > 0 Then
                        command.Parameters("@DeathPlace").Value = strDeathPlace.Trim
                    Else
                        command.Parameters("@DeathPlace").Value = DBNull.Value
                    End If
                    command.ExecuteNonQuery()
                    command.Dispose()

                    ' The duplicate goes only once the kept record has its values, so a failure
                    ' above leaves it in place.
                    DeletePerson(strConn, lngPerson2)

                    conn.Close()

                End If

            Catch ex As Exception
                ' An error at any step shows its message and skips the steps after it, including
                ' the deletion.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "MergePersons")
            End Try
            conn.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Enabled follows rb, so exactly one box of the pair is enabled after each call. Colours
    ''' change only in the call whose radio button is checked, and the call for the unchecked button
    ''' leaves them as they are.
    ''' </summary>
    Private Sub SwitchFields(ByVal rb As RadioButton, ByVal txtHighlighted As TextBox, ByVal txtDisabled As TextBox)

        If rb.Checked Then
            txtHighlighted.BackColor = Color.White
            txtDisabled.BackColor = Color.LightGray
        End If

        txtHighlighted.Enabled = rb.Checked
        txtDisabled.Enabled = Not txtHighlighted.Enabled

    End Sub

End Class
