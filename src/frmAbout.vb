''' <summary>
''' Plain about box: the program's name and version, and a button that closes it.
''' </summary>
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblName As New Label With {.Location = New Point(12, 15), .AutoSize = True, .Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)}
    Friend WithEvents lblVersion As New Label With {.Location = New Point(12, 45), .AutoSize = True}
    ''' <summary>
    ''' With DialogResult set to OK, a box opened by ShowDialog closes and reports OK when this is
    ''' clicked; the Click handler's Close covers other ways of showing it.
    ''' </summary>
    Friend WithEvents btnOK As New Button With {.Text = "OK", .Location = New Point(197, 80), .DialogResult = DialogResult.OK}

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(284, 115)
        Me.Text = "Om " & Application.ProductName
        Me.Controls.AddRange({lblName, lblVersion, btnOK})
        ' Enter and Escape both act as this one button, so either key dismisses the box.
        Me.AcceptButton = btnOK
        Me.CancelButton = btnOK
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both labels are filled at load from the application's product name and version, not in
        ' the constructor.
        lblName.Text = Application.ProductName
        lblVersion.Text = "Version " & Application.ProductVersion
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
