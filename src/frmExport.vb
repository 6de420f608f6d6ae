Public Class frmExport

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Me.Close() : Me.Dispose()
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ' Disabling first and then calling DoEvents lets the button repaint as disabled before the
        ' export blocks the UI thread.
        btnExport.Enabled = False : System.Windows.Forms.Application.DoEvents()
        ExportToGedcom(frmMain.strConn, lblOutputFile.Text)
        lblStatus.Text = "Klart"
        btnExport.Enabled = True
    End Sub

    Private Sub frmExport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = "Exportera till Gedcom"
        ' The output path is the database path with its extension, in any case, changed to ".ged".
        ' For example, C:\Släkt\data.MDB gives C:\Släkt\data.ged.
        lblOutputFile.Text = System.IO.Path.ChangeExtension(My.Settings.Database, ".ged")
        lblStatus.Text = "Klicka på knappen för att skapa en Gedcom-fil."

    End Sub

    Private Sub frmExport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        If Me.WindowState <> FormWindowState.Minimized Then
            ' This is a minimum of 580 x 180. Larger sizes are allowed.
            If Me.Width < 580 Then Me.Width = 580
            If Me.Height < 180 Then Me.Height = 180
        End If
    End Sub
End Class
