Imports System.Reflection

''' <summary>
''' The data dialogs of the main window on a family: Johan Berg (1) and Maja Ek (2) with son Karl
''' Berg (3, the start person), Karl married to Anna Dal (4) with daughter Lisa (5), and Per (6) and
''' Eva Lund (7) without connections. Message boxes are answered Yes; where a file dialog or a
''' nested modal loop stands in the way, the form's own function behind it is called.
''' </summary>
<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class DataDialogTests
    ''' <summary>
    ''' Path of the database file made anew for each test by NewDatabase in MakeFamily.
    ''' </summary>
    Private strFile As String
    ''' <summary>
    ''' Connection string for strFile; it is handed to the main window and to form functions called
    ''' directly.
    ''' </summary>
    Private strConn As String
    ''' <summary>
    ''' Main window opened by StartMainWindow in MakeFamily and closed again in CloseWindow after
    ''' each test.
    ''' </summary>
    Private frmMainWindow As frmMain

    <SetUp>
    Public Sub MakeFamily()
        ' Each test starts from a fresh database, so rows written by one test never reach another.
        strFile = NewDatabase()
        strConn = ConnStr(strFile)
        AddPerson(strFile, 1, "Johan", "Berg", "M", "1820")
        AddPerson(strFile, 2, "Maja", "Ek", "F", "1822")
        AddPerson(strFile, 3, "Karl", "Berg", "M", "1850")
        AddPerson(strFile, 4, "Anna", "Dal", "F", "1852")
        AddPerson(strFile, 5, "Lisa", "Berg", "F", "1880")
        AddPerson(strFile, 6, "Per", "Lund", "M")
        AddPerson(strFile, 7, "Eva", "Lund", "F")
        AddFamily(strFile, 1, 1, 2, 3)
        AddFamily(strFile, 2, 3, 4, 5)
        ' Persons 1 and 3 get birthplace Uppsala with source 1, which the source and place tests
        ' later find as the users of those values.
        Exec(strFile, "UPDATE Individuals SET BirthPlace = 'Uppsala', BirthSource = 1 WHERE IndividualID IN (1, 3)")
        ' Person 1's death source 2 is the one that moves to source 1 when
        ' SourcesShowUsersRenameMergeAndDelete merges the two sources.
        Exec(strFile, "UPDATE Individuals SET DeathPlace = 'Stockholm', DeathSource = 2 WHERE IndividualID = 1")
        ' Marriage of family 1 at Uppsala with source 1; this gives the single marriage row and
        ' the third Uppsala use that the source and place tests count.
        Exec(strFile, "INSERT INTO Marriages (FamilyID, MarriagePlace, MarriageSource) VALUES (1, 'Uppsala', 1)")
        ' Source titles sort as Bouppteckning, Husförhör, Kyrkbok, so in frmSources the list
        ' indexes 0, 1 and 2 point to IDs 3, 1 and 2.
        Exec(strFile, "INSERT INTO Sources (ID, Title) VALUES (1, 'Husförhör'), (2, 'Kyrkbok'), (3, 'Bouppteckning')")
        SetStartPerson(strFile, 3)
        ' The settings file is written before StartMainWindow, so the window starts from the
        ' settings just made.
        modXML.WriteXML(Global.Genealogen.My.MyProject.Application.Info.DirectoryPath & "\Settings.xml")
        frmMainWindow = StartMainWindow()
        ' Settings.xml beside the exe is shared with other test runs, so the database is set again.
        Settings.Database = strFile
        ' The window gets this test's connection directly, so its dialogs work on the family made
        ' above.
        frmMainWindow.strConn = strConn
        ' Person 3 is loaded as the shown person; the dialogs below work on whoever the main
        ' window shows.
        frmMainWindow.GetProband(3)
    End Sub

    <TearDown>
    Public Sub CloseWindow()
        CloseMainWindow()
    End Sub

    ''' <summary>
    ''' Runs act with every message box answered Yes and joins the texts that Answering returns with
    ''' "|", so a test can compare them to one expected text.
    ''' </summary>
    Private Shared Function AnsweringYes(act As Action) As String
        Return String.Join("|", Answering(DialogResult.Yes, act))
    End Function

    ''' <summary>
    ''' Joins the item texts of lvw with commas in list order, so the asserts check both content and
    ''' order.
    ''' </summary>
    Private Function Texts(lvw As ListView) As String
        Return String.Join(",", lvw.Items.Cast(Of ListViewItem).Select(Function(x) x.Text))
    End Function

    ''' <summary>
    ''' Selects the item, then raises DoubleClick the way a real double click would.
    ''' </summary>
    Private Sub DoubleClick(lvw As ListView, intIndex As Integer)
        lvw.Items(intIndex).Selected = True
        ' OnDoubleClick is protected on Control, so reflection is the only way in from outside; it
        ' runs the list's DoubleClick handlers with the item above selected.
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lvw, {EventArgs.Empty})
    End Sub

    <Test>
    Public Sub ImagesLinkCaptionStepAndDelete()
        ' A folder named with a new GUID, so the picture files never meet files from another run.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "img_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strDir)
        Dim arrFiles As String() = {Path.Combine(strDir, "a.png"), Path.Combine(strDir, "b.png")}
        For Each strImage In arrFiles
            ' Two 8 by 8 PNG files are enough for the form to have real files to point at.
            Using bmp As New Bitmap(8, 8)
                bmp.Save(strImage, Imaging.ImageFormat.Png)
            End Using
        Next
        Dim frm As New frmImages
        frm.Show()
        ' Save before any picture is linked changes nothing.
        ClickItem(frm.tsImages, "Save")
        Assert.AreEqual(0L, Scalar(strFile, "SELECT COUNT(*) FROM Images"))
        ' What the Open button does after the file dialog and the caption box.
        Run(frm, "AddImage", strConn, 3L, arrFiles(0), "Karl som ung")
        Run(frm, "AddImage", strConn, 3L, arrFiles(1), "")
        frm.btnNext.PerformClick()
        Assert.AreEqual(arrFiles(1), frm.lblFile.Text)
        frm.txtImageCaption.Text = "Karl som gammal"
        ClickItem(frm.tsImages, "Save")
        ' The caption typed for the second picture is saved on the row with SortOrder 2.
        Assert.AreEqual("Karl som gammal", Scalar(strFile, "SELECT ImageCaption FROM Images WHERE SortOrder = 2"))
        frm.btnPrevious.PerformClick()
        Assert.AreEqual("Karl som ung", frm.txtImageCaption.Text)
        ' Deleting the first picture leaves b.png with SortOrder 1, so the order is numbered again
        ' from 1 with no gap, and the form moves on to b.png.
        AnsweringYes(Sub() ClickItem(frm.tsImages, "Delete"))
        Assert.AreEqual(arrFiles(1) & "|1", Scalar(strFile, "SELECT group_concat(ImageFile || '|' || SortOrder) FROM Images WHERE IndividualID = 3"))
        Assert.AreEqual(arrFiles(1), frm.lblFile.Text)
        frm.Close()
    End Sub

    <Test>
    Public Sub ImagesExitLeavesMainWindowEnabled()
        Dim frm As New frmImages
        ' ShowDialog blocks this thread, so a timer that ticks inside its modal loop is what
        ' clicks Exit.
        Dim tmr As New Timer With {.Interval = 300}
        AddHandler tmr.Tick, Sub()
                                 ' Visible is checked so that no click is made before the dialog
                                 ' is on screen; the handler is called with the Exit item as if it
                                 ' had been clicked on the strip.
                                 If frm.Visible Then Run(frm, "tsImages_ItemClicked", frm.tsImages, New ToolStripItemClickedEventArgs(frm.tsImages.Items("Exit")))
                             End Sub
        tmr.Start()
        frm.ShowDialog()
        tmr.Dispose()
        ' After the dialog closes through Exit, the main window must take input again.
        Assert.IsTrue(frmMainWindow.Enabled)
    End Sub

    <Test>
    Public Sub SoldierStepChangeAddAndDelete()
        Exec(strFile, "INSERT INTO Soldiers (IndividualID, SortOrder, Regiment) VALUES (3, 1, 'Upplands regemente'), (3, 2, 'Västmanlands regemente')")
        Dim frm As New frmSoldier
        frm.Show()
        ' A fresh form shows the soldier row with SortOrder 1 first.
        Assert.AreEqual("Upplands regemente", frm.txtRegemente.Text)
        frm.btnNext.PerformClick()
        frm.txtTitel.Text = "Korpral"
        ClickItem(frm.tsSoldier, "Save")
        ' The title typed after Next is saved on the second row, not on the first.
        Assert.AreEqual("Korpral", Scalar(strFile, "SELECT Title FROM Soldiers WHERE SortOrder = 2"))
        ' Each new form instance reads the rows again from the database, so the next steps see
        ' only what was saved.
        frm = New frmSoldier
        frm.Show()
        ClickItem(frm.tsSoldier, "New")
        frm.txtRegemente.Text = "Kalmar regemente"
        ' The new record Kalmar is saved after the two others, at SortOrder 3.
        ClickItem(frm.tsSoldier, "Save")
        frm = New frmSoldier
        frm.Show()
        frm.btnNext.PerformClick()
        ' Deleting row 2 moves Kalmar from 3 to 2, which is the "2 Kalmar regemente" in the final
        ' assert.
        AnsweringYes(Sub() ClickItem(frm.tsSoldier, "Delete"))
        Assert.AreEqual("Upplands regemente", frm.txtRegemente.Text)
        ' The form shows the first record after the delete, so there is nothing before it to step
        ' back to.
        Assert.IsFalse(frm.btnPrevious.Enabled)
        Assert.AreEqual("1 Upplands regemente,2 Kalmar regemente", Scalar(strFile, "SELECT group_concat(SortOrder || ' ' || Regiment) FROM (SELECT * FROM Soldiers ORDER BY SortOrder)"))
        frm.Close()
    End Sub

    <Test>
    Public Sub SoldierNewWhileEarlierRecordShownGoesLast()
        Exec(strFile, "INSERT INTO Soldiers (IndividualID, SortOrder, Regiment) VALUES (3, 1, 'Upplands regemente'), (3, 2, 'Västmanlands regemente')")
        Dim frm As New frmSoldier
        frm.Show()
        ClickItem(frm.tsSoldier, "New")
        ' Next is off, which shows that the new record was placed after the last saved one, not
        ' after the record shown when New was clicked.
        Assert.IsFalse(frm.btnNext.Enabled)
        ' Delete on the pending new record deletes no saved one.
        AnsweringYes(Sub() ClickItem(frm.tsSoldier, "Delete"))
        Assert.AreEqual(2L, Scalar(strFile, "SELECT COUNT(*) FROM Soldiers"))
        ' One step back from the dropped new record reaches row 2, the last saved one.
        frm.btnPrevious.PerformClick()
        Assert.AreEqual("Västmanlands regemente", frm.txtRegemente.Text)
        frm.Close()
    End Sub

    <Test>
    Public Sub SoldierReloadAfterDeleteShowsOnlyTheRowsLeft()
        Exec(strFile, "INSERT INTO Soldiers (IndividualID, SortOrder, Regiment, Title) VALUES (3, 1, 'Upplands regemente', 'Korpral'), (3, 2, 'Västmanlands regemente', NULL)")
        Dim frm As New frmSoldier
        frm.Show()
        ' Deleting record 1 shows the remaining row, whose title is NULL.
        AnsweringYes(Sub() ClickItem(frm.tsSoldier, "Delete"))
        Assert.AreEqual("Västmanlands regemente", frm.txtRegemente.Text)
        ' The title box is empty, so no text from the deleted record Korpral is left in it.
        Assert.AreEqual("", frm.txtTitel.Text)
        ' With the only record deleted, what is typed next is saved as a new record.
        AnsweringYes(Sub() ClickItem(frm.tsSoldier, "Delete"))
        frm.txtRegemente.Text = "Kalmar regemente"
        ClickItem(frm.tsSoldier, "Save")
        ' With the table empty, the new record gets SortOrder 1.
        Assert.AreEqual("1 Kalmar regemente", Scalar(strFile, "SELECT group_concat(SortOrder || ' ' || Regiment) FROM Soldiers"))
        frm.Close()
    End Sub

    <Test>
    Public Sub TagsCreateListRenameAndDeleteUnused()
        For Each strTag In {"Släkt", "Gård"}
            ' Each tag is made through its own frmNewTag form, as one would be from the menu.
            Dim frmNew As New frmNewTag
            frmNew.Show()
            frmNew.txtTag.Text = strTag
            frmNew.btnOK.PerformClick()
        Next
        ' Tag Släkt is put on person 3, so it has one user and is blocked from deletion.
        Exec(strFile, "INSERT INTO TagsIndividuals (TagID, IndividualID) SELECT TagID, 3 FROM Tags WHERE Description = 'Släkt'")
        ' The default instance from My.Forms is used, the same instance that other code reaching
        ' frmTags through My.Forms sees.
        Dim frm As frmTags = Global.Genealogen.My.MyProject.Forms.frmTags
        frm.Show()
        ' New tags are listed too, each with the number of persons that carry it.
        Assert.AreEqual("Gård 0,Släkt 1", String.Join(",", frm.lvwTags.Items.Cast(Of ListViewItem).Select(Function(x) x.Text & " " & x.SubItems(1).Text)))
        ' Item 0 is Gård, as the list is sorted by description.
        frm.lvwTags.Items(0).Selected = True
        Dim frmEdit As New frmEditTag
        frmEdit.Show()
        frmEdit.txtTag.Text = "Gården"
        frmEdit.btnOK.PerformClick()
        Assert.AreEqual("Gården,Släkt", Scalar(strFile, "SELECT group_concat(Description) FROM (SELECT * FROM Tags ORDER BY Description)"))
        frm.lvwTags.Items(1).Selected = True
        ' Item 1 is Släkt, used by person 3, so the delete is refused with that single message.
        Assert.AreEqual("Taggen går inte att ta bort eftersom den används.", AnsweringYes(Sub() ClickItem(frm.tsTags, "Delete")))
        frm.lvwTags.Items(0).Selected = True
        ' Item 0 is now Gården, which nobody uses, so it is deleted.
        AnsweringYes(Sub() ClickItem(frm.tsTags, "Delete"))
        Assert.AreEqual("Släkt", Scalar(strFile, "SELECT group_concat(Description) FROM Tags"))
        frm.Close()
    End Sub

    <Test>
    Public Sub NewTagWithExistingNameIsRefused()
        Exec(strFile, "INSERT INTO Tags (Description) VALUES ('Släkt')")
        Dim frmNew As New frmNewTag
        frmNew.Show()
        frmNew.txtTag.Text = "Släkt"
        ' The message is the only box shown, and no second row with the same description is
        ' written.
        Assert.AreEqual("Släkt finns redan.", AnsweringYes(Sub() frmNew.btnOK.PerformClick()))
        Assert.AreEqual(1L, Scalar(strFile, "SELECT COUNT(*) FROM Tags"))
        frmNew.Close()
    End Sub

    <Test>
    Public Sub SourcesShowUsersRenameMergeAndDelete()
        Dim frm As New frmSources
        frm.Show()
        Assert.AreEqual("Bouppteckning,Husförhör,Kyrkbok", Texts(frm.lvwSources))
        frm.lvwSources.Items(1).Selected = True
        ' Source 1 is used by the birth of persons 1 and 3 and by the marriage of family 1.
        Assert.AreEqual("Johan,Karl", Texts(frm.lvwIndividuals))
        Assert.AreEqual(1, frm.lvwMarriages.Items.Count)
        ' Delete stays off while the selected source has users.
        Assert.IsFalse(frm.btnDelete.Enabled)
        frm.txtSource.Text = "Husförhörslängd"
        frm.btnSave.PerformClick()
        Assert.AreEqual("Husförhörslängd", Scalar(strFile, "SELECT Title FROM Sources WHERE ID = 1"))
        ' Save turns off again once the change is saved.
        Assert.IsFalse(frm.btnSave.Enabled)
        ' A title that another source has merges the selected source into that one.
        frm.lvwSources.Items(2).Selected = True
        frm.txtSource.Text = "Husförhörslängd"
        frm.btnSave.PerformClick()
        Assert.AreEqual("Bouppteckning,Husförhörslängd", Texts(frm.lvwSources))
        ' Source 2 is gone and ID 1 keeps its title; the rows that pointed to 2 now point to 1.
        Assert.AreEqual("1 Husförhörslängd,3 Bouppteckning", Scalar(strFile, "SELECT group_concat(ID || ' ' || Title) FROM (SELECT * FROM Sources ORDER BY ID)"))
        ' Person 1's death source, which was 2, is now 1.
        Assert.AreEqual(1L, Scalar(strFile, "SELECT COUNT(*) FROM Individuals WHERE DeathSource = 1"))
        ' Item 0 is Bouppteckning (ID 3), which nothing uses, so Delete is on.
        frm.lvwSources.Items(0).Selected = True
        Assert.IsTrue(frm.btnDelete.Enabled)
        AnsweringYes(Sub() frm.btnDelete.PerformClick())
        Assert.AreEqual("Husförhörslängd", Scalar(strFile, "SELECT group_concat(Title) FROM Sources"))
        frm.Close()
    End Sub

    <Test>
    Public Sub SourcesRenameChangingOnlyCaseKeepsSource()
        Dim frm As New frmSources
        frm.Show()
        frm.lvwSources.Items(2).Selected = True
        ' A title that differs from its own only in case must not count as another source's title
        ' and cause a merge.
        frm.txtSource.Text = "KYRKBOK"
        frm.btnSave.PerformClick()
        Assert.AreEqual("KYRKBOK", Scalar(strFile, "SELECT Title FROM Sources WHERE ID = 2"))
        frm.Close()
    End Sub

    <Test>
    Public Sub PlacesShowUsersRenameAndOpenPerson()
        Dim frm As New frmPlaces
        frm.Show()
        ' Only the places in use are listed, in any order: Uppsala (two births and one marriage)
        ' and Stockholm (one death).
        CollectionAssert.AreEquivalent({"Stockholm", "Uppsala"}, frm.lvwPlace.Items.Cast(Of ListViewItem).Select(Function(x) x.Text))
        frm.lvwPlace.Items.Cast(Of ListViewItem).First(Function(x) x.Text = "Uppsala").Selected = True
        ' The persons born in Uppsala are 1 and 3, and the family married there is family 1.
        Assert.AreEqual("Johan Berg,Karl Berg", Texts(frm.lvwIndividuals))
        Assert.AreEqual("Johan Berg,Maja Ek", Texts(frm.lvwFamilies))
        frm.txtEditplace.Text = "Upsala"
        frm.btnOK.PerformClick()
        ' All three uses change: two birthplaces and one marriage place, 2 + 1 = 3.
        Assert.AreEqual(3L, Scalar(strFile, "SELECT (SELECT COUNT(*) FROM Individuals WHERE BirthPlace = 'Upsala') + (SELECT COUNT(*) FROM Marriages WHERE MarriagePlace = 'Upsala')"))
        frm.lvwPlace.Items.Cast(Of ListViewItem).First(Function(x) x.Text = "Upsala").Selected = True
        ' The first person at Upsala is person 1; a double-click there makes person 1 the main
        ' window's shown person.
        DoubleClick(frm.lvwIndividuals, 0)
        Assert.AreEqual(1L, frmMainWindow.lngProband)
        StringAssert.Contains("Johan Berg", frmMainWindow.lblProband.Text)
    End Sub

    <Test>
    Public Sub PlacesOKNeedsAChosenPlaceAndReportsAFailedRename()
        ' Person 3 gets an empty death place.
        Exec(strFile, "UPDATE Individuals SET DeathPlace = '' WHERE IndividualID = 3")
        Dim frm As New frmPlaces
        frm.Show()
        frm.txtEditplace.Text = "Enköping"
        ' OK is off until a place is chosen in the list.
        Assert.IsFalse(frm.btnOK.Enabled)
        ' A disabled button does not click, so no row takes the typed name.
        frm.btnOK.PerformClick()
        Assert.AreEqual(0L, Scalar(strFile, "SELECT COUNT(*) FROM Individuals WHERE DeathPlace = 'Enköping'"))
        ' A rename on a database that cannot be reached says so.
        Dim strGone As String = Path.Combine(Path.GetTempPath(), "gen_" & Guid.NewGuid().ToString("N") & ".mdb")
        ' SavePlace on an unreachable database shows one message box instead of failing without a
        ' word.
        Assert.AreEqual(1, Answering(DialogResult.OK, Sub() Run(frm, "SavePlace", ConnStr(strGone), "Uppsala", "Upsala")).Count)
        frm.Close()
    End Sub

    <Test>
    Public Sub ParishesMakesTablesAndFilters()
        Dim frm As New frmParishes
        frm.Show()
        ' Opening the form makes the county table with 24 rows.
        Assert.AreEqual(24L, Scalar(strFile, "SELECT COUNT(*) FROM Counties"))
        Exec(strFile, "INSERT INTO Municipalities (Code, Municipality) VALUES ('0380', 'Uppsala'), ('0180', 'Stockholm')")
        Exec(strFile, "INSERT INTO Parishes (Code, Parish) VALUES ('038001', 'Uppsala domkyrkoförsamling'), ('038000', 'Gamla Uppsala'), ('018001', 'Stockholms domkyrkoförsamling')")
        frm.cboStatus.SelectedIndex = 1
        ' Index 1 lists all three parishes, ordered by code: 018001, 038000, 038001.
        Assert.AreEqual("Stockholms domkyrkoförsamling,Gamla Uppsala,Uppsala domkyrkoförsamling", Texts(frm.lvwParishes))
        frm.cboStatus.SelectedIndex = 0
        ' Index 0 leaves out the parish with code 038000.
        Assert.AreEqual("Stockholms domkyrkoförsamling,Uppsala domkyrkoförsamling", Texts(frm.lvwParishes))
        frm.cboCounty.SelectedItem = "Uppsala län"
        ' The county filter keeps only the parish in municipality 0380.
        Assert.AreEqual("Uppsala domkyrkoförsamling", Texts(frm.lvwParishes))
        frm.cboCounty.SelectedIndex = 0
        ' The search is checked with a lower-case text against a capitalized name, so it must
        ' match without regard to case.
        frm.txtSearch.Text = "stockholm"
        Assert.AreEqual("Stockholms domkyrkoförsamling", Texts(frm.lvwParishes))
        frm.Close()
    End Sub

    <Test>
    Public Sub DisconnectRemovesChildSpouseAndBothParents()
        Dim frm As New frmDisconnect
        frm.Show()
        ' The relatives of person 3 are the two parents, the spouse and the child, in that order.
        Assert.AreEqual("Johan Berg Förälder,Maja Ek Förälder,Anna Dal Gemål,Lisa Berg Barn", String.Join(",", frm.lvwRelatives.Items.Cast(Of ListViewItem).Select(Function(x) x.Text & " " & x.SubItems(1).Text)))
        ' Items are removed from the end of the list first, so the earlier indexes still point to
        ' the same rows; index 0, a parent, takes both parents away.
        For Each intIndex In {3, 2, 0}
            frm.lvwRelatives.Items(intIndex).Selected = True
            AnsweringYes(Sub() frm.btnRemoveRelation.PerformClick())
        Next
        Assert.AreEqual(0, frm.lvwRelatives.Items.Count)
        ' Person 3 is no longer a child in family 1, and person 5 is no longer a child in family
        ' 2.
        Assert.AreEqual(0L, Scalar(strFile, "SELECT COUNT(*) FROM Children WHERE IndividualID IN (3, 5)"))
        ' Family 2 no longer holds either spouse.
        Assert.AreEqual(0L, Scalar(strFile, "SELECT COUNT(*) FROM Families WHERE IndividualID IN (3, 4)"))
        frm.Close()
    End Sub

    <Test>
    Public Sub DisconnectOnlyChildOfSingleParentClosesGapInFamilyOrder()
        ' Per's families in order: 10 with Eva, 11 alone with Olle, 12 with Stina.
        AddPerson(strFile, 8, "Olle", "Lund", "M")
        AddPerson(strFile, 9, "Stina", "Ås", "F")
        ' Family SortOrder for person 6 runs 1, 2, 3 over families 10, 11 and 12.
        Exec(strFile, "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES (6, 1, 10), (7, 1, 10), (6, 2, 11), (6, 3, 12), (9, 1, 12)")
        Exec(strFile, "INSERT INTO Children (FamilyID, SortOrder, IndividualID) VALUES (11, 1, 8)")
        ' Person 6 becomes the shown person, so frmDisconnect lists his relatives.
        frmMainWindow.GetProband(6)
        Dim frm As New frmDisconnect
        frm.Show()
        frm.lvwRelatives.Items.Cast(Of ListViewItem).First(Function(x) x.Text = "Olle Lund").Selected = True
        AnsweringYes(Sub() frm.btnRemoveRelation.PerformClick())
        ' Family 11 had only person 6 and his child 8; with the child gone it is left out, and
        ' family 12 moves from 3 to 2, so the order has no gap.
        Assert.AreEqual("10:1,12:2", Scalar(strFile, "SELECT group_concat(FamilyID || ':' || SortOrder) FROM (SELECT * FROM Families WHERE IndividualID = 6 ORDER BY FamilyID)"))
        frm.Close()
    End Sub

    <Test>
    Public Sub MergeDuplicatesKeepsChosenFieldsAndFamilies()
        AddPerson(strFile, 12, "Carl", "Berg", "M", "1850-04-01")
        AddPerson(strFile, 13, "Kerstin", "Holm", "F")
        AddFamily(strFile, 20, 12, 13)
        ' Find stays open beside the main window while the duplicate is searched for.
        ClickItem(frmMainWindow.tsMain, "Find")
        Dim frm As New frmMergeDuplicates
        frm.Show()
        ' The parents of the person shown, 3, are filled in on the first side.
        Assert.AreEqual("Johan Berg (1820-)", frm.txtFather1.Text)
        Assert.AreEqual("Maja Ek (1822-)", frm.txtMother1.Text)
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 ' The timer waits until btnPerson2 has opened a modal search
                                 ' window; until then it does nothing.
                                 Dim frmFind As frmSearch = Application.OpenForms.OfType(Of frmSearch).FirstOrDefault(Function(x) x.Modal)
                                 If frmFind Is Nothing Then Return
                                 ' Stopped first so that no later tick can fill in the search
                                 ' again while it is running.
                                 tmr.Stop()
                                 frmFind.txtFirstName.Text = "Carl"
                                 frmFind.btnSearchPerson.PerformClick()
                                 ' The first hit for Carl is person 12; choosing it gives the
                                 ' merge form its duplicate.
                                 DoubleClick(frmFind.lvwPersons, 0)
                             End Sub
        tmr.Start()
        ' This click blocks until the search window closes, so the timer does the search.
        frm.btnPerson2.PerformClick()
        tmr.Dispose()
        Assert.AreEqual(12L, frm.lngDuplicate)
        ' Birth date is taken from person 12 and every other field from person 3.
        frm.rbBirthDate2.Checked = True
        frm.btnMerge.PerformClick()
        ' The first name stays Karl, and the birth date 1850-04-01 comes from person 12.
        Assert.AreEqual("Karl 1850-04-01", Scalar(strFile, "SELECT FirstName || ' ' || BirthDate FROM Individuals WHERE IndividualID = 3"))
        Assert.AreEqual(0L, Scalar(strFile, "SELECT COUNT(*) FROM Individuals WHERE IndividualID = 12"))
        ' Person 12's family 20 now holds person 3 in place of person 12, beside spouse 13.
        Assert.AreEqual(3L, Scalar(strFile, "SELECT IndividualID FROM Families WHERE FamilyID = 20 AND IndividualID <> 13"))
    End Sub

    <Test>
    Public Sub MergeDuplicatesWithThePersonItselfKeepsThePerson()
        Dim frm As New frmMergeDuplicates
        frm.Show()
        ' What picking Karl himself in the search does.
        frm.lngDuplicate = 3
        frm.GetInfo(strConn, 3, 2)
        frm.btnMerge.PerformClick()
        ' Person 3 still exists, is still a child in family 1 and is still a spouse in family 2.
        Assert.AreEqual("Karl 1 2", Scalar(strFile, "SELECT FirstName || ' ' || (SELECT FamilyID FROM Children WHERE IndividualID = 3) || ' ' || (SELECT FamilyID FROM Families WHERE IndividualID = 3) FROM Individuals WHERE IndividualID = 3"))
    End Sub

    <Test>
    Public Sub PersonsWithoutConnectionsListAndOpen()
        Dim frm As New frmSearchPersonsWithoutConnections
        frm.Show()
        frm.btnSearch.PerformClick()
        ' Only persons 6 and 7 have neither parents nor family.
        Assert.AreEqual("Per,Eva", Texts(frm.lvwPersonsWithoutConnections))
        Assert.AreEqual("Träffar: 2", frm.lblCount.Text)
        ' Index 1 is person 7, who becomes the main window's shown person.
        DoubleClick(frm.lvwPersonsWithoutConnections, 1)
        Assert.AreEqual(7L, frmMainWindow.lngProband)
        StringAssert.Contains("Eva Lund", frmMainWindow.lblProband.Text)
    End Sub

    <Test>
    Public Sub ChangeImageFolderMovesEveryPath()
        ' Windows rows and a row linked here, as the file dialog returns it.
        Exec(strFile, "INSERT INTO Images (IndividualID, SortOrder, ImageFile) VALUES (6, 1, 'C:\gamla\a.jpg'), (6, 2, 'C:\gamla\b.jpg'), (7, 1, '/tmp/foto/c.png')")
        Dim frm As New frmChangeImageFolderPath
        frm.Show()
        frm.txtFolder.Text = "/tmp/bilder"
        Assert.AreEqual("Bildmapp ändrad i databasen.", AnsweringYes(Sub() frm.btnChangePicturesFolder.PerformClick()))
        ' Every path keeps its file name and gets the new folder, whether the old one was written
        ' with backslashes or with slashes.
        Assert.AreEqual("/tmp/bilder/a.jpg,/tmp/bilder/b.jpg,/tmp/bilder/c.png", Scalar(strFile, "SELECT group_concat(ImageFile) FROM (SELECT * FROM Images ORDER BY ImageFile)"))
        frm.Close()
    End Sub

    <Test>
    Public Sub ChangeImageFolderThatFailsIsNotReportedDone()
        Exec(strFile, "INSERT INTO Images (IndividualID, SortOrder, ImageFile) VALUES (6, 1, 'C:\gamla\a.jpg')")
        Dim frm As New frmChangeImageFolderPath
        frm.Show()
        frm.txtFolder.Text = "/tmp/bilder"
        ' Another program is writing to the database, so the update fails when the wait runs out.
        Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & strFile), cmd As Mono.Data.Sqlite.SqliteCommand = cn.CreateCommand()
            cn.Open()
            ' BEGIN IMMEDIATE takes SQLite's write lock on this connection and keeps it until the
            ' Using block ends, so the form's update cannot write.
            cmd.CommandText = "BEGIN IMMEDIATE"
            cmd.ExecuteNonQuery()
            Dim lstTexts As List(Of String) = Answering(DialogResult.OK, Sub() frm.btnChangePicturesFolder.PerformClick())
            Assert.AreEqual(1, lstTexts.Count)
            ' Exactly one message is shown, and it is not the success message.
            Assert.AreNotEqual("Bildmapp ändrad i databasen.", lstTexts(0))
        End Using
        ' The path is unchanged, since the update did not get through.
        Assert.AreEqual("C:\gamla\a.jpg", Scalar(strFile, "SELECT ImageFile FROM Images"))
        frm.Close()
    End Sub

    <Test>
    Public Sub DeletePersonRemovesPersonAndLinksAndShowsFather()
        Exec(strFile, "INSERT INTO Soldiers (IndividualID, SortOrder, Regiment) VALUES (3, 1, 'Upplands regemente')")
        Exec(strFile, "INSERT INTO TagsIndividuals (TagID, IndividualID) VALUES (1, 3)")
        ' Deletes the shown person 3 after the confirmation, whose text names him.
        Assert.AreEqual("Är du säker på att du vill radera Karl Berg?", AnsweringYes(Sub() frmMainWindow.mnuDelete.PerformClick()))
        ' The person, his child and family rows, his soldier row and his tag link are all gone, so
        ' the sum is 0.
        Assert.AreEqual(0L, Scalar(strFile, "SELECT (SELECT COUNT(*) FROM Individuals WHERE IndividualID = 3) + (SELECT COUNT(*) FROM Children WHERE IndividualID = 3) + (SELECT COUNT(*) FROM Families WHERE IndividualID = 3) + (SELECT COUNT(*) FROM Soldiers) + (SELECT COUNT(*) FROM TagsIndividuals)"))
        ' Family 2 keeps spouse 4 and child 5 without person 3.
        Assert.AreEqual("4:5", Scalar(strFile, "SELECT CAST(f.IndividualID AS INTEGER) || ':' || CAST(c.IndividualID AS INTEGER) FROM Families f, Children c WHERE f.FamilyID = 2 AND c.FamilyID = 2"))
        ' After the delete, the father, person 1, becomes the shown person.
        Assert.AreEqual(1L, frmMainWindow.lngProband)
        StringAssert.Contains("Johan Berg", frmMainWindow.lblProband.Text)
    End Sub
End Class
