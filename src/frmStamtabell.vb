Public Class frmStamtabell

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Cancel leaves bCreateFile and bolIncludeText at their earlier values.
        modStamtabell.bCancel = True
        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Me.Close()
        Dispose()

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' Results go back through module fields, not DialogResult.
        modStamtabell.bCancel = False
        modStamtabell.bCreateFile = chkCreateFile.Checked
        modStamtabell.bolIncludeText = chkIncludeDescription.Checked
        Me.Close()
        Dispose()

    End Sub

    Private Sub frmStamtabell_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = "Stamtabell"

    End Sub
End Class
