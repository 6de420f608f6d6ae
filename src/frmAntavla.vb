''' <summary>
''' Dialog that asks for a generation count from 1 to 12 and a colour choice. It stores them in
''' intMaxGen and bolColor, and sets modStamtavla.bCancel so the caller can tell OK from Cancel
''' after the dialog closes.
''' </summary>
Public Class frmAntavla
    Private Sub cboMaxGen_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMaxGen.SelectedIndexChanged
        cmdOK.Enabled = IsNumeric(cboMaxGen.Text)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        modStamtavla.bCancel = True
        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Close()
        Dispose()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The guard keeps intMaxGen at its earlier value if the text is not numeric.
        If IsNumeric(cboMaxGen.Text) Then intMaxGen = CInt(cboMaxGen.Text)
        bolColor = rbColor.Checked
        modStamtavla.bCancel = False
        Close()
        Dispose()
    End Sub

    Private Sub frmAntavla_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer

        Text = "Val för antavla"

        cmdOK.Enabled = False

        cboMaxGen.Items.Add("")

        For i = 1 To 12
            cboMaxGen.Items.Add(i.ToString())
        Next

        ' Index 0 is the empty entry, so index 5 selects "5", which is numeric.
        cboMaxGen.SelectedIndex = 5
    End Sub
End Class
