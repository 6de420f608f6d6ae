' Runs the main window of a genealogy program. On load it checks the database version, builds the
' image lists, toolbars, status bar and family list, reads Settings.xml to form the connection
' string, and shows the stored start person. The proband, the parents and the four grandparents
' each have a label. Clicking a relative makes that person the proband through GetProband, by
' double-click or by single left click according to NavigateDoubleClick, and a right-click edits
' or adds that relative. Shared fields carry state between handlers and the dialogs they open:
' lngProband and the relative ids, lngEdit for the edit form, Relation for the new-person form,
' and strConn for every database call. The delete command removes the proband and then picks a
' relative, a history entry or id 1 to show next.
Imports Microsoft.Win32
Imports System.Data.SqlClient
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Form load and exit "
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' Any exception in the load steps below goes to the Catch, which shows its message and
        ' skips the rest, so bolFormLoaded stays unset.
        Try
            'Make sure the database and tables are up to date
            If IsVersionUpToDate() = False Then
                ' The update dialog is modal, so loading waits for it. If bolShutdown is set when
                ' it returns, the form closes and no further setup runs.
                frmUpdate.ShowDialog()
                If bolShutdown Then
                    Me.Close()
                    Exit Sub
                End If
            End If
            Me.Text = Application.ProductName & " " & Application.ProductVersion

            With My.Settings
                ' An empty colour means the setting was never stored, so each of the three
                ' backgrounds gets a default before lblProband reads BackgroundColorProband below.
                If .BackgroundColorProband.IsEmpty = True Then .BackgroundColorProband = Color.Honeydew
                If .BackgroundColorHusband.IsEmpty = True Then .BackgroundColorHusband = Color.Azure
                If .BackgroundColorWife.IsEmpty = True Then .BackgroundColorWife = Color.LavenderBlush
                pnlSiblings.Visible = .ShowSiblings
            End With

            'Family menu
            cmsFamily.Items.Add("Redigera...")
            ' The names "Edit" and "Clone" are what lvwFamily_MouseUp uses to look these items up,
            ' so they must stay in step with that handler.
            cmsFamily.Items.Item(0).Name = "Edit"
            cmsFamily.Items.Add("Klona...")
            cmsFamily.Items.Item(1).Name = "Clone"

            ' The keys added here are used by name elsewhere: tsInput takes its button images from
            ' them, and lvwFamily_MouseUp compares row ImageKeys against "Son" and "Daughter".
            With ils16
                .ImageSize = New Size(16, 16)
                .Images.Add("Main", My.Resources.Main16.ToBitmap())
                .Images.Add("Tree", My.Resources.Tree16.ToBitmap())
                .Images.Add("New", My.Resources.NewItem16.ToBitmap())
                .Images.Add("NewPerson", My.Resources.NewPerson16.ToBitmap())
                .Images.Add("Father", My.Resources.Man16.ToBitmap())
                .Images.Add("Mother", My.Resources.Woman16.ToBitmap())
                .Images.Add("Spouse", My.Resources.Couple16.ToBitmap())
                .Images.Add("Son", My.Resources.Boy16.ToBitmap())
                .Images.Add("Daughter", My.Resources.Girl16.ToBitmap())
                .Images.Add("Back", My.Resources.back_icon)
                .Images.Add("Forward", My.Resources.forward_icon)
                .Images.Add("Note", My.Resources.Note16.ToBitmap())
                .Images.Add("NotePad", My.Resources.Notepad16.ToBitmap())
                .Images.Add("NotePadLight", My.Resources.NotepadLight16.ToBitmap())
                .Images.Add("BrokenLink", My.Resources.BrokenLink16.ToBitmap())
                .Images.Add("Image", My.Resources.Image16.ToBitmap())
                .Images.Add("ImageLight", My.Resources.ImageLight16.ToBitmap())
                .Images.Add("Soldier", My.Resources.Soldier16.ToBitmap())
                .Images.Add("SoldierLight", My.Resources.SoldierLight16.ToBitmap())
                .Images.Add("Star", My.Resources.Star16.ToBitmap())
                .Images.Add("Rings", My.Resources.Rings16.ToBitmap())
                .Images.Add("Cross", My.Resources.Cross16.ToBitmap())
                .Images.Add("House", My.Resources.House16.ToBitmap())
                .Images.Add("Notepad", My.Resources.Notepad16.ToBitmap())
                .Images.Add("OnePerson", My.Resources.OnePerson.ToBitmap())
                .Images.Add("TwoPersons", My.Resources.TwoPersons.ToBitmap())
                .Images.Add("CommonAncestor", My.Resources.CommonAncestor.ToBitmap())
                .Images.Add("Question", My.Resources.Question.ToBitmap())
                .Images.Add("Tag", My.Resources.Tag16.ToBitmap())
                .Images.Add("Delete", My.Resources.DeleteItem16.ToBitmap())
                .Images.Add("Exit", My.Resources.DoorExit16.ToBitmap())
            End With

            ' The larger images are used only for the tsMain buttons built further down.
            With ils32
                .ImageSize = New Size(32, 32)
                .Images.Add("New", My.Resources.New32.ToBitmap())
                .Images.Add("Open", My.Resources.Open32.ToBitmap())
                .Images.Add("Save", My.Resources.Save32.ToBitmap())
                .Images.Add("Print", My.Resources.Print32.ToBitmap())
                .Images.Add("Delete", My.Resources.Delete32.ToBitmap())
                .Images.Add("Find", My.Resources.Find32.ToBitmap())
                .Images.Add("Chart", My.Resources.Chart32.ToBitmap())
                .Images.Add("Book", My.Resources.Book32.ToBitmap())
                .Images.Add("Exit", My.Resources.Exit32.ToBitmap())
            End With

            ' The proband label is the only one given a background colour here. All the relative
            ' labels start empty until a person is loaded.
            With lblProband
                .BackColor = My.Settings.BackgroundColorProband
                .Font = My.Settings.Font
                .Text = ""
            End With

            With lblFar
                .Font = My.Settings.Font
                .Text = ""
            End With

            With lblMor
                .Font = My.Settings.Font
                .Text = ""
            End With

            With lblFarfar
                .Font = My.Settings.Font
                .Text = ""
            End With

            With lblFarmor
                .Font = My.Settings.Font
                .Text = ""
            End With

            With lblMorfar
                .Font = My.Settings.Font
                .Text = ""
            End With

            With lblMormor
                .Font = My.Settings.Font
                .Text = ""
            End With

            With pnlSiblings
                .Font = My.Settings.Font
                .Visible = My.Settings.ShowSiblings
            End With

            ' Row icons come from ils16 only when FamilyIcons is on. Without it, rows still carry
            ' an ImageKey, but no image list is attached to show it.
            With lvwFamily
                .Font = My.Settings.Font
                If My.Settings.FamilyIcons = True Then .SmallImageList = ils16
                .Columns.Add("Namn", 200)
                .Columns.Add("Födelsedatum", 100)
                .Columns.Add("Födelseplats", 160)
                .Columns.Add("Döddatum", 100)
                .Columns.Add("Dödplats", 160)
                .FullRowSelect = True
                .View = System.Windows.Forms.View.Details
            End With

            With tabMain
                .ImageList = ils16
                .TabPages(0).ImageKey = "Main"
                .TabPages(1).ImageKey = "Tree"
                .Font = My.Settings.Font
                .HotTrack = True 'Makes the tabs highlight as you go over them with the cursor
            End With

            ' The status strip holds five items: text slots at indexes 0, 2 and 4, separated by
            ' two etched left-border labels at 1 and 3. Index 0 later receives the database name.
            With ssMain
                .Items.Add("")
                Dim myLabel As New ToolStripStatusLabel
                myLabel.BorderSides = ToolStripStatusLabelBorderSides.Left
                myLabel.BorderStyle = Border3DStyle.Etched
                .Items.Add(myLabel)
                .Items.Add("")
                Dim myLabel2 As New ToolStripStatusLabel
                myLabel2.BorderSides = ToolStripStatusLabelBorderSides.Left
                myLabel2.BorderStyle = Border3DStyle.Etched
                .Items.Add(myLabel2)
                .Items.Add("")
            End With

            'Toolbars
            With tsInput
                ' Item indexes include the separators, so the separator added at index 6 shifts
                ' Edit to 7, and the one at index 10 puts Back at 11 and Forward at 12. Inserting
                ' a button means renumbering every later index.
                .ImageList = ils16
                .ImageScalingSize = New System.Drawing.Size(16, 16)
                .Items.Add(New ToolStripButton("", ils16.Images("NewPerson")))
                .Items(0).Name = "New"
                .Items(0).ToolTipText = "Ny person"
                .Items.Add(New ToolStripButton("", ils16.Images("Father")))
                .Items(1).Name = "Father"
                .Items(1).ToolTipText = "Far"
                .Items.Add(New ToolStripButton("", ils16.Images("Mother")))
                .Items(2).Name = "Mother"
                .Items(2).ToolTipText = "Mor"
                .Items.Add(New ToolStripButton("", ils16.Images("Spouse")))
                .Items(3).Name = "Spouse"
                .Items(3).ToolTipText = "Lägg till gemål"
                .Items.Add(New ToolStripButton("", ils16.Images("Son")))
                .Items(4).Name = "Son"
                .Items(4).ToolTipText = "Lägg till son"
                .Items.Add(New ToolStripButton("", ils16.Images("Daughter")))
                .Items(5).Name = "Daughter"
                .Items(5).ToolTipText = "Lägg till dottter"
                .Items.Add(New ToolStripSeparator())
                .Items.Add(New ToolStripButton("", ils16.Images("Notepad")))
                .Items(7).Name = "Edit"
                .Items(7).ToolTipText = "Redigera aktuell person"
                .Items.Add(New ToolStripButton("", ils16.Images("Image")))
                .Items(8).Name = "Image"
                .Items(8).ToolTipText = "Bilder"
                .Items.Add(New ToolStripButton("", ils16.Images("Soldier")))
                .Items(9).Name = "Soldier"
                .Items(9).ToolTipText = "Soldat"
                .Items.Add(New ToolStripSeparator())
                .Items.Add(New ToolStripButton("", ils16.Images("Back")))
                .Items(11).Name = "Back"
                .Items(11).ToolTipText = "Bakåt"
                ' Back and Forward start disabled because no navigation history exists yet at
                ' start-up.
                .Items(11).Enabled = False
                .Items.Add(New ToolStripButton("", ils16.Images("Forward")))
                .Items(12).Name = "Forward"
                .Items(12).ToolTipText = "Framåt"
                .Items(12).Enabled = False
            End With

            ' Each button is given a Name as well as a tooltip, so handlers can tell the buttons
            ' apart by name.
            With tsMain
                .ImageList = ils32
                .ImageScalingSize = New System.Drawing.Size(32, 32)
                Dim myToolButton As New ToolStripButton("", ils32.Images("New"))
                myToolButton.Name = "New"
                myToolButton.ToolTipText = "Ny databas"
                .Items.Add(myToolButton)
                myToolButton = New ToolStripButton("", ils32.Images("Open"))
                myToolButton.Name = "Open"
                myToolButton.ToolTipText = "Öppna databas"
                .Items.Add(myToolButton)
                myToolButton = New ToolStripButton("", ils32.Images("Find"))
                myToolButton.Name = "Find"
                myToolButton.ToolTipText = "Sök person och släktingar"
                .Items.Add(myToolButton)
                myToolButton = New ToolStripButton("", ils32.Images("Print"))
                myToolButton.Name = "Print"
                myToolButton.ToolTipText = "Skriv ut"
                .Items.Add(myToolButton)
                myToolButton = New ToolStripButton("", ils32.Images("Book"))
                myToolButton.Name = "Parishes"
                myToolButton.ToolTipText = "Församlingar"
                .Items.Add(myToolButton)
                myToolButton = New ToolStripButton("", ils32.Images("Exit"))
                myToolButton.Name = "Exit"
                myToolButton.ToolTipText = "Avsluta"
                .Items.Add(myToolButton)
            End With

            'Must read XML before getting connectionstring
            ReadAllXML(My.Application.Info.DirectoryPath & "\Settings.xml")
            ' strConn is the shared connection string passed to every database helper in this
            ' form, such as GetName, DeletePerson and PersonCount.
            strConn = GetConnectionString(True)
            ssMain.Items(0).Text = My.Settings.Database

            ' The start-up person id is written back into My.Settings.Proband. Only a positive id
            ' is loaded, so with zero the labels stay empty.
            My.Settings.Proband = GetStartUp(strConn)
            If My.Settings.Proband > 0 Then
                lngProband = My.Settings.Proband
                GetProband(lngProband, True)
            End If

            'Get most recently used databases
            GetMRU()

            ' Setting Width raises Resize, and 799 is below the 800 minimum there, so the form
            ' ends up 800 wide and the full layout code runs once before load finishes.
            Me.Width = 799
            ' This flag is set only when every step above succeeded.
            bolFormLoaded = True

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "frmMain_Load")
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the tree labels from tabMain's current size. It runs on every size change and is
    ''' skipped while minimized.
    ''' </summary>
    Private Sub frmMain_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        'Resizes the main sizes, not child forms
        If Not Me.WindowState = FormWindowState.Minimized Then
            ' The form is held at a minimum of 800 by 600. Assigning Height or Width here raises
            ' Resize again, and that nested run then passes the check.
            If Me.Height < 600 Then Me.Height = 600
            If Me.Width < 800 Then Me.Width = 800

            ' Each grandparent label gets a quarter of the tab width, less 4. For a width of 800,
            ' 196; for 802, 200.5 − 4 = 196.5, which CInt rounds to the even 196. The next lines
            ' place each label directly after the previous one.
            lblFarfar.Width = CInt(tabMain.Width * 0.25 - 4)
            lblFarmor.Left = lblFarfar.Left + lblFarfar.Width
            lblFarmor.Width = lblFarfar.Width
            lblMorfar.Left = lblFarmor.Left + lblFarmor.Width
            lblMorfar.Width = lblFarmor.Width
            lblMormor.Left = lblMorfar.Left + lblMorfar.Width
            lblMormor.Width = lblMorfar.Width
            ' The parent labels take half the width, less 4. lblMor starts at lblMorfar's left
            ' edge, so the mother sits under the maternal grandparents and the father under the
            ' paternal ones.
            lblFar.Width = CInt(tabMain.Width * 0.5 - 4)
            lblMor.Left = lblMorfar.Left
            lblMor.Width = lblFar.Width
            lblProband.Width = tabMain.Width - 8
            pnlSiblings.Top = lblProband.Top + lblProband.Height
            pnlSiblings.Left = lblProband.Left
            pnlSiblings.Width = lblProband.Width
            cboSiblings.Width = pnlSiblings.Width - lblSiblings.Width - 10
            ' With the siblings panel shown, the list starts below it and loses its height;
            ' otherwise the list starts right under the proband label. The height is what remains
            ' of tabMain after the toolbar, label rows, status strip and a 14-pixel margin.
            If pnlSiblings.Visible = True Then
                lvwFamily.Top = pnlSiblings.Top + pnlSiblings.Height
                lvwFamily.Height = tabMain.Height - tsInput.Height - lblFarfar.Height - lblFar.Height - lblProband.Height - pnlSiblings.Height - ssMain.Height - 14
            Else
                lvwFamily.Top = lblProband.Top + lblProband.Height
                lvwFamily.Height = tabMain.Height - tsInput.Height - lblFarfar.Height - lblFar.Height - lblProband.Height - ssMain.Height - 14
            End If
            ' The list leaves room on its right for the Up and Down buttons, which sit 1 pixel
            ' beyond it, with Down 32 pixels below Up.
            lvwFamily.Width = lblProband.Width - btnDown.Width - 2
            btnDown.Left = lvwFamily.Left + lvwFamily.Width + 1
            btnUp.Left = btnDown.Left
            btnUp.Top = lvwFamily.Top + 4
            btnDown.Top = btnUp.Top + btnUp.Height + 32
            wb.Width = tabMain.Width - 16
            wb.Height = tabMain.Height - 66
            ResizePicture(picTree)
        End If
    End Sub

    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Mono raises Shown even after Load has closed the form for an update.
        If bolShutdown Then Exit Sub
        ' CheckFields runs once the window is visible. The bolShutdown check above keeps it from
        ' running after Load has closed the form.
        CheckFields()
    End Sub
