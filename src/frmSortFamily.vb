Public Class frmSortFamily

    Private Sub frmSortFamily_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Sortera"
        ' Columns exist only from here on; the subitems added for each row must follow this order
        ' to sit under the right heading.
        With lvwFamily
            .Font = My.Settings.Font
            .Columns.Add("Namn", 200)
            .Columns.Add("Födelsedatum", 100)
            .Columns.Add("Födelseplats", 150)
            .Columns.Add("Döddatum", 100)
            .Columns.Add("Dödplats", 150)
            .Columns.Add("Familjesortering", 120)
            .Columns.Add("Barnsortering", 120)
            .FullRowSelect = True
            .View = View.Details
        End With
    End Sub

End Class
