Imports System.Reflection

''' <summary>
''' Adding persons through frmNewPerson, each started from the main window as a user starts it, with
''' the rows checked in the database and the result checked in the main window.
''' </summary>
<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class NewPersonTests
    Private strFile As String
    Private frm As frmMain

    <SetUp>
    Public Sub OpenDatabase()
        strFile = NewDatabase()
    End Sub

    <TearDown>
    Public Sub CloseWindows()
        ' Setting the My.Forms default instance to Nothing makes the next access create a new
        ' frmNewPerson, so no test sees another test's form.
        Global.Genealogen.My.MyProject.Forms.frmNewPerson = Nothing
        ' Only tests that called StartMain have a main window to close.
        If frm IsNot Nothing Then CloseMainWindow()
        frm = Nothing
    End Sub

    ''' <summary>Starts the main window on the test database, showing its start person (0 = none).</summary>
    Private Sub StartMain(Optional lngStart As Long = 0)
        frm = StartMainWindow(strFile, lngStart)
    End Sub

    Private ReadOnly Property NewPerson As frmNewPerson
        Get
            ' The default instance is read on every access, so after TearDown resets it the
            ' property returns the new form.
            Return Global.Genealogen.My.MyProject.Forms.frmNewPerson
        End Get
    End Property

    Private Function Count(strSql As String, ParamArray values() As Object) As Integer
        ' The SQL is prefixed with "SELECT COUNT(*) FROM", so callers pass a table name and an
        ' optional WHERE clause with ? placeholders. SQLite returns COUNT as a 64-bit value, hence
        ' CInt.
        Return CInt(Scalar(strFile, "SELECT COUNT(*) FROM " & strSql, values))
    End Function

    <Test>
    Public Sub NewPersonWithoutRelationBecomesStartPerson()
        ' No start person, so the new person is not related to anyone.
        StartMain()
        ClickItem(frm.tsInput, "New")
        NewPerson.txtFirstName.Text = "Anna"
        NewPerson.txtLastName.Text = "Berg"
        NewPerson.optFemale.Checked = True
        NewPerson.txtBirthDate.Text = "1850-03-05"
        NewPerson.txtComment.Text = "Piga"
        ClickItem(NewPerson.tsMain, "Save")

        ' The database is empty, so the first saved person gets id 1.
        Assert.AreEqual(1, Count("Individuals WHERE IndividualID = 1 AND FirstName = 'Anna' AND Gender = 'F' AND BirthDate = '1850-03-05'"))
        Assert.AreEqual("1", Scalar(strFile, "SELECT SettingValue FROM Settings WHERE Setting = 'StartUp'"))
        Assert.AreEqual("Piga", Scalar(strFile, "SELECT Description FROM Notes WHERE IndividualID = 1"))
        ' The three counts are summed: a person saved without a relation creates no family, child
        ' or source row.
        Assert.AreEqual(0, Count("Families") + Count("Children") + Count("Sources"))
        StringAssert.Contains("Anna Berg", frm.lblProband.Text)
    End Sub

    <Test>
    Public Sub FatherAndMotherJoinOneFamilyWithTagsAndLineage()
        AddPerson(strFile, 1, "Erik", "Berg", "M", "1880-01-01")
        Exec(strFile, "INSERT INTO Lineage (IndividualID) VALUES (1)")
        Exec(strFile, "INSERT INTO Tags (TagID, Description) VALUES (1, 'Uppsala')")
        Exec(strFile, "INSERT INTO TagsIndividuals (TagID, IndividualID) VALUES (1, 1)")
        StartMain(1)

        ClickItem(frm.tsInput, "Father")
        Assert.IsTrue(NewPerson.optMale.Checked)
        NewPerson.txtFirstName.Text = "Karl"
        NewPerson.tabMain.SelectedTab = NewPerson.Tags
        NewPerson.lvwTags.Items(0).Checked = True
        ClickItem(NewPerson.tsMain, "Save")
        ClickItem(frm.tsInput, "Mother")
        NewPerson.txtFirstName.Text = "Maria"
        NewPerson.txtLastName.Text = "Lind"
        ClickItem(NewPerson.tsMain, "Save")

        ' Both parents must join the single family in which the proband is a child, so that family
        ' has two rows, for ids 2 and 3.
        Dim intFamily As Integer = CInt(Scalar(strFile, "SELECT FamilyID FROM Children WHERE IndividualID = 1"))
        Assert.AreEqual(2, Count("Families WHERE FamilyID = ? AND IndividualID IN (2, 3)", intFamily))
        Assert.AreEqual(1, Count("TagsIndividuals WHERE TagID = 1 AND IndividualID = 2"))
        Assert.AreEqual(3, Count("Lineage"))
        StringAssert.Contains("Karl", frm.lblFar.Text)
        StringAssert.Contains("Maria Lind", frm.lblMor.Text)
    End Sub

    <Test>
    Public Sub SpouseWithMarriageData()
        AddPerson(strFile, 1, "Erik", "Berg", "M", "1850-01-01")
        StartMain(1)

        ClickItem(frm.tsInput, "Spouse")
        Assert.IsTrue(NewPerson.optFemale.Checked)
        NewPerson.txtFirstName.Text = "Maria"
        NewPerson.txtLastName.Text = "Lind"
        NewPerson.txtWeddingDate.Text = "1875-06-01"
        NewPerson.cboWeddingDate.Text = "Cirka"
        NewPerson.txtWeddingPlace.Text = "Uppsala"
        NewPerson.txtWeddingText.Text = "Lysning i kyrkan"
        ClickItem(NewPerson.tsMain, "Save")

        ' The new spouse is id 2, so the new family is found through her row in Families.
        Dim intFamily As Integer = CInt(Scalar(strFile, "SELECT FamilyID FROM Families WHERE IndividualID = 2"))
        Assert.AreEqual(1, Count("Families WHERE FamilyID = ? AND IndividualID = 1", intFamily))
        Assert.AreEqual(1, Count("Marriages WHERE FamilyID = ? AND MarriageDate = '1875-06-01 Cirka' AND MarriagePlace = 'Uppsala'", intFamily))
        Assert.AreEqual("Lysning i kyrkan", Scalar(strFile, "SELECT Description FROM MarriageNotes WHERE FamilyID = ?", intFamily))
        ' In the family list, the spouse is the first row.
        Assert.AreEqual("Maria Lind", frm.lvwFamily.Items(0).Text)
    End Sub

    <Test>
    Public Sub SonWithSpouseAndDaughterWithUnknownParent()
        AddPerson(strFile, 1, "Erik", "Berg", "M", "1850-01-01")
        AddPerson(strFile, 2, "Maria", "Lind", "F", "1852-01-01")
        AddFamily(strFile, 1, 1, 2)
        ' For Maria this is her second family.
        Exec(strFile, "UPDATE Families SET SortOrder = 2 WHERE IndividualID = 2")
        StartMain(1)

        ' The menu item is clicked directly, and DoEvents lets the new-person form show before its
        ' fields are set.
        frm.mnuAddSon.PerformClick()
        Application.DoEvents()
        NewPerson.txtFirstName.Text = "Nils"
        ' Save stays disabled until a row in lvwParents is selected.
        Assert.IsFalse(NewPerson.tsMain.Items("Save").Enabled)
        NewPerson.lvwParents.Items(0).Selected = True
        ClickItem(NewPerson.tsMain, "Save")
        ClickItem(frm.tsInput, "Daughter")
        NewPerson.txtFirstName.Text = "Stina"
        NewPerson.lvwParents.Items(1).Selected = True
        ClickItem(NewPerson.tsMain, "Save")

        Assert.AreEqual(1, Count("Children WHERE FamilyID = 1 AND IndividualID = 3"))
        ' The son takes the father's last name and gets gender M from the Son choice.
        Assert.AreEqual(1, Count("Individuals WHERE IndividualID = 3 AND Gender = 'M' AND LastName = 'Berg'"))
        ' The daughter's new family lists the father as his second family, after family 1.
        Dim intFamily As Integer = CInt(Scalar(strFile, "SELECT FamilyID FROM Children WHERE IndividualID = 4"))
        Assert.AreEqual(2, Scalar(strFile, "SELECT SortOrder FROM Families WHERE FamilyID = ? AND IndividualID = 1", intFamily))
        Assert.AreEqual(1, Count("Families WHERE FamilyID = ?", intFamily))
        Dim lstNames = frm.lvwFamily.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList()
        CollectionAssert.IsSubsetOf({"Nils Berg", "Stina Berg"}, lstNames)
    End Sub

    <Test>
    Public Sub ExistingPersonLinkedAsFather()
        AddPerson(strFile, 1, "Erik", "Berg", "M", "1880-01-01")
        AddPerson(strFile, 2, "Karl", "Berg", "M", "1850-01-01")
        StartMain(1)

        ClickItem(frm.tsInput, "Father")
        ' Choosing an existing person makes the search group gbMain visible in place of new-person
        ' entry.
        NewPerson.rbExistingPerson.Checked = True
        Assert.IsTrue(NewPerson.gbMain.Visible)
        NewPerson.txtSearchFirstName.Text = "Karl"
        NewPerson.btnSearch.PerformClick()
        ' The first search hit is Karl, id 2, who is linked as father.
        NewPerson.lvwSearch.Items(0).Selected = True
        ClickItem(NewPerson.tsMain, "Save")

        ' Linking an existing person adds no row, so there are still two individuals.
        Assert.AreEqual(2, Count("Individuals"))
        Dim intFamily As Integer = CInt(Scalar(strFile, "SELECT FamilyID FROM Children WHERE IndividualID = 1"))
        Assert.AreEqual(1, Count("Families WHERE FamilyID = ? AND IndividualID = 2", intFamily))
        StringAssert.Contains("Karl Berg", frm.lblFar.Text)
    End Sub

    <Test>
    Public Sub CloneChildFromFamilyMenu()
        AddPerson(strFile, 1, "Erik", "Berg", "M", "1850-01-01")
        AddPerson(strFile, 2, "Maria", "Lind", "F", "1852-01-01")
        AddPerson(strFile, 3, "Nils", "Berg", "M", "1880-05-05")
        Exec(strFile, "UPDATE Individuals SET BirthPlace = 'Uppsala' WHERE IndividualID = 3")
        AddFamily(strFile, 1, 1, 2, 3)
        StartMain(1)

        Dim lviChild As ListViewItem = frm.lvwFamily.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Nils Berg")
        lviChild.Selected = True
        ' A right-button MouseUp on the selected child row opens the cmsFamily menu, whose Clone
        ' item is then clicked.
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.lvwFamily, {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
        Application.DoEvents()
        ClickItem(frm.cmsFamily, "Clone")
        ' Clone copies the child's first name and birth place into the new form.
        Assert.AreEqual("Nils", NewPerson.txtFirstName.Text)
        Assert.AreEqual("Uppsala", NewPerson.txtBirthPlace.Text)
        NewPerson.txtFirstName.Text = "Per"
        NewPerson.lvwParents.Items(0).Selected = True
        ClickItem(NewPerson.tsMain, "Save")

        ' The clone becomes id 4 and keeps the copied last name and birth place.
        Assert.AreEqual(1, Count("Individuals WHERE IndividualID = 4 AND FirstName = 'Per' AND LastName = 'Berg' AND BirthPlace = 'Uppsala'"))
        Assert.AreEqual(1, Count("Children WHERE FamilyID = 1 AND IndividualID = 4"))
        Assert.IsTrue(frm.lvwFamily.Items.Cast(Of ListViewItem).Any(Function(i) i.Text = "Per Berg"))
    End Sub

    ''' <summary>Fills a new person from the toolbar item, saves with every question answered No and returns the questions.</summary>
    Private Function SaveAnsweringNo(strItem As String, strFirst As String, strLast As String, strBirth As String, Optional strDeath As String = "") As List(Of String)
        ClickItem(frm.tsInput, strItem)
        NewPerson.txtFirstName.Text = strFirst
        NewPerson.txtLastName.Text = strLast
        NewPerson.txtBirthDate.Text = strBirth
        NewPerson.txtDeathDate.Text = strDeath
        ' When the list has rows, as it does for Son, the first family is chosen so that Save is
        ' enabled.
        If NewPerson.lvwParents.Items.Count > 0 Then NewPerson.lvwParents.Items(0).Selected = True
        ' Every question is answered No, which cancels the save. Messages that are not questions
        ' are answered OK, and all texts are returned.
        Return Answering(DialogResult.No, Sub() ClickItem(NewPerson.tsMain, "Save"))
    End Function

    <Test>
    Public Sub SaveAsksAboutDuplicate()
        AddPerson(strFile, 1, "Anna", "Berg", "F", "1850-03-05")
        StartMain(1)
        Dim lstTexts = SaveAnsweringNo("New", "Anna", "Berg", "1850-03-05")
        ' Single also proves that exactly one message was shown.
        StringAssert.StartsWith("Det finns personer med liknande uppgifter", lstTexts.Single())
        ' Answering No to the duplicate question leaves only the seeded person.
        Assert.AreEqual(1, Count("Individuals"))
    End Sub

    <Test>
    Public Sub SaveAsksAboutDeathBeforeBirth()
        StartMain()
        Dim lstTexts = SaveAnsweringNo("New", "Anna", "Berg", "1900-01-01", "1890-01-01")
        ' Death in 1890 comes before birth in 1900.
        StringAssert.StartsWith("Födelsedatumet måste komma före", lstTexts.Single())
        Assert.AreEqual(0, Count("Individuals"))
    End Sub

    <Test>
    Public Sub SaveAsksWhenSonIsNotSixteenYearsYounger()
        AddPerson(strFile, 1, "Erik", "Berg", "M", "1850-01-01")
        StartMain(1)
        Dim lstTexts = SaveAnsweringNo("Son", "Nils", "Berg", "1860-01-01")
        ' The son, born 1860, is only 10 years younger than the father, born 1850.
        StringAssert.StartsWith("Det skiljer mindre än 16 år", lstTexts.Single())
        Assert.AreEqual(1, Count("Individuals"))
    End Sub

    <Test>
    Public Sub SaveAsksWhenFatherIsNotSixteenYearsOlder()
        AddPerson(strFile, 1, "Erik", "Berg", "M", "1850-01-01")
        StartMain(1)
        ' The new father, born 1840, is only 10 years older than the proband, born 1850.
        Dim lstTexts = SaveAnsweringNo("Father", "Karl", "Berg", "1840-01-01")
        StringAssert.StartsWith("Det skiljer mindre än 16 år", lstTexts.Single())
        Assert.AreEqual(1, Count("Individuals"))
    End Sub

    <Test>
    Public Sub SaveAsksWhenChildIsBornAfterParentsDeath()
        AddPerson(strFile, 1, "Erik", "Berg", "M", "1850-01-01")
        Exec(strFile, "UPDATE Individuals SET DeathDate = '1880-01-01' WHERE IndividualID = 1")
        StartMain(1)
        ' The son, born 1890, comes after the father's death in 1880.
        Dim lstTexts = SaveAnsweringNo("Son", "Nils", "Berg", "1890-01-01")
        StringAssert.StartsWith("Barnets födelsedatum är efter förälderns dödsdatum", lstTexts.Single())
        ' The new father died before the proband was born.
        lstTexts = SaveAnsweringNo("Father", "Karl", "Berg", "1800-01-01", "1840-01-01")
        StringAssert.StartsWith("Barnets födelsedatum är efter förälderns dödsdatum", lstTexts.Single())
        Assert.AreEqual(1, Count("Individuals"))
    End Sub

    <Test>
    Public Sub SaveRefusesSpouseOfSameSex()
        AddPerson(strFile, 1, "Erik", "Berg", "M", "1850-01-01")
        StartMain(1)
        ClickItem(frm.tsInput, "Spouse")
        NewPerson.txtFirstName.Text = "Karl"
        NewPerson.optMale.Checked = True
        ' The same-sex refusal is answered OK, and the count shows that nothing was saved.
        Dim lstTexts = Answering(DialogResult.OK, Sub() ClickItem(NewPerson.tsMain, "Save"))
        StringAssert.StartsWith("Gemålet måste vara av motsatt kön", lstTexts.Single())
        Assert.AreEqual(1, Count("Individuals"))
    End Sub
End Class
