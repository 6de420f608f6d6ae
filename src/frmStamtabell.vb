Public Class frmStamtabell

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Cancel leaves bCreateFile and bolIncludeText at their earlier values.
        modStamtabell.bCancel = True
        Dispose()
        Me.Close()

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' Results go back through module fields, not DialogResult.
        modStamtabell.bCancel = False
        modStamtabell.bCreateFile = chkCreateFile.Checked
        modStamtabell.bolIncludeText = chkIncludeDescription.Checked
        Dispose()
        Me.Close()

    End Sub

    Private Sub frmStamtabell_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = "Stamtabell"

    End Sub
End Class
