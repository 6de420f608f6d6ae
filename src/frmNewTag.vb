' Dialog that adds one new description to the Tags table. OK stays disabled until the text box
' holds at least one character. On OK, TagExist first looks for an exact match, and only when none
' is found does AddTag insert the text and the dialog close. Otherwise a message is shown and the
' dialog stays open. Both helpers open and dispose their own connection built from
' frmMain.strConn.
Imports System.Data.OleDb

Public Class frmNewTag

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' TagExist starts at True, so an empty connection string or a failed lookup blocks the
        ' insert. After a failed lookup, its error box is followed by the "finns redan" message.
        If Not TagExist(frmMain.strConn, txtTag.Text) Then

            AddTag(frmMain.strConn, txtTag.Text)
            ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
            Me.Close()
            Me.Dispose()

        Else

            MsgBox(txtTag.Text & " finns redan.", MsgBoxStyle.Information, "Ny tagg")

        End If

    End Sub

    Private Sub frmNewTag_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = "Ny tagg"

        ' This starts the dialog with OK disabled. Only TextChanged enables it.
        btnOK.Enabled = False

    End Sub

    Private Sub frmNewTag_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        If Me.WindowState <> FormWindowState.Minimized Then

            ' The size is pinned to 300 by 134 unless the form is minimized. Setting Height or
            ' Width raises Resize again, and these inequality checks end that repeat once the
            ' values match.
            If Me.Height <> 134 Then
                Me.Height = 134
            End If

            If Me.Width <> 300 Then
                Me.Width = 300
            End If

        End If

    End Sub

    Private Sub txtTag_TextChanged(sender As Object, e As EventArgs) Handles txtTag.TextChanged

        ' Whitespace-only text counts as non-empty and enables OK.
        btnOK.Enabled = Len(txtTag.Text) > 0

    End Sub

#Region "Add tag"

    ''' <summary>
    ''' Lägg till en tagg i taggtabellen
    ''' </summary>
    ''' <param name="strConn">Anslutningssträng</param>
    ''' <param name="strTagDescription">Taggens beskrivning</param>
    Private Sub AddTag(strConn As String, strTagDescription As String)

        If Not String.IsNullOrEmpty(strConn) Then

            Dim conn As OleDbConnection = New OleDbConnection

            conn.ConnectionString = strConn

            Try

                conn.Open()

                If conn.State = ConnectionState.Open Then

                    Dim cmd As OleDbCommand = New OleDbCommand
                    cmd.Connection = conn
                    ' The description is passed as a positional "?" parameter rather than built
                    ' into the SQL text.
                    cmd.CommandText = "INSERT INTO Tags(Description) VALUES(?)"
                    cmd.Parameters.AddWithValue("@Description", strTagDescription)

                    cmd.ExecuteNonQuery()

                    cmd.Dispose()

                    conn.Close()

                End If

            Catch ex As Exception

                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddTag")

            End Try

            conn.Dispose()

        End If

    End Sub

#End Region

#Region "Check existing tag"

    ''' <summary>
    ''' Kontrollera att taggen inte redan finns
    ''' </summary>
    ''' <param name="strConn">Anslutningssträng</param>
    Private Function TagExist(strConn As String, strTagDescription As String) As Boolean

        ' True is the default, so every path that cannot complete the lookup reports that the tag
        ' exists.
        TagExist = True

        If Not String.IsNullOrEmpty(strConn) Then

            Dim conn As OleDbConnection = New OleDbConnection

            conn.ConnectionString = strConn

            Try

                conn.Open()

                If conn.State = ConnectionState.Open Then

                    Dim cmd As OleDbCommand = New OleDbCommand
                    cmd.Connection = conn
                    cmd.CommandText = "SELECT TagID FROM Tags WHERE Description = ?"
                    cmd.Parameters.AddWithValue("@Description", strTagDescription)

                    Dim dtrRead As OleDbDataReader = cmd.ExecuteReader

                    If Not dtrRead.IsClosed Then

                        ' Any row whose Description equals the text makes the tag count as
                        ' existing.
                        TagExist = dtrRead.HasRows()

                        dtrRead.Close()

                    End If

                    cmd.Dispose()

                    conn.Close()

                End If

            Catch ex As Exception

                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "TagExist")

            End Try

            conn.Dispose()

        End If

    End Function

#End Region


End Class
