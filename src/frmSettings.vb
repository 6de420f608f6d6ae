''' <summary>
''' Lets the user edit display and navigation options, and on OK writes them to My.Settings and
''' applies them at once to frmMain. Load copies each setting into a control. The colour and font
''' buttons then change only those controls, which hold the pending choices. OK copies every control
''' back to My.Settings, saves, writes Settings.xml next to the executable and calls SwitchSettings
''' to restyle frmMain. Reset is the exception: it changes the font and the three colours in
''' My.Settings and saves them at once, without waiting for OK.
''' </summary>
Public Class frmSettings
    Private Sub btnBackgroundColorHusband_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackgroundColorHusband.Click
        ' The button's BackColor is the pending value, and OK reads it from there.
        Dim cdlg As New ColorDialog
        cdlg.Color = btnBackgroundColorHusband.BackColor
        cdlg.ShowDialog()
        btnBackgroundColorHusband.BackColor = cdlg.Color
        cdlg.Dispose()
    End Sub

    Private Sub btnBackgroundColorProband_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackgroundColorProband.Click
        Dim cdlg As New ColorDialog
        cdlg.Color = btnBackgroundColorProband.BackColor
        cdlg.ShowDialog()
        btnBackgroundColorProband.BackColor = cdlg.Color
        cdlg.Dispose()
    End Sub

    Private Sub btnBackgroundColorWife_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackgroundColorWife.Click
        ' Works the same way as the other two colour buttons, through the button's own BackColor.
        Dim cdlg As New ColorDialog
        cdlg.Color = btnBackgroundColorWife.BackColor
        cdlg.ShowDialog()
        btnBackgroundColorWife.BackColor = cdlg.Color
        cdlg.Dispose()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Close()
        Dispose()
    End Sub

    Private Sub btnFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFont.Click
        Dim cdlg As New FontDialog
        cdlg.Font = lblFont.Font
        ' The dialog starts from the label's font, so on Cancel the label keeps it, as the colour
        ' buttons keep theirs.
        cdlg.ShowDialog()
        lblFont.Font = cdlg.Font
        ' The caption shows the font name and point size, for example "Arial 9" for the reset
        ' font.
        lblFont.Text = cdlg.Font.Name & " " & cdlg.Font.SizeInPoints
        cdlg.Dispose()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Each value is copied into My.Settings before SwitchSettings runs, because SwitchSettings
        ' reads My.Settings and not the controls.
        My.Settings.Font = lblFont.Font
        My.Settings.BackgroundColorProband = btnBackgroundColorProband.BackColor
        My.Settings.BackgroundColorHusband = btnBackgroundColorHusband.BackColor
        My.Settings.BackgroundColorWife = btnBackgroundColorWife.BackColor
        My.Settings.Patronymikon = dtpPatronymikon.Value
        My.Settings.NavigateDoubleClick = rbDoubleClick.Checked
        My.Settings.FamilyIcons = rbIcons.Checked
        My.Settings.UnknownParent = txtUnknownParent.Text
        My.Settings.ShowSiblings = chkShowSiblings.Checked
        My.Settings.Save()
        ' The path is built from the application directory, so Settings.xml sits beside the
        ' executable.
        WriteXML(My.Application.Info.DirectoryPath & "\Settings.xml")
        SwitchSettings()
        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Close()
        Dispose()
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' Only the font and the three colours are reset, and they are saved here. They stay saved
        ' even if Cancel is pressed afterwards. The date, navigation, icon, sibling and
        ' unknown-parent options are left as they were.
        My.Settings.Font = New System.Drawing.Font("Arial", 9, FontStyle.Regular)
        My.Settings.BackgroundColorProband = Color.Honeydew
        My.Settings.BackgroundColorHusband = Color.Azure
        My.Settings.BackgroundColorWife = Color.LavenderBlush
        My.Settings.Save()
        lblFont.Font = My.Settings.Font
        lblFont.Text = My.Settings.Font.Name & " " & My.Settings.Font.SizeInPoints
        btnBackgroundColorProband.BackColor = My.Settings.BackgroundColorProband
        btnBackgroundColorHusband.BackColor = My.Settings.BackgroundColorHusband
        btnBackgroundColorWife.BackColor = My.Settings.BackgroundColorWife
    End Sub

    Private Sub frmSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = "Inställningar"
        lblFont.Font = My.Settings.Font
        lblFont.Text = My.Settings.Font.Name & " " & My.Settings.Font.SizeInPoints
        btnBackgroundColorProband.BackColor = My.Settings.BackgroundColorProband
        btnBackgroundColorHusband.BackColor = My.Settings.BackgroundColorHusband
        btnBackgroundColorWife.BackColor = My.Settings.BackgroundColorWife
        ' The stored date is used only if it lies strictly between the picker's limits, otherwise
        ' today's date is used. An unset Date equals Date.MinValue and so always fails the first
        ' test. Both branches of IIf are evaluated, which is harmless here because both are plain
        ' values.
        dtpPatronymikon.Value = IIf((My.Settings.Patronymikon > dtpPatronymikon.MinDate) And (My.Settings.Patronymikon < dtpPatronymikon.MaxDate), My.Settings.Patronymikon, Now.Date)
        rbDoubleClick.Checked = My.Settings.NavigateDoubleClick
        ' Each radio pair is set explicitly, so exactly one button of the pair is checked whatever
        ' its previous state was.
        rbClick.Checked = Not rbDoubleClick.Checked
        chkShowSiblings.Checked = My.Settings.ShowSiblings
        rbIcons.Checked = My.Settings.FamilyIcons
        rbIndent.Checked = Not rbIcons.Checked
        txtUnknownParent.Text = My.Settings.UnknownParent
    End Sub

    Private Sub frmSettings_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not WindowState = FormWindowState.Minimized Then
            ' The window is held at 378 by 300 unless it is minimised. The size is assigned only
            ' when it differs, which avoids needless further Resize events.
            If Not Height = 300 Then Height = 300
            If Not Width = 378 Then Width = 378
        End If
    End Sub

    Private Sub SwitchSettings()
        ' frmMain.Controls holds only direct children, so controls nested in containers are set by
        ' name below.
        For Each ctl As Control In frmMain.Controls
            ctl.Font = My.Settings.Font
        Next
        frmMain.lblFar.Font = My.Settings.Font
        frmMain.lblFarfar.Font = My.Settings.Font
        frmMain.lblFarmor.Font = My.Settings.Font
        frmMain.lblMor.Font = My.Settings.Font
        frmMain.lblMorfar.Font = My.Settings.Font
        frmMain.lblMormor.Font = My.Settings.Font
        frmMain.lblProband.Font = My.Settings.Font
        frmMain.lblProband.BackColor = My.Settings.BackgroundColorProband
        frmMain.pnlSiblings.Font = My.Settings.Font
        frmMain.tabMain.Font = My.Settings.Font
        frmMain.lvwFamily.Font = My.Settings.Font
        If My.Settings.FamilyIcons Then
            frmMain.lvwFamily.SmallImageList = frmMain.ils16
        Else
            ' With no SmallImageList set, the list view shows no icons.
            frmMain.lvwFamily.SmallImageList = Nothing
        End If
        frmMain.lvwFamily.Refresh()
        frmMain.GetProband(frmMain.lngProband, True)
        frmMain.pnlSiblings.Visible = My.Settings.ShowSiblings
        ' Taking one pixel off the height and putting it back leaves the size unchanged but raises
        ' frmMain's resize. Any layout done on resize is then redone with the new fonts.
        frmMain.Height = frmMain.Height - 1
        frmMain.Height = frmMain.Height + 1
    End Sub
End Class
