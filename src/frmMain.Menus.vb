' Menu, toolbar and button handlers for the main window. Most menu items just open another form.
' The recent-file items and the New and Open toolbar items switch the database: they check the
' file, store the path in My.Settings.Database, rebuild strConn from it, load a person with
' GetProband and clear the browser. The form fields strConn, lngProband, lngFar, lngMor and
' lngEdit carry the current database and person between handlers, and lngEdit is set just before
' frmEditPerson is shown. The Up and Down buttons reorder family-list rows by swapping SortOrder
' values in the Children and Families tables and then rebuild the list.
Imports System.Data.OleDb

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connection string of the open database, rebuilt by GetConnectionString(True) after each
    ''' switch. While it is empty, CheckFields disables Print on the input tab and the four tree
    ''' buttons.
    ''' </summary>
    Public strConn As String
    ''' <summary>
    ''' Id of the person being shown. It is 0 right after a new database is created, and Back and
    ''' Forward replace it with the result of GetSetHistory.
    ''' </summary>
    Public lngProband As Long
    ''' <summary>
    ''' Id handed to frmEditPerson, set from the family list row, a parent or the proband just
    ''' before that form is shown.
    ''' </summary>
    Public lngEdit As Long
    ''' <summary>
    ''' Father of the shown person: tsInput_ItemClicked edits him when the id is above 0 and adds a
    ''' new father when it is 0.
    ''' </summary>
    Public lngFar As Long
    ''' <summary>
    ''' Mother of the shown person, used the same way as lngFar by the Mother button.
    ''' </summary>
    Public lngMor As Long
    ''' <summary>
    ''' Passed with lngProband to GetSetHistory by the Back and Forward buttons, whose result
    ''' becomes the new proband.
    ''' </summary>
    Private arrHistory As Long()
    ''' <summary>
    ''' Clipboard text saved by a label's Click and put back by its DoubleClick.
    ''' </summary>
    Private strClipboard As String
    Public bolFormLoaded As Boolean
    ''' <summary>
    ''' Set by frmUpdate when the program is to close after an update.
    ''' </summary>
    Public bolShutdown As Boolean

    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents ofd As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ssMain As System.Windows.Forms.StatusStrip
    Friend WithEvents wb As System.Windows.Forms.WebBrowser
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents lvwFamily As System.Windows.Forms.ListView
    Friend WithEvents tsInput As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' The Text of each recent-file item is a database path, which its Click handler opens.
    ''' </summary>
    Friend WithEvents mnuMRU1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMRU2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMRU3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMRU4 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Enabled by CheckSortOrderButtons only when the selected row can still move that way.
    ''' </summary>
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnAntabell As System.Windows.Forms.Button
    Friend WithEvents btnStamtavla As System.Windows.Forms.Button
    Friend WithEvents btnStamtabell As System.Windows.Forms.Button
    Friend WithEvents btnAntavla As System.Windows.Forms.Button
    Friend WithEvents mnuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddSon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddDaughter As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Avsluta Genealogen.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        ' The toolbar's Exit item runs the same two calls.
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Exportera Genealogen.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExport.Click
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Öppna hjälptexten.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuHelpContent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpContent.Click
        frmHelp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Importera Genealogen.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImport.Click
        frmImport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Hitta anor.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuLineage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLineage.Click
        frmLineage.ShowDialog()
    End Sub

    Private Sub mnuMergeDuplicates_Click(sender As Object, e As EventArgs) Handles mnuMergeDuplicates.Click
        frmMergeDuplicates.ShowDialog()
    End Sub

    ''' <summary>
    ''' Öppna senast använd fil 1.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuMRU1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMRU1.Click
        ' The path is checked before anything changes, so a file in the wrong format leaves the
        ' settings, strConn and the view on the current database. Unlike the Open toolbar item,
        ' these handlers do not call SetStartUp for the database being left or UpdateMRU for the
        ' new one.
        If (IsCorrectFormat(Me.mnuMRU1.Text)) Then
            My.Settings.Database = Me.mnuMRU1.Text
            Me.ssMain.Items(0).Text = My.Settings.Database

            ' GetConnectionString takes no path, so it is called only after My.Settings.Database
            ' holds the new one.
            WriteXML(My.Application.Info.DirectoryPath & "\Settings.xml")

            strConn = GetConnectionString(True)
            ' GetStartUp gives the id to begin with in the database just opened, and GetProband
            ' loads that person.
            GetProband(GetStartUp(strConn), True)

            ' Empties the browser so a tree or list drawn from the previous database is not left
            ' showing.
            wb.DocumentText = ""
        Else
            MsgBox("Databasen har fel format. Prova att klicka på Arkiv och Importera... för att konvertera databasen.", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Öppna senast använd fil 2.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuMRU2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMRU2.Click
        ' Same steps as mnuMRU1_Click, with the second item's path.
        If (IsCorrectFormat(Me.mnuMRU2.Text)) Then
            My.Settings.Database = Me.mnuMRU2.Text
            Me.ssMain.Items(0).Text = My.Settings.Database

            WriteXML(My.Application.Info.DirectoryPath & "\Settings.xml")

            strConn = GetConnectionString(True)
            GetProband(GetStartUp(strConn), True)

            wb.DocumentText = ""
        Else
            MsgBox("Databasen har fel format. Prova att klicka på Arkiv och Importera... för att konvertera databasen.", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Öppna senast använd fil 3.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuMRU3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMRU3.Click
        ' Same steps as mnuMRU1_Click, with the third item's path.
        If (IsCorrectFormat(Me.mnuMRU3.Text)) Then
            My.Settings.Database = Me.mnuMRU3.Text
            Me.ssMain.Items(0).Text = My.Settings.Database

            WriteXML(My.Application.Info.DirectoryPath & "\Settings.xml")

            strConn = GetConnectionString(True)
            GetProband(GetStartUp(strConn), True)

            wb.DocumentText = ""
        Else
            MsgBox("Databasen har fel format. Prova att klicka på Arkiv och Importera... för att konvertera databasen.", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Öppna senast använd fil 4.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuMRU4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMRU4.Click
        ' Same steps as mnuMRU1_Click, with the fourth item's path.
        If (IsCorrectFormat(Me.mnuMRU4.Text)) Then
            My.Settings.Database = Me.mnuMRU4.Text
            Me.ssMain.Items(0).Text = My.Settings.Database

            WriteXML(My.Application.Info.DirectoryPath & "\Settings.xml")

            strConn = GetConnectionString(True)
            GetProband(GetStartUp(strConn), True)

            wb.DocumentText = ""
        Else
            MsgBox("Databasen har fel format. Prova att klicka på Arkiv och Importera... för att konvertera databasen.", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Skapa en ny databas.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click
        ' Mono's PerformClick raises only the item's Click, not tsMain's ItemClicked, so the
        ' handler is called directly, for an enabled item as PerformClick does.
        If tsMain.Items("New").Enabled Then tsMain_ItemClicked(tsMain, New ToolStripItemClickedEventArgs(tsMain.Items("New")))
    End Sub

    ''' <summary>
    ''' Öppna en befintlig databas.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        ' As in mnuNew_Click.
        If tsMain.Items("Open").Enabled Then tsMain_ItemClicked(tsMain, New ToolStripItemClickedEventArgs(tsMain.Items("Open")))
    End Sub

    ''' <summary>
    ''' Visa frmPlaces
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuPlaces_Click(sender As Object, e As EventArgs) Handles mnuPlaces.Click
        frmPlaces.ShowDialog()
    End Sub

    ''' <summary>
    ''' Ta bort relation.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuRemoveRelation_Click(sender As Object, e As EventArgs) Handles mnuRemoveRelation.Click
        frmDisconnect.ShowDialog()
    End Sub

    Private Sub mnuSearchPersonsWithoutConnections_Click(sender As Object, e As EventArgs) Handles mnuSearchPersonsWithoutConnections.Click
        ' Show rather than ShowDialog, so this form stays open beside the main window without
        ' blocking it.
        frmSearchPersonsWithoutConnections.Show()
    End Sub

    ''' <summary>
    ''' Visa frmSettings.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSettings.Click
        frmSettings.ShowDialog()
    End Sub

    Private Sub mnuSortFamily_Click(sender As Object, e As EventArgs) Handles mnuSortFamily.Click
        ' Also modeless, like the search for persons without connections.
        frmSortFamily.Show()
    End Sub

    ''' <summary>
    ''' Visa frmSources.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuSources_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSources.Click
        frmSources.ShowDialog()
    End Sub


    ''' <summary>
    ''' Visa statistik.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuStatistics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStatistics.Click
        ' Modeless, so the statistics can stay open while the main window is used.
        frmStatistics.Show()
    End Sub

    ''' <summary>
    ''' Visa frmTags.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuTags_Click(sender As Object, e As EventArgs) Handles mnuTags.Click
        frmTags.ShowDialog()
    End Sub

    Private Sub pnlSiblings_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlSiblings.VisibleChanged
        ' Changing the height down and back up makes the form lay out its controls again for the
        ' panel's new visibility. The final height is the same as before.
        Me.Height -= 1
        Me.Height += 1
    End Sub

    ''' <summary>
    ''' Uppdatera knapparna efter vald flik.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub tabMain_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabMain.SelectedIndexChanged
        ' The two tabs need different toolbar items enabled, so each tab change sets them again.
        CheckFields()
    End Sub

    ''' <summary>
    ''' Hantera familjemenyn: Redigera och Klona för den valda raden i familjelistan.
    ''' </summary>
    Private Sub cmsFamily_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles cmsFamily.ItemClicked
        Select Case e.ClickedItem.Name
            Case "Edit"
                ' The Tag of a family-list row holds the id of the person it shows.
                lngEdit = CType(lvwFamily.SelectedItems(0).Tag, Long)
                ' The menu is closed first; left open it would stay up after the dialog.
                cmsFamily.Close()
                frmEditPerson.ShowDialog()
                ' The edit dialog is modal, so this reload runs after it closes and shows any
                ' changes in the list.
                GetProband(lngProband, True)
            Case "Clone"
                ' frmNewPerson_Load reads the Tag and the selected child.
                cmsFamily.Tag = "Clone"
                ' Shown modeless; no reload follows here.
                frmNewPerson.Show()
        End Select
    End Sub

    ''' <summary>
    ''' Hantera knapparna av typen ToolStripItem som ligger under fliken Input.
    ''' </summary>
    Private Sub tsInput_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsInput.ItemClicked
        Dim strName As String = e.ClickedItem.Name

        Select Case strName
            Case "New"
                ' Relation is set before frmNewPerson is shown, for that form to decide how the
                ' new person is linked.
                Relation = RELATIONS.Ingen
                frmNewPerson.Show()
            Case "Father"
                ' For example, lngFar = 12 opens person 12 for editing, lngFar = 0 opens
                ' frmNewPerson to add a father, and a negative value does nothing.
                If (lngFar > 0) Then 'm.a.p. lngFar > 0
                    lngEdit = lngFar
                    frmEditPerson.Show()
                ElseIf (lngFar = 0) Then 'm.a.p. lngFar = 0
                    Relation = RELATIONS.Far
                    frmNewPerson.Show()
                End If
            Case "Mother"
                If (lngMor > 0) Then 'm.a.p. lngMor > 0
                    lngEdit = lngMor
                    frmEditPerson.Show()
                ElseIf (lngMor = 0) Then 'm.a.p. lngMor = 0
                    Relation = RELATIONS.Mor
                    frmNewPerson.Show()
                End If
            Case "Spouse"
                Relation = RELATIONS.Gemål
                frmNewPerson.Show()
            Case "Son"
                ' Son and Daughter run the same action as the mnuAddSon and mnuAddDaughter menu
                ' items.
                mnuAddSon.PerformClick()
            Case "Daughter"
                mnuAddDaughter.PerformClick()
            Case "Edit"
                ' Edit always opens the shown person, whatever row is selected in the family list.
                lngEdit = lngProband
                frmEditPerson.Show()
            Case "Image"
                frmImages.ShowDialog()
            Case "Soldier"
                frmSoldier.ShowDialog()
            Case "Back"
                ' Back steps by -1 and Forward by +1 through arrHistory. GetProband is then called
                ' with False, where every database switch in this file passes True.
                lngProband = GetSetHistory(lngProband, arrHistory, -1)
                GetProband(lngProband, False)
            Case "Forward"
                lngProband = GetSetHistory(lngProband, arrHistory, 1)
                GetProband(lngProband, False)
        End Select
    End Sub

    ''' <summary>
    ''' Hantera knapparna av typen ToolStripItem som ligger under toolstrip.
    ''' </summary>
    Private Sub tsMain_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsMain.ItemClicked
        Dim strName As String = e.ClickedItem.Name
        Dim dlg As SaveFileDialog

        Select Case strName
            Case "New"
                ' A new dialog each time, disposed at the end of the case.
                dlg = New SaveFileDialog
                With dlg
                    ' CheckFileExists is False by default on a SaveFileDialog, so for a fresh
                    ' dialog this block always runs.
                    If (Not (.CheckFileExists)) Then
                        .DefaultExt = "*.mdb"
                        .Filter = "Access databas (*.mdb)|*.mdb"
                        ' The dialog result is not tested, but a cancelled fresh dialog leaves
                        ' FileName empty, which the length test below catches.
                        .ShowDialog()

                        If (.FileName.Length > 0) Then
                            ' The database file is created first, and only then made the current
                            ' database.
                            CreateDatabase(.FileName, 5, False)

                            My.Settings.Database = .FileName
                            ' Saved through My.Settings.Save, whereas Open and the recent-file
                            ' items write Settings.xml with WriteXML.
                            My.Settings.Save()

                            Me.ssMain.Items(0).Text = My.Settings.Database

                            strConn = GetConnectionString(True)
                            UpdateMRU(My.Settings.Database)
                            ' No start person is read for a new database; GetProband is given 0.
                            GetProband(0, True)
                        End If
                    End If
                End With
                dlg.Dispose()
            Case "Open"
                ' The same ofd is reused for every Open, so its settings are set again each time.
                With ofd
                    .Filter = "Databas (*.mdb)|*.mdb"
                    .CheckFileExists = True
                    .InitialDirectory = Application.StartupPath
                    ' The reused dialog keeps the last FileName, so only OK counts as a choice.
                    If (.ShowDialog() = DialogResult.OK And Len(.FileName) > 0) Then
                        If (IsCorrectFormat(.FileName)) Then
                            ' Uses the old strConn, before it is replaced, to store the current
                            ' person in the database being left, for GetStartUp to read if that
                            ' database is opened again.
                            SetStartUp(strConn, lngProband)

                            My.Settings.Database = .FileName
                            WriteXML(My.Application.Info.DirectoryPath & "\Settings.xml")

                            If (My.Settings.Database.Length > 0) Then
                                ' If the file is gone by now, nothing below runs, but the new path
                                ' has already been written to the settings.
                                If (My.Computer.FileSystem.FileExists(My.Settings.Database)) Then
                                    strConn = GetConnectionString(True)
                                    Me.ssMain.Items(0).Text = My.Settings.Database

                                    UpdateMRU(My.Settings.Database)

                                    GetProband(GetStartUp(strConn), True)

                                    wb.DocumentText = ""
                                End If
                            End If
                        Else
                            MsgBox("Databasen har fel format. Prova att klicka på Arkiv och Importera... för att konvertera databasen.", MsgBoxStyle.Information)
                        End If
                    End If
                End With
            Case "Find"
                ' Show(Me) makes the main form the owner, so the search window stays in front of
                ' it without being modal.
                frmSearch.Show(Me)

                ' Settings are written only when a database is open and a person is shown.
                If (lngProband > 0 And Len(strConn) > 0) Then
                    WriteXML(My.Application.Info.DirectoryPath & "\Settings.xml")
                End If

                ' If the search window was already open, Focus brings it forward.
                If (frmSearch.Visible = True) Then
                    frmSearch.Focus()
                End If
            Case "Print"
                ' Index 0 prints with frmPrint and index 1 previews the browser page; any other
                ' tab prints nothing.
                Select Case tabMain.SelectedIndex
                    Case 0
                        frmPrint.ShowDialog()
                    Case 1
                        wb.ShowPrintPreviewDialog()
                End Select
            Case "Parishes"
                frmParishes.Show() ' Visa dialogen frmParishes
            Case "Exit"
                ' Same as the Exit menu item.
                Me.Dispose()
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Swaps a child with its neighbour in the family's order. The child's SortOrder moves by one,
    ''' and the sibling holding the target number moves the other way. For example, a child at 3
    ''' moving Up becomes 2, and the sibling at 2 becomes 3. Errors end the method without a
    ''' message, unlike ChangeSortOrderFamilies.
    ''' </summary>
    Private Sub ChangeSortOrderChildren(conn As OleDbConnection, intFamiljenr As Integer, lngPersonnr As Long, sd As SORTDIRECTION)
        Try
            ' The caller owns the connection and must pass it open; nothing is changed on a closed
            ' one.
            If (Not (conn.State = ConnectionState.Open)) Then
                Exit Sub
            End If

            Dim cmd As OleDbCommand
            Dim rs As OleDbDataReader
            Dim i As Integer

            cmd = New OleDbCommand
            cmd.Connection = conn
            ' The current position is read into i before any update. If there is no row or the
            ' value is NULL, i stays 0.
            cmd.CommandText = "SELECT SortOrder FROM Children WHERE FamilyID = " & intFamiljenr & " AND IndividualID = " & lngPersonnr
            rs = cmd.ExecuteReader()
            If (Not (rs.IsClosed)) Then
                If (rs.HasRows) Then
                    rs.Read()
                    If (Not (IsDBNull(rs.Item(0)))) Then
                        i = CType(rs.Item(0), Integer)
                    End If
                End If
                rs.Close()
            End If

            Select Case sd
                Case SORTDIRECTION.Up
                    ' The moving child is updated first. The second update leaves that child out
                    ' by IndividualID, so it cannot be moved back.
                    cmd.CommandText = "UPDATE Children SET SortOrder = SortOrder - 1 WHERE FamilyID = " & intFamiljenr & " AND IndividualID = " & lngPersonnr
                Case SORTDIRECTION.Down
                    cmd.CommandText = "UPDATE Children SET SortOrder = SortOrder + 1 WHERE FamilyID = " & intFamiljenr & " AND IndividualID = " & lngPersonnr
            End Select

            cmd.ExecuteNonQuery()
            cmd.Dispose()

            cmd = New OleDbCommand
            cmd.Connection = conn
            Select Case sd
                Case SORTDIRECTION.Up
                    ' Uses i from before the first update: i - 1 is the place the child moved
                    ' into, and the sibling found there takes i.
                    cmd.CommandText = "UPDATE Children SET SortOrder = SortOrder + 1 WHERE FamilyID = " & intFamiljenr & " AND IndividualID <> " & lngPersonnr & " AND SortOrder = " & i - 1
                Case SORTDIRECTION.Down
                    cmd.CommandText = "UPDATE Children SET SortOrder = SortOrder - 1 WHERE FamilyID = " & intFamiljenr & " AND IndividualID <> " & lngPersonnr & " AND SortOrder = " & i + 1
            End Select
            cmd.ExecuteNonQuery()
            cmd.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The same swap for a person's families. The row for this family and person moves by one, and
    ''' that person's other family at the target SortOrder moves the other way. Errors show a
    ''' message titled with the method's name.
    ''' </summary>
    Private Sub ChangeSortOrderFamilies(conn As OleDbConnection, intFamiljenr As Integer, lngPersonnr As Long, sd As SORTDIRECTION)
        Try
            If (Not (conn.State = ConnectionState.Open)) Then
                Exit Sub
            End If

            Dim cmd As OleDbCommand
            Dim rs As OleDbDataReader
            Dim i As Integer

            cmd = New OleDbCommand
            cmd.Connection = conn
            cmd.CommandText = "SELECT SortOrder FROM Families WHERE FamilyID = " & intFamiljenr & " AND IndividualID = " & lngPersonnr
            rs = cmd.ExecuteReader()
            If (Not (rs.IsClosed)) Then
                If (rs.HasRows) Then
                    rs.Read()
                    If (Not (IsDBNull(rs.Item(0)))) Then
                        i = CType(rs.Item(0), Integer)
                    End If
                End If
                rs.Close()
            End If

            Select Case sd
                Case SORTDIRECTION.Up
                    cmd.CommandText = "UPDATE Families SET SortOrder = SortOrder - 1 WHERE FamilyID = " & intFamiljenr & " AND IndividualID = " & lngPersonnr
                Case SORTDIRECTION.Down
                    cmd.CommandText = "UPDATE Families SET SortOrder = SortOrder + 1 WHERE FamilyID = " & intFamiljenr & " AND IndividualID = " & lngPersonnr
            End Select
            cmd.ExecuteNonQuery()
            cmd.Dispose()

            cmd = New OleDbCommand
            cmd.Connection = conn

            Select Case sd
                Case SORTDIRECTION.Up
                    ' Here the neighbour is another family of the same person (FamilyID differs),
                    ' where for children it is another child of the same family.
                    cmd.CommandText = "UPDATE Families SET SortOrder = SortOrder + 1 WHERE FamilyID <> " & intFamiljenr & " AND IndividualID = " & lngPersonnr & " AND SortOrder = " & i - 1
                Case SORTDIRECTION.Down
                    cmd.CommandText = "UPDATE Families SET SortOrder = SortOrder - 1 WHERE FamilyID <> " & intFamiljenr & " AND IndividualID = " & lngPersonnr & " AND SortOrder = " & i + 1
            End Select
            cmd.ExecuteNonQuery()
            cmd.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ChangeSortOrderFamilies")
        End Try
    End Sub

    ''' <summary>
    ''' Definierar sidans utseende.
    ''' </summary>
    Private Sub CheckFields()
        ' Index 0 is the input tab and 1 the tree and list tab; any other index changes nothing.
        Select Case tabMain.SelectedIndex
            Case 0 ' Input
                tsMain.Items("New").Enabled = True
                tsMain.Items("Open").Enabled = True
                tsMain.Items("Find").Visible = True
                tsMain.Items("Print").Enabled = Len(strConn) > 0 AndAlso lngProband > 0

                mnuDelete.Enabled = True

                ' PersonCount queries the database on each call. With no persons, every button
                ' that needs an existing person is turned off.
                Dim bln As Boolean = PersonCount(strConn) > 0
                tsInput.Items("Father").Enabled = bln
                tsInput.Items("Mother").Enabled = bln
                tsInput.Items("Spouse").Enabled = bln
                tsInput.Items("Son").Enabled = bln
                tsInput.Items("Daughter").Enabled = bln
                tsInput.Items("Edit").Enabled = bln
                tsInput.Items("Image").Enabled = bln
                tsInput.Items("Soldier").Enabled = bln
            Case 1 ' TreeAndList
                ' The four tree buttons always share one state, copied along the chain from
                ' btnAntabell.
                btnAntabell.Enabled = Len(strConn) > 0
                btnAntavla.Enabled = btnAntabell.Enabled
                btnStamtabell.Enabled = btnAntavla.Enabled
                btnStamtavla.Enabled = btnStamtabell.Enabled

                ' New is off on the tree tab, while Open stays available on both tabs.
                tsMain.Items("New").Enabled = False
                tsMain.Items("Open").Enabled = True
                tsMain.Items("Find").Visible = False
                tsMain.Items("Print").Enabled = True

                mnuDelete.Enabled = False
        End Select
    End Sub

    ''' <summary>
    ''' Sets Up and Down for the one selected row from whether it is already first or last. A child
    ''' is checked within its family (the group Tag); a spouse row is checked among the proband's
    ''' families. With no row or several rows selected, both buttons are off.
    ''' </summary>
    Private Sub CheckSortOrderButtons()
        If (lvwFamily.SelectedItems.Count = 1) Then
            Dim conn As OleDbConnection

            conn = GetConnection()

            ' A row counts as a child when its text starts with two spaces or its image is Son or
            ' Daughter; MoveFamilyRow uses the same test.
            If (lvwFamily.SelectedItems(0).Text.StartsWith("  ") Or lvwFamily.SelectedItems(0).ImageKey = "Son" Or lvwFamily.SelectedItems(0).ImageKey = "Daughter") Then
                ' A child row without a group leaves both buttons as they were.
                If (Not (IsNothing(lvwFamily.SelectedItems(0).Group))) Then
                    btnUp.Enabled = Not (IsSortOrderChildrenMin(conn, lvwFamily.SelectedItems(0).Group.Tag, lvwFamily.SelectedItems(0).Tag))
                    btnDown.Enabled = Not (IsSortOrderChildrenMax(conn, lvwFamily.SelectedItems(0).Group.Tag, lvwFamily.SelectedItems(0).Tag))
                End If
            Else
                btnUp.Enabled = Not (IsSortOrderFamiliesMin(conn, lvwFamily.SelectedItems(0).Group.Tag, lngProband))
                btnDown.Enabled = Not (IsSortOrderFamiliesMax(conn, lvwFamily.SelectedItems(0).Group.Tag, lngProband))
            End If

            ' The connection from GetConnection is closed here if open and always disposed.
            If (conn.State = ConnectionState.Open) Then
                conn.Close()
            End If
            conn.Dispose()
        Else
            btnDown.Enabled = False
            btnUp.Enabled = False
        End If
    End Sub

    Private Sub btnDown_Click(sender As Object, e As EventArgs) Handles btnDown.Click
        MoveFamilyRow(SORTDIRECTION.Down)
    End Sub

    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        MoveFamilyRow(SORTDIRECTION.Up)
    End Sub

    ''' <summary>
    ''' Moves the selected row of the family list one step: a child among its family's children, a
    ''' spouse (that is, the family) among the proband's families. The list is then built again and
    ''' the moved row selected, which sets the buttons again.
    ''' </summary>
    Private Sub MoveFamilyRow(sd As SORTDIRECTION)
        If (lvwFamily.SelectedItems.Count = 1) Then
            Dim lvi As ListViewItem = lvwFamily.SelectedItems(0)
            ' The group Tag of a row holds its family number.
            Dim intFamiljenr As Integer = CInt(lvi.Group.Tag)
            ' The same test for a child row as in CheckSortOrderButtons.
            Dim bolChild As Boolean = (lvi.Text.StartsWith("  ") Or lvi.ImageKey = "Son" Or lvi.ImageKey = "Daughter")
            Dim strTag As String = CStr(lvi.Tag)
            Dim conn As OleDbConnection

            Try
                conn = GetConnection()
                If (bolChild) Then
                    ' A child row's own Tag holds the child's id.
                    ChangeSortOrderChildren(conn, intFamiljenr, CLng(strTag), sd)
                Else
                    ' A spouse row stands for the family, which moves among lngProband's families.
                    ChangeSortOrderFamilies(conn, intFamiljenr, lngProband, sd)
                End If
                ' The list is rebuilt on the same connection, so lvi no longer belongs to it. The
                ' family number and the Tag saved above are used to find the row again.
                ListFamilies(conn, lngProband, lvwFamily)

                If (conn.State = ConnectionState.Open) Then
                    conn.Close()
                End If
                conn.Dispose()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "MoveFamilyRow")
            End Try

            ' A family's first row is its spouse; a child is found by its id.
            For Each lviMoved As ListViewItem In lvwFamily.Items
                ' For example, moving child "15" of family 4 selects the row with group Tag 4 and
                ' Tag "15". Moving the spouse row of family 4 selects the first row of group 4.
                If (CInt(lviMoved.Group.Tag) = intFamiljenr AndAlso (Not (bolChild) OrElse CStr(lviMoved.Tag) = strTag)) Then
                    lviMoved.Selected = True
                    lviMoved.EnsureVisible()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills cbo with the proband's full and half siblings: the children of every family of either
    ''' parent in the family where the proband is a child, leaving out the proband. A blank entry
    ''' with id 0 is added, and the UNION keeps only one copy of it. Rows are ordered by BirthDate.
    ''' </summary>
    Private Sub EnumSiblings(conn As OleDbConnection, cbo As ComboBox, lngProband As Long)
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader

        ' Cleared before the connection is checked, so a closed connection leaves the list empty.
        cbo.Items.Clear()

        If (conn.State = ConnectionState.Open) Then
            cbo.DisplayMember = "Name"
            cbo.ValueMember = "IndividualID"

            cmd = New OleDbCommand
            cmd.Connection = conn
            cmd.CommandText = "SELECT 0 AS IndividualID, '' AS Name, '' AS BirthDate, '' AS DeathDate FROM Individuals UNION SELECT IndividualID, Trim(FirstName + ' ' + LastName) AS Name, BirthDate, DeathDate FROM Individuals WHERE IndividualID IN (SELECT IndividualID FROM Children WHERE FamilyID IN (SELECT FamilyID FROM Families WHERE IndividualID IN (SELECT IndividualID FROM Families WHERE FamilyID = (SELECT FamilyID FROM [Children] WHERE IndividualID = " & lngProband.ToString() & "))) AND IndividualID <> " & lngProband.ToString() & " ORDER BY SortOrder) ORDER BY BirthDate"
            rs = cmd.ExecuteReader()
            If (Not (rs.IsClosed)) Then
                If (rs.HasRows) Then
                    Do While (rs.Read())
                        ' Rows with a NULL id or name are skipped. In Access, + gives NULL when
                        ' either part is NULL, so a person with no first name or no last name gets
                        ' a NULL Name and is left out.
                        If (Not (IsDBNull(rs.Item(0))) AndAlso Not (IsDBNull(rs.Item(1)))) Then
                            Dim strName As String = rs.Item(1).ToString()
                            Dim strBirthDate As String = ""
                            Dim strDeathDate As String = ""

                            If (Not (IsDBNull(rs.Item(2))) AndAlso Not (String.IsNullOrEmpty(rs.Item(2)))) Then
                                strBirthDate = rs.Item(2).ToString()
                            End If
                            If (Not (IsDBNull(rs.Item(3))) AndAlso Not (String.IsNullOrEmpty(rs.Item(3)))) Then
                                strDeathDate = rs.Item(3).ToString()
                            End If

                            ' A name with only a birth date b shows as "Name (b-)", and with both
                            ' dates as "Name (b-d)". With neither date the name stays bare.
                            If (Not (String.IsNullOrEmpty(strBirthDate)) Or Not (String.IsNullOrEmpty(strDeathDate))) Then
                                strName += " ("
                                If (Not (String.IsNullOrEmpty(strBirthDate))) Then
                                    strName += strBirthDate
                                End If
                                strName += "-"
                                If (Not (String.IsNullOrEmpty(strDeathDate))) Then
                                    strName += strDeathDate
                                End If
                                strName += ")"
                            End If

                            ' The id passes through Long and back to String, so the item keeps its
                            ' plain number text; the blank row gets "0".
                            cbo.Items.Add(New MyListItem(strName, CType(CType(rs.Item(0).ToString(), Long), String)))
                        End If
                    Loop
                End If
                rs.Close()
            End If
            cmd.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Returnera ett barn till en Proband.
    ''' </summary>
    ''' <param name="strConn"></param>
    ''' <param name="lngProband"></param>
    Private Function GetChild(strConn As String, lngProband As Long) As Long
        ' Opens its own connection from strConn and returns the first child found in any family of
        ' the proband. It returns 0 when there is no child, when strConn is empty, or after an
        ' error message. The query has no ORDER BY, so which child comes first is not fixed.
        Dim conn As OleDbConnection
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim lngTemp As Long = 0

        If (Not (String.IsNullOrEmpty(strConn))) Then
            conn = New OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If (conn.State = ConnectionState.Open) Then
                    cmd = New OleDbCommand
                    cmd.Connection = conn
                    cmd.CommandText = "SELECT b.IndividualID FROM Children b, Families f WHERE b.FamilyID = f.FamilyID AND f.IndividualID = " & lngProband
                    rs = cmd.ExecuteReader

                    If (Not (rs.IsClosed)) Then
                        If (rs.HasRows) Then
                            rs.Read()
                            ' Only the first row is read; any further children are ignored.
                            lngTemp = CType(rs.Item(0), Long)
                        End If
                        rs.Close()
                    End If
                    cmd.Dispose()
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetChild")
            End Try
            ' Reached whether or not the connection opened, so the connection is always disposed
            ' once it was created.
            conn.Dispose()
        End If

        Return lngTemp
    End Function

End Class