#End Region

#Region " Main panel "
    ''' <summary>
    ''' Click fires before DoubleClick, so this saves what the clipboard held before a double-click;
    ''' the DoubleClick handler then puts it back. The same pair is repeated for every relative
    ''' label.
    ''' </summary>
    Private Sub lblProband_Click(sender As Object, e As EventArgs) Handles lblProband.Click
        strClipboard = Clipboard.GetText()
    End Sub

    Private Sub lblProband_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lblProband.DoubleClick
        ' With nothing saved, the clipboard is cleared instead, because SetText cannot take an
        ' empty string.
        If Not String.IsNullOrEmpty(strClipboard) Then
            Clipboard.SetText(strClipboard, TextDataFormat.Text)
        Else
            Clipboard.Clear()
        End If
    End Sub

    Private Sub lblProband_MouseUp(sender As Object, e As MouseEventArgs) Handles lblProband.MouseUp
        ' The right-click goes through the menu item, so the label and the menu share one
        ' edit-or-add path.
        If e.Button = MouseButtons.Right Then
            mnuEditProband.PerformClick()
        End If
    End Sub

    Private Sub lblFar_Click(sender As Object, e As EventArgs) Handles lblFar.Click
        strClipboard = Clipboard.GetText()
    End Sub

    Private Sub lblFar_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lblFar.DoubleClick
        ' NavigateDoubleClick chooses the gesture: when true, a double-click navigates here; when
        ' false, the MouseUp handler navigates on a single left click. A zero id means no father
        ' is shown, so nothing happens.
        If My.Settings.NavigateDoubleClick = True AndAlso lngFar > 0 Then
            GetProband(lngFar, True)
        End If
        If Not String.IsNullOrEmpty(strClipboard) Then
            Clipboard.SetText(strClipboard, TextDataFormat.Text)
        Else
            Clipboard.Clear()
        End If
    End Sub

    Private Sub lblFar_MouseUp(sender As Object, e As MouseEventArgs) Handles lblFar.MouseUp
        If e.Button = MouseButtons.Right Then
            ' mnuEditFather edits the father if one is loaded, or opens the new-person form with
            ' Relation set to Far.
            mnuEditFather.PerformClick()
        ElseIf e.Button = MouseButtons.Left Then
            If My.Settings.NavigateDoubleClick = False AndAlso lngFar > 0 Then
                GetProband(lngFar, True)
            End If
        End If
    End Sub

    Private Sub lblFarfar_Click(sender As Object, e As EventArgs) Handles lblFarfar.Click
        strClipboard = Clipboard.GetText()
    End Sub
    Private Sub lblFarfar_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lblFarfar.DoubleClick
        If My.Settings.NavigateDoubleClick = True AndAlso lngFarfar > 0 Then
            GetProband(lngFarfar, True)
        End If
        If Not String.IsNullOrEmpty(strClipboard) Then
            Clipboard.SetText(strClipboard, TextDataFormat.Text)
        Else
            Clipboard.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the parent labels, a grandparent right-click opens the edit dialog directly through
    ''' lngEdit. A missing grandparent opens nothing, and the current proband is reloaded in every
    ''' case.
    ''' </summary>
    Private Sub lblFarfar_MouseUp(sender As Object, e As MouseEventArgs) Handles lblFarfar.MouseUp
        If e.Button = MouseButtons.Right Then
            If lngFarfar > 0 Then
                lngEdit = lngFarfar
                frmEditPerson.ShowDialog()
            ElseIf lngFar > 0 And lngFarfar = 0 Then
            End If
            ' GetProband runs again for the current proband after the modal dialog closes, so
            ' edits to the grandparent reach the display.
            GetProband(lngProband, True)
        ElseIf e.Button = MouseButtons.Left Then
            If My.Settings.NavigateDoubleClick = False AndAlso lngFarfar > 0 Then
                GetProband(lngFarfar, True)
            End If
        End If
    End Sub

    Private Sub lblFarmor_Click(sender As Object, e As EventArgs) Handles lblFarmor.Click
        strClipboard = Clipboard.GetText()
    End Sub

    Private Sub lblFarmor_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lblFarmor.DoubleClick
        If My.Settings.NavigateDoubleClick = True AndAlso lngFarmor > 0 Then
            GetProband(lngFarmor, True)
        End If
        If Not String.IsNullOrEmpty(strClipboard) Then
            Clipboard.SetText(strClipboard, TextDataFormat.Text)
        Else
            Clipboard.Clear()
        End If
    End Sub

    Private Sub lblFarmor_MouseUp(sender As Object, e As MouseEventArgs) Handles lblFarmor.MouseUp
        If e.Button = MouseButtons.Right Then
            If lngFarmor > 0 Then
                lngEdit = lngFarmor
                frmEditPerson.ShowDialog()
            ElseIf lngFar > 0 And lngFarmor = 0 Then
            End If
            GetProband(lngProband, True)
        ElseIf e.Button = MouseButtons.Left Then
            If My.Settings.NavigateDoubleClick = False AndAlso lngFarmor > 0 Then
                GetProband(lngFarmor, True)
            End If
        End If
    End Sub

    Private Sub lblMor_Click(sender As Object, e As EventArgs) Handles lblMor.Click
        strClipboard = Clipboard.GetText()
    End Sub

    Private Sub lblMor_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lblMor.DoubleClick
        If My.Settings.NavigateDoubleClick = True AndAlso lngMor > 0 Then
            GetProband(lngMor, True)
        End If
        If Not String.IsNullOrEmpty(strClipboard) Then
            Clipboard.SetText(strClipboard, TextDataFormat.Text)
        Else
            Clipboard.Clear()
        End If
    End Sub

    Private Sub lblMor_MouseUp(sender As Object, e As MouseEventArgs) Handles lblMor.MouseUp
        If e.Button = MouseButtons.Right Then
            ' As with the father, a right-click goes through the mother menu item, which either
            ' edits or adds her.
            mnuEditMother.PerformClick()
        ElseIf e.Button = MouseButtons.Left Then
            If My.Settings.NavigateDoubleClick = False AndAlso lngMor > 0 Then
                GetProband(lngMor, True)
            End If
        End If
    End Sub

    Private Sub lblMorfar_Click(sender As Object, e As EventArgs) Handles lblMorfar.Click
        strClipboard = Clipboard.GetText()
    End Sub

    Private Sub lblMorfar_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lblMorfar.DoubleClick
        If My.Settings.NavigateDoubleClick = True AndAlso lngMorfar > 0 Then
            GetProband(lngMorfar, True)
        End If
        If Not String.IsNullOrEmpty(strClipboard) Then
            Clipboard.SetText(strClipboard, TextDataFormat.Text)
        Else
            Clipboard.Clear()
        End If
    End Sub

    ''' <summary>
    ''' The maternal grandfather and grandmother follow the same pattern as the paternal ones, keyed
    ''' on lngMorfar and lngMormor.
    ''' </summary>
    Private Sub lblMorfar_MouseUp(sender As Object, e As MouseEventArgs) Handles lblMorfar.MouseUp
        If e.Button = MouseButtons.Right Then
            If lngMorfar > 0 Then
                lngEdit = lngMorfar
                frmEditPerson.ShowDialog()
            ElseIf lngMor > 0 And lngMorfar = 0 Then
            End If
            GetProband(lngProband, True)
        ElseIf e.Button = MouseButtons.Left Then
            If My.Settings.NavigateDoubleClick = False AndAlso lngMorfar > 0 Then
                GetProband(lngMorfar, True)
            End If
        End If
    End Sub

    Private Sub lblMormor_Click(sender As Object, e As EventArgs) Handles lblMormor.Click
        strClipboard = Clipboard.GetText()
    End Sub

    Private Sub lblMormor_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lblMormor.DoubleClick
        If My.Settings.NavigateDoubleClick = True AndAlso lngMormor > 0 Then
            GetProband(lngMormor, True)
        End If
        If Not String.IsNullOrEmpty(strClipboard) Then
            Clipboard.SetText(strClipboard, TextDataFormat.Text)
        Else
            Clipboard.Clear()
        End If
    End Sub

    Private Sub lblMormor_MouseUp(sender As Object, e As MouseEventArgs) Handles lblMormor.MouseUp
        If e.Button = MouseButtons.Right Then
            If lngMormor > 0 Then
                lngEdit = lngMormor
                frmEditPerson.ShowDialog()
            ElseIf lngMor > 0 And lngMormor = 0 Then
            End If
            GetProband(lngProband, True)
        ElseIf e.Button = MouseButtons.Left Then
            If My.Settings.NavigateDoubleClick = False AndAlso lngMormor > 0 Then
                GetProband(lngMormor, True)
            End If
        End If
    End Sub
