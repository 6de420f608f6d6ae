Imports System.Data.OleDb

Public Class frmChangeImageFolderPath
    ''' <summary>
    ''' One row of Images, found by IndividualID plus SortOrder, with the path it should get.
    ''' </summary>
    Private Structure BILDER
        Public lngIndividualID As Long
        Public intSortOrder As Integer
        Public strImageFile As String
    End Structure

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Me.Close()
        Dispose()
    End Sub

    Private Sub btnChangePicturesFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangePicturesFolder.Click
        Dim aBilder() As BILDER = {}

        btnChangePicturesFolder.Enabled = False
        ' All rows are read and the reader closed before any update runs, each step on its own
        ' connection; a failed read changes nothing, and success is shown only when both worked.
        If GetPictureFolder(frmMain.strConn, txtFolder.Text, aBilder) AndAlso ChangePictureFolder(frmMain.strConn, txtFolder.Text, aBilder) Then
            MsgBox("Bildmapp ändrad i databasen.", MsgBoxStyle.Information)
        End If
        btnChangePicturesFolder.Enabled = True
        aBilder = Nothing
    End Sub

    Private Sub btnFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFolder.Click
        fbd.ShowDialog()
        If Len(fbd.SelectedPath) > 0 Then txtFolder.Text = fbd.SelectedPath
    End Sub

    Private Sub frmChangeImageFolderPath_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = "Ändra bildmapp"
        btnChangePicturesFolder.Enabled = False
    End Sub

    Private Sub frmChangeImageFolderPath_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not Me.WindowState = FormWindowState.Minimized Then
            ' Holds the window at 282 by 192 unless it is minimized.
            If Me.Width <> 282 Then Me.Width = 282
            If Me.Height <> 192 Then Me.Height = 192
        End If
    End Sub

    Private Sub txtFolder_TextChanged(sender As Object, e As EventArgs) Handles txtFolder.TextChanged
        btnChangePicturesFolder.Enabled = (Len(txtFolder.Text) > 0)
    End Sub

    ''' <summary>
    ''' Returns True when every row was updated; an error is shown.
    ''' </summary>
    Private Function ChangePictureFolder(ByVal strConn As String, _
                                    ByVal strPictureFolder As String, _
                                    ByRef tBilder() As BILDER) As Boolean
        Dim cnFunc As OleDbConnection
        Dim cmdFunc As OleDbCommand

        If Len(strConn) = 0 Then Exit Function

        cnFunc = New OleDbConnection
        cnFunc.ConnectionString = strConn

        Try
            cnFunc.Open()
            If cnFunc.State = ConnectionState.Open Then
                cmdFunc = New OleDbCommand

                cmdFunc.Connection = cnFunc

                ' If no row was collected tBilder is empty and nothing is updated.
                For Each B In tBilder
                    cmdFunc.CommandText = "UPDATE [Images] " & _
                                          "SET [ImageFile] = ? " & _
                                          "WHERE [IndividualID] = " & B.lngIndividualID.ToString & _
                                          " AND SortOrder = " & B.intSortOrder.ToString
                    ' The command is reused for every row, so the previous row's parameter must be
                    ' removed; OLE DB binds the ? by position, not by name.
                    cmdFunc.Parameters.Clear()
                    cmdFunc.Parameters.AddWithValue("@ImageFile", B.strImageFile)
                    cmdFunc.ExecuteNonQuery()
                Next

                cmdFunc.Dispose()
                cnFunc.Close()
                ChangePictureFolder = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ChangePictureFolder")
        Finally
            ' Also runs after an exception, so a failure part way does not leave the connection
            ' open.
            If cnFunc.State = ConnectionState.Open Then cnFunc.Close()
            cnFunc.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Builds tBilder from every Images row that has a file path and returns True; an error is
    ''' shown and False returned.
    ''' </summary>
    Private Function GetPictureFolder(ByVal strConn As String, _
                                 ByVal strPictureFolder As String, _
                                 ByRef tBilder() As BILDER) As Boolean
        Dim cnFunc As OleDbConnection
        Dim cmdFunc As OleDbCommand
        Dim datFunc As OleDbDataReader
        Dim intStart As Integer
        Dim strFileName As String
        Dim i As Integer

        If Len(strConn) = 0 Then Exit Function
        cnFunc = New OleDbConnection
        cnFunc.ConnectionString = strConn

        Try
            cnFunc.Open()
            If cnFunc.State = ConnectionState.Open Then
                cmdFunc = New OleDbCommand

                cmdFunc.Connection = cnFunc
                cmdFunc.CommandText = "SELECT * FROM Images " & _
                                      "WHERE ImageFile IS NOT NULL"
                datFunc = cmdFunc.ExecuteReader

                If Not datFunc.IsClosed Then
                    If datFunc.HasRows Then
                        intStart = 0
                        strFileName = ""
                        i = 0

                        While datFunc.Read
                            ' Mono: dialogs return "/" paths, so the last "\" or "/" ends the folder.
                            intStart = Math.Max(InStrRev(datFunc!ImageFile, "\"), InStrRev(datFunc!ImageFile, "/"))

                            ' A path without a folder is skipped, so that row keeps its old value.
                            If intStart > 0 Then
                                ' The file name after the last separator goes into the new folder:
                                ' "C:\old\a.jpg" and folder "D:\bild" yield "D:\bild\a.jpg".
                                strFileName = Mid(datFunc!ImageFile, intStart + 1)
                                ' Grows the array by one for each kept row.
                                ReDim Preserve tBilder(i)
                                tBilder(i).lngIndividualID = datFunc!IndividualID
                                tBilder(i).intSortOrder = datFunc!SortOrder
                                tBilder(i).strImageFile = IO.Path.Combine(strPictureFolder, strFileName)
                                i += 1
                            End If
                        End While
                    End If
                    datFunc.Close()
                End If

                cmdFunc.Dispose()
                cnFunc.Close()
                GetPictureFolder = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetPictureFolder")
        Finally
            If cnFunc.State = ConnectionState.Open Then cnFunc.Close()
            cnFunc.Dispose()
        End Try
    End Function
End Class
