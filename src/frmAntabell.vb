' Collects the choices for building an ancestor table and copies them into shared module variables
' when OK is pressed. Load disables the dependent controls, and the checkbox handlers enable them
' in a chain: Antavlor and Notis become usable only once Ansedlar is checked. OK stays off until
' one of the two option buttons changes. The note-category list is read from the database the
' first time Notis is checked, and the chosen text goes to user settings.
Imports System.Data.OleDb


Public Class frmAntabell

    Private Sub cboNotis_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboNotis.TextChanged
        ' Saved on each text change, so typed text is kept as well as list picks, even if the
        ' dialog is cancelled.
        My.Settings.NotisRad = Me.cboNotis.Text
    End Sub

    Private Sub chkCreateAnsedlar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCreateAnsedlar.CheckedChanged

        ' Unchecking Ansedlar disables these boxes but keeps their checked state, which
        ' cmdOK_Click still reads.
        Me.chkCreateAntavlor.Enabled = chkCreateAnsedlar.Checked
        Me.chkNotis.Enabled = chkCreateAnsedlar.Checked

    End Sub

    Private Sub chkCreateAntavlor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCreateAntavlor.CheckedChanged

        Me.lblAntalGenerationer.Enabled = Me.chkCreateAntavlor.Checked
        Me.cboAntalGenerationer.Enabled = Me.lblAntalGenerationer.Enabled

    End Sub

    Private Sub chkNotis_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNotis.CheckedChanged

        Me.cboNotis.Enabled = Me.chkNotis.Checked
        ' If the query ran but found no categories, the list stays empty and the query runs again
        ' on the next check.
        If Me.cboNotis.Items.Count = 0 Then
            'Not initialized before
            EnumNotis(frmMain.strConn, cboNotis)
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Lets the caller tell a cancel from OK, which resets this flag to False.
        modStamtavla.bCancel = True
        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        bStradonitz = optStradonitz.Checked
        bCreateAnsedlar = Me.chkCreateAnsedlar.Checked
        modStamtavla.bCancel = False
        ' File output follows the same checkbox as bCreateAnsedlar.
        bolSaveToFile = Me.chkCreateAnsedlar.Checked
        bCreateAntavlor = Me.chkCreateAntavlor.Checked
        bNotis = Me.chkNotis.Checked
        ' Non-numeric text keeps the earlier value; CInt rounds, so "2.5" gives 2.
        If IsNumeric(Me.cboAntalGenerationer.Text) Then intAntalGenerationer = CInt(Me.cboAntalGenerationer.Text)
        If IsNumeric(Me.cboMaxGen.Text) Then intMaxGen = CInt(Me.cboMaxGen.Text)

        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub frmAntabell_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer

        Me.Text = "Val för antabell"
        ' Enabled by either option button's CheckedChanged handler.
        cmdOK.Enabled = False
        Me.chkCreateAntavlor.Enabled = False
        Me.chkNotis.Enabled = False
        Me.cboNotis.Enabled = False
        Me.lblAntalGenerationer.Enabled = False
        Me.cboAntalGenerationer.Enabled = False
        For i = 1 To 10
            Me.cboAntalGenerationer.Items.Add(i.ToString)

        Next i
        For i = 1 To 100
            Me.cboMaxGen.Items.Add(i.ToString)

        Next i
        ' Items start at 1, so index 9 selects "10".
        Me.cboMaxGen.SelectedIndex = 9
    End Sub

    Private Sub optRelation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRelation.CheckedChanged

        ' Any state change of either option enables OK, and nothing disables it again.
        cmdOK.Enabled = True

    End Sub

    Private Sub optStradonitz_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optStradonitz.CheckedChanged

        cmdOK.Enabled = True

    End Sub


    Private Sub EnumNotis(ByVal sConn As String, ByRef cbo As ComboBox)

        ' With no connection string the list stays empty.
        If Len(sConn) = 0 Then Exit Sub

        Dim oleCmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim sSQL As String
        Dim oleConn As New OleDbConnection

        oleConn.ConnectionString = sConn
        oleConn.Open()
        If oleConn.State <> ConnectionState.Open Then Exit Sub

        ' Each distinct note category is the text before the first colon in Notis, so duplicate
        ' categories appear only once in the list. A note without a colon has no category.
        sSQL = "SELECT DISTINCT(Left(Notis.[Notis], Instr(1,Notis.[Notis], ':')-1)) FROM Notis WHERE Instr(1,Notis.[Notis], ':') > 0"

        oleCmd = New OleDbCommand
        oleCmd.Connection = oleConn
        oleCmd.CommandText = sSQL
        Try
            dr = oleCmd.ExecuteReader()
            If Not dr.IsClosed Then
                If dr.HasRows Then
                    While dr.Read()
                        ' Adds the raw field value; the ComboBox shows its text form.
                        cbo.Items.Add(dr(0))
                    End While
                End If
                dr.Close()
            End If
        Finally
            ' Closes the connection even when the query throws, and the exception still reaches
            ' the caller.
            oleConn.Close()
        End Try

    End Sub


End Class