#End Region

#Region " Siblings "
    ''' <summary>
    ''' Each row's Tag holds the person id, converted to Long here. The unknown-parent placeholder
    ''' row is matched by its text and never navigated to.
    ''' </summary>
    Private Sub lvwFamily_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lvwFamily.DoubleClick
        If My.Settings.NavigateDoubleClick = True AndAlso lvwFamily.SelectedItems.Count = 1 AndAlso lvwFamily.SelectedItems(0).Text <> My.Settings.UnknownParent Then
            GetProband(CType(lvwFamily.SelectedItems(0).Tag, Long), True)
            ' The sort-order buttons are re-evaluated after the list is rebuilt for the new
            ' proband.
            CheckSortOrderButtons()
        End If
    End Sub

    Private Sub lvwFamily_MouseUp(sender As Object, e As MouseEventArgs) Handles lvwFamily.MouseUp
        If e.Button = MouseButtons.Right And lvwFamily.SelectedItems.Count = 1 Then
            cmsFamily.Show(MousePosition)
            ' Cloning is offered only for rows whose icon key marks them as a son or daughter, so
            ' parents and spouses cannot be cloned.
            cmsFamily.Items("Clone").Enabled = (lvwFamily.SelectedItems(0).ImageKey = "Son" Or lvwFamily.SelectedItems(0).ImageKey = "Daughter")
            ' The placeholder row for an unknown parent is no person to edit.
            cmsFamily.Items("Edit").Enabled = (lvwFamily.SelectedItems(0).Text <> My.Settings.UnknownParent)
        ElseIf e.Button = MouseButtons.Left Then
            ' The placeholder row is skipped here too, as in lvwFamily_DoubleClick.
            If My.Settings.NavigateDoubleClick = False AndAlso lvwFamily.SelectedItems.Count = 1 AndAlso lvwFamily.SelectedItems(0).Text <> My.Settings.UnknownParent Then
                ' This single-click navigation is the counterpart of lvwFamily_DoubleClick and
                ' runs only when NavigateDoubleClick is false.
                GetProband(CType(lvwFamily.SelectedItems(0).Tag, Long), True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each selection change re-checks which sort-order buttons apply to the selected row.
    ''' </summary>
    Private Sub lvwFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwFamily.SelectedIndexChanged
        CheckSortOrderButtons()
    End Sub
#End Region

#Region "Menu"
    ''' <summary>
    ''' With a proband loaded, its id goes to frmEditPerson through lngEdit. With none (id 0),
    ''' frmNewPerson opens with Relation Ingen. Show returns at once, so the GetProband below runs
    ''' while that form is still open.
    ''' </summary>
    Private Sub mnuEditProband_Click(sender As Object, e As EventArgs) Handles mnuEditProband.Click
        If lngProband > 0 Then
            lngEdit = lngProband
            frmEditPerson.ShowDialog()
        ElseIf lngProband = 0 Then
            Relation = RELATIONS.Ingen
            frmNewPerson.Show()
        End If
        GetProband(lngProband, True)
    End Sub

    ''' <summary>
    ''' The father and mother commands follow the same edit-or-add rule, with Relation Far or Mor
    ''' telling frmNewPerson how to link the new person.
    ''' </summary>
    Private Sub mnuEditFather_Click(sender As Object, e As EventArgs) Handles mnuEditFather.Click
        If lngFar > 0 Then
            lngEdit = lngFar
            frmEditPerson.ShowDialog()
        ElseIf lngFar = 0 Then
            Relation = RELATIONS.Far
            frmNewPerson.Show()
        End If
        GetProband(lngProband, True)
    End Sub

    Private Sub mnuEditMother_Click(sender As Object, e As EventArgs) Handles mnuEditMother.Click
        If lngMor > 0 Then
            lngEdit = lngMor
            frmEditPerson.ShowDialog()
        ElseIf lngMor = 0 Then
            Relation = RELATIONS.Mor
            frmNewPerson.Show()
        End If
        GetProband(lngProband, True)
    End Sub

    ''' <summary>
    ''' Relation is a shared value that frmNewPerson reads, so it must be set before the form is
    ''' shown. The son and daughter commands work the same way.
    ''' </summary>
    Private Sub mnuAddSpouse_Click(sender As Object, e As EventArgs) Handles mnuAddSpouse.Click
        Relation = RELATIONS.Gemål
        frmNewPerson.Show()
    End Sub

    Private Sub mnuAddSon_Click(sender As Object, e As EventArgs) Handles mnuAddSon.Click
        Relation = RELATIONS.Son
        frmNewPerson.Show()
    End Sub

    Private Sub mnuAddDaughter_Click(sender As Object, e As EventArgs) Handles mnuAddDaughter.Click
        Relation = RELATIONS.Dotter
        frmNewPerson.Show()
    End Sub

    Private Sub mnuAbout_Click(sender As Object, e As EventArgs) Handles mnuAbout.Click
        frmAbout.ShowDialog()
    End Sub

    Private Sub mnuChangeImageFolder_Click(sender As Object, e As EventArgs) Handles mnuChangeImageFolder.Click
        frmChangeImageFolderPath.ShowDialog()
    End Sub

    ''' <summary>
    ''' The confirmation names the person by looking up lngProband in the database before anything
    ''' is deleted.
    ''' </summary>
    Private Sub mnuDelete_Click(sender As Object, e As EventArgs) Handles mnuDelete.Click
        If MsgBox("Är du säker på att du vill radera " & GetName(strConn, lngProband) & "?", vbQuestion + vbYesNo) = vbYes Then
            ' The spouse and the child are looked up while the person still exists, because they
            ' decide who is shown once the deletion is done.
            Dim lngSpouse As Long = GetSpouse(strConn, lngProband)
            Dim intChild As Integer = 0
            If lngSpouse = 0 Then intChild = CInt(GetChild(strConn, lngProband)) 'Only if the person has no spouse
            DeletePerson(strConn, lngProband)
            ' lngFar and lngMor still hold the parents that were on screen for the deleted person.
            ' The fallback order is father, mother, spouse, child. For example, with no parents,
            ' no spouse and a child with id 42, the child with id 42 becomes the proband.
            If lngFar > 0 Then
                lngProband = lngFar
                GetProband(lngProband, True)
            ElseIf lngMor > 0 Then
                lngProband = lngMor
                GetProband(lngProband, True)
            ElseIf lngSpouse > 0 Then
                lngProband = lngSpouse
                GetProband(lngProband, True)
            ElseIf intChild > 0 Then
                lngProband = intChild
                GetProband(lngProband, True)
            Else
                ' With no relative to move to, the top history entry is used, or id 1 when the
                ' history returns 0. If the database is now empty, the label is cleared and the
                ' proband id is reset to 0.
                If PersonCount(strConn) > 0 Then
                    lngProband = GetSetHistory(lngProband, arrHistory, -1) 'Get the top entry in the history
                    If lngProband = 0 Then lngProband = 1 'No entrys before?
                    GetProband(lngProband, False)
                ElseIf PersonCount(strConn) = 0 Then
                    lblProband.Text = ""
                    lngProband = 0
                End If
            End If
            ' CheckFields runs after every deletion path, including the empty-database case.
            CheckFields()
        End If
    End Sub

#End Region

End Class
