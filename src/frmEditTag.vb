Imports System.Data.OleDb

''' <summary>
''' Dialog that renames the tag selected in frmTags.lvwTags. The list item's Text is the description
''' and its Tag is the TagID.
''' </summary>
Public Class frmEditTag

    'Stänger fönstret
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub frmEditTag_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Rubriken
        Me.Text = "Redigera tagg"

        'Om exakt en tagg är markerad, hämta information om den
        If frmTags.lvwTags.SelectedItems.Count = 1 Then
            ' Tag keeps the original text so TextChanged can tell whether anything was edited. It
            ' is set before Text so TextChanged sees them equal and OK stays disabled.
            txtTag.Tag = frmTags.lvwTags.SelectedItems(0).Text
            txtTag.Text = frmTags.lvwTags.SelectedItems(0).Text
        End If

    End Sub

    Private Sub frmEditTag_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        If Me.WindowState <> FormWindowState.Minimized Then
            ' The size stays fixed at 300 x 134 whenever the window is not minimized, so the user
            ' cannot resize it.
            If Me.Height <> 134 Then
                Me.Height = 134
            End If
            If Me.Width <> 300 Then
                Me.Width = 300
            End If
        End If

    End Sub


    Private Sub txtTag_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTag.TextChanged
        ' OK is enabled only for a non-empty name that differs from the original.
        btnOK.Enabled = Len(txtTag.Text) > 0 AndAlso txtTag.Text <> txtTag.Tag
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' With no single selection nothing is saved and the dialog stays open.
        If frmTags.lvwTags.SelectedItems.Count = 1 Then
            EditTag(frmMain.strConn, txtTag.Text, frmTags.lvwTags.SelectedItems(0).Tag)
            ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
            Me.Close() : Me.Dispose()
        End If
    End Sub

    Private Sub EditTag(ByVal strConn As String, ByVal strTagDescription As String, ByVal strTagID As String)

        Dim cn As OleDbConnection
        Dim cmd As OleDbCommand

        If Not String.IsNullOrEmpty(strConn) Then

            cn = New OleDbConnection()
            cn.ConnectionString = strConn

            Try

                cn.Open()

                If cn.State = ConnectionState.Open Then

                    cmd = New OleDbCommand()
                    cmd.Connection = cn
                    ' OLE DB binds ? placeholders by position, so the parameters must be added in
                    ' this same order. Their names are ignored.
                    cmd.CommandText = "UPDATE Tags SET Description = ? WHERE TagID = ?"
                    cmd.Parameters.AddWithValue("@Description", strTagDescription)
                    cmd.Parameters.AddWithValue("@TagID", strTagID)
                    cmd.ExecuteNonQuery()

                    cmd.Dispose()
                    cn.Close()

                End If

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "EditTag")
            End Try

            ' This runs after both success and a caught error, so the connection is released
            ' either way.
            cn.Dispose()

        End If
    End Sub  'EditTag

End Class
