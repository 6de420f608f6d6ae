''' <summary>
''' Lets the user pick how many generations the family tree should cover (1 to 100) and whether to
''' save it to a file, then stores the choices in shared fields of modStamtavla for the caller to
''' read after the dialog closes.
''' </summary>
Public Class frmStamtavla

    Private Sub cboMaxGen_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboMaxGen.SelectedIndexChanged

        cmdOK.Enabled = IsNumeric(cboMaxGen.Text)

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        modStamtavla.bCancel = True
        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Me.Close()
        Dispose()

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' If the text is not numeric, intMaxGen keeps its earlier value.
        If IsNumeric(cboMaxGen.Text) Then
            modStamtavla.intMaxGen = CInt(cboMaxGen.Text)
        End If
        modStamtavla.bolSaveToFile = chkCreateFile.Checked
        modStamtavla.bCancel = False
        Me.Close()
        Dispose()

    End Sub

    Private Sub frmStamtavla_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = "Val för stamtavla"
        cmdOK.Enabled = False
        ' The blank first entry means no number is selected at first, so OK stays disabled until
        ' the user picks a number.
        cboMaxGen.Items.Add("")
        For intLoop As Integer = 1 To 100
            cboMaxGen.Items.Add(intLoop.ToString)
        Next intLoop

    End Sub


End Class
