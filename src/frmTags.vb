Imports System.Data.OleDb
Public Class frmTags
    ''' <summary>
    ''' Sets up the two-column detail list and the toolbar, then fills the list. tsTags_ItemClicked
    ''' finds each button by its Name, so the Name strings here must match its Case labels.
    ''' </summary>
    Private Sub frmTags_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Taggar"
        With lvwTags
            .Columns.Add("Tagg", 300)
            .Columns.Add("Antal", 100)
            .FullRowSelect = True
            .HideSelection = False
            .MultiSelect = False
            .View = View.Details
        End With
        With tsTags
            .ImageList = frmMain.ils16
            .ImageScalingSize = New Size(16, 16)
            Dim tsbButton As ToolStripButton
            tsbButton = New ToolStripButton("", frmMain.ils16.Images("New"))
            tsbButton.Name = "New"
            tsbButton.ToolTipText = "Ny tagg"
            .Items.Add(tsbButton)
            tsbButton = New ToolStripButton("", frmMain.ils16.Images("NotepadLight"))
            tsbButton.Name = "Edit"
            tsbButton.ToolTipText = "Redigera tagg"
            ' Edit and Delete start disabled because nothing is selected yet;
            ' lvwTags_SelectedIndexChanged enables them.
            tsbButton.Enabled = False
            .Items.Add(tsbButton)
            tsbButton = New ToolStripButton("", frmMain.ils16.Images("Delete"))
            tsbButton.Name = "Delete"
            tsbButton.ToolTipText = "Radera tagg"
            tsbButton.Enabled = False
            .Items.Add(tsbButton)
            tsbButton = New ToolStripButton("", frmMain.ils16.Images("Exit"))
            tsbButton.Name = "Exit"
            tsbButton.ToolTipText = "Stäng"
            .Items.Add(tsbButton)
        End With
        ListTags(frmMain.strConn, lvwTags)
    End Sub

    ''' <summary>
    ''' Keeps the form at least 400 by 300 and stretches the list to fill the area under the
    ''' toolbar, with the fixed 54 and 40 taken off for borders and margins. This is skipped while
    ''' minimized, so the list is not fitted to the minimized size.
    ''' </summary>
    Private Sub frmTags_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Not Me.WindowState = FormWindowState.Minimized Then
            If Me.Height < 300 Then Me.Height = 300
            If Me.Width < 400 Then Me.Width = 400
            lvwTags.Height = Me.Height - tsTags.Height - 54
            lvwTags.Width = Me.Width - 40
        End If
    End Sub

    ''' <summary>
    ''' Both buttons act on exactly one tag, so they are enabled only while a single row is
    ''' selected.
    ''' </summary>
    Private Sub lvwTags_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwTags.SelectedIndexChanged
        tsTags.Items.Item("Edit").Enabled = (lvwTags.SelectedItems.Count = 1)
        tsTags.Items.Item("Delete").Enabled = (lvwTags.SelectedItems.Count = 1)
    End Sub

    Private Sub tsTags_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsTags.ItemClicked
        Select Case e.ClickedItem.Name
            Case "New"
                frmNewTag.ShowDialog()
                ListTags(frmMain.strConn, lvwTags)
            Case "Edit"
                frmEditTag.ShowDialog()
                ' The selected row position is stored before ListTags rebuilds the list, and the
                ' row at that same position is selected again afterwards. With no selection, i
                ' stays 0 and the first row is selected.
                Dim i As Integer
                If lvwTags.SelectedItems.Count = 1 Then
                    i = lvwTags.SelectedItems(0).Index
                End If
                ListTags(frmMain.strConn, lvwTags)
                If lvwTags.Items.Count > 0 Then
                    lvwTags.Items(i).Selected = True
                End If
            Case "Delete"
                If lvwTags.SelectedItems.Count = 1 Then
                    ' Each row's Tag holds the tag ID. A tag that is still linked in
                    ' TagsIndividuals is refused before the user is asked to confirm.
                    If Not IsTagUsed(frmMain.strConn, lvwTags.SelectedItems(0).Tag) Then
                        If MsgBox("Är du säker på att du vill radera taggen " & lvwTags.SelectedItems(0).Text & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Radera tagg") = MsgBoxResult.Yes Then
                            If DeleteTag(frmMain.strConn, lvwTags.SelectedItems(0).Tag.ToString) Then
                                ' On success only this row is removed; the list is not reloaded
                                ' from the database.
                                lvwTags.Items.Remove(lvwTags.SelectedItems(0))
                            End If
                        End If
                    Else
                        MsgBox("Taggen går inte att ta bort eftersom den används.", MsgBoxStyle.Information, "Radera tagg")
                    End If
                End If
            Case "Exit"
                ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
                Me.Close()
                Me.Dispose()
        End Select
    End Sub
    ''' <summary>
    ''' Deletes the Tags row with the given ID. The result stays False when the connection string is
    ''' empty, when the connection does not open, or when an error is shown. It is True once the
    ''' command has run, even if no row matched.
    ''' </summary>
    Private Function DeleteTag(ByVal strConn As String, ByVal strTagID As String) As Boolean
        If Not String.IsNullOrEmpty(strConn) Then
            Dim objConn As New Data.OleDb.OleDbConnection
            objConn.ConnectionString = strConn
            Try
                objConn.Open()
                If objConn.State = Data.ConnectionState.Open Then
                    Dim objCmd As New OleDbCommand
                    objCmd.Connection = objConn
                    objCmd.CommandText = "DELETE FROM Tags WHERE TagID = ?"
                    ' OleDb binds parameters by their position against the ? marker, so the name
                    ' is only a label.
                    objCmd.Parameters.AddWithValue("@TagID", strTagID)
                    objCmd.ExecuteNonQuery()
                    DeleteTag = True
                    objCmd.Dispose()
                    objConn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "DeleteTag")
            End Try
            objConn.Dispose()
        End If
    End Function
    Private Function IsTagUsed(ByVal strConn As String, ByVal strTagID As String) As Boolean
        ' Starts as True so that any failure reports the tag as used and blocks its deletion. This
        ' covers an empty connection string, a connection that does not open, and an exception.
        IsTagUsed = True
        If Not String.IsNullOrEmpty(strConn) Then
            Dim objConn As New OleDbConnection
            objConn.ConnectionString = strConn
            Try
                objConn.Open()
                If objConn.State = ConnectionState.Open Then
                    Dim objCmd As New OleDbCommand
                    objCmd.Connection = objConn
                    objCmd.CommandText = "SELECT TagID FROM TagsIndividuals WHERE TagID = ?"
                    objCmd.Parameters.AddWithValue("@TagID", strTagID)
                    Dim objRes As OleDbDataReader = objCmd.ExecuteReader
                    If Not objRes.IsClosed Then
                        ' Any row in TagsIndividuals with this ID means the tag is still in use.
                        IsTagUsed = objRes.HasRows
                        objRes.Close()
                    End If
                    objCmd.Dispose()
                    objConn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "DeleteTag")
            End Try
            objConn.Dispose()
        End If
    End Function
End Class
