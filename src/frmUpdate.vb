Imports System.IO
Imports System.Net
Imports System.Threading

Public Class frmUpdate

    Private Sub btnNo_Click(sender As Object, e As EventArgs) Handles btnNo.Click
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Sets the shared flag on frmMain before closing. This button is shown only after a new
        ' version has been downloaded.
        frmMain.bolShutdown = True
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btnYes_Click(sender As Object, e As EventArgs) Handles btnYes.Click
        UpdateVersion()
    End Sub

    Private Sub frmUpdate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Application.ProductName
        lblStatus.Text = "Det finns en ny version av " & Application.ProductName & ". Vill du uppdatera?"
        btnOK.Visible = False
    End Sub

    Private Sub frmUpdate_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        If Not Me.WindowState = FormWindowState.Minimized Then
            ' The dialog is held at a fixed size of 320 by 120.
            If Not Me.Width = 320 Then Me.Width = 320
            If Not Me.Height = 120 Then Me.Height = 120
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread, so each Application.DoEvents lets the status label repaint before the
    ''' next blocking step. The running executable is renamed to .old, which frees its path, and the
    ''' new file is downloaded into the program folder under a fixed name.
    ''' </summary>
    Private Sub UpdateVersion()
        lblStatus.Text = "Säkerhetskopierar " & Application.ProductName & "..."
        Application.DoEvents()
        Thread.Sleep(1000)
        File.Move(Application.ExecutablePath, Application.ExecutablePath & ".old")
        Thread.Sleep(1000)
        If File.Exists(Application.ExecutablePath & ".old") Then
            lblStatus.Text = Application.ProductName & " säkerhetskopierad..."
        Else
            lblStatus.Text = "Misslyckades säkerhetskopiera..."
        End If
        Application.DoEvents()
        Thread.Sleep(1000)
        ' UpdateServer is joined directly to the file name, so the setting must end with a path
        ' separator.
        Dim strLocation As String = My.Settings.UpdateServer & "Släktforskaren.exe"
        Dim strSave As String = IO.Path.GetDirectoryName(Application.ExecutablePath) & "\" & "Släktforskaren.exe"
        Dim MyWebClient As New WebClient()
        Try
            ' If a file with the download name still exists, nothing is downloaded and only a
            ' message is shown.
            If Not File.Exists(strSave) Then
                lblStatus.Text = "Laddar ner ny version..."
                Application.DoEvents()
                MyWebClient.DownloadFile(strLocation, strSave)
                Thread.Sleep(1000)
                If File.Exists(strSave) Then
                    lblStatus.Text = "Ny version nedladdad. Starta om programmet."
                    Application.DoEvents()
                    'Visa knapp "CLOSE"
                    btnNo.Visible = False
                    btnYes.Visible = False
                    btnOK.Visible = True
                End If
            Else
                lblStatus.Text = "Den gamla versionen finns fortfarande kvar..."
                Application.DoEvents()
                Thread.Sleep(1000)
            End If
        Catch ex As HttpListenerException
            lblStatus.Text = ex.Message
        Catch ex As Exception
            lblStatus.Text = ex.Message
        Finally
            MyWebClient.Dispose()
        End Try
        ' Without a new version the backup becomes the program again, so it can still be started.
        If Not File.Exists(strSave) AndAlso File.Exists(Application.ExecutablePath & ".old") Then File.Move(Application.ExecutablePath & ".old", Application.ExecutablePath)
    End Sub
End Class
