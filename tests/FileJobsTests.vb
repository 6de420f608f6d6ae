Imports System.Reflection

''' <summary>
''' The file and report jobs of the main window: recent files and Settings.xml, own line, the two
''' print books, settings, help, GEDCOM export and import, and the conversion of an old-format
''' database (frmImport and modImport). The family: Nils Berg (1) and
''' Karin Ek (2) with son Olof (3); Olof and Anna Dal (4) with son Erik (5), who has no family.
''' </summary>
<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class FileJobsTests
    ''' <summary>
    ''' Settings.xml sits in the program folder, so every test that writes it shares one file, and
    ''' tests that change settings put the old values back.
    ''' </summary>
    Private ReadOnly strXml As String = Global.Genealogen.My.MyProject.Application.Info.DirectoryPath & "\Settings.xml"

    ''' <summary>
    ''' Builds three generations: Nils and Karin, then Olof and Anna, then Erik. Karin's date
    ''' carries the Cirka qualifier that the ancestors book prints.
    ''' </summary>
    Private Function FamilyDatabase() As String
        Dim strFile As String = NewDatabase()
        AddPerson(strFile, 1, "Nils", "Berg", "M", "1820-05-01")
        AddPerson(strFile, 2, "Karin", "Ek", "F", "1825 Cirka")
        AddPerson(strFile, 3, "Olof", "Berg", "M", "1850-10-03")
        AddPerson(strFile, 4, "Anna", "Dal", "F", "1852")
        AddPerson(strFile, 5, "Erik", "Berg", "M", "1880")
        AddFamily(strFile, 1, 1, 2, 3)
        AddFamily(strFile, 2, 3, 4, 5)
        Return strFile
    End Function

    ''' <summary>Starts the main window on the family's database at the given person.</summary>
    Private Function StartAt(strFile As String, lngPerson As Long) As frmMain
        ' The start person and the settings are written before the window starts; strConn is then
        ' set before GetProband so that the person is read from this test's database.
        SetStartPerson(strFile, lngPerson)
        modXML.WriteXML(strXml)
        Dim frm As frmMain = StartMainWindow()
        ' Settings.xml beside the exe is shared with other test runs, so the database is set again.
        Settings.Database = strFile
        frm.strConn = ConnStr(strFile)
        frm.GetProband(lngPerson)
        Return frm
    End Function

    Private Function Occurrences(strText As String, strPart As String) As Integer
        ' Counts non-overlapping occurrences from the length lost when each one is removed. In
        ' abab, removing ab drops 4 characters, and 4 \ 2 gives 2. strPart must not be empty,
        ' since integer division by zero throws.
        Return (strText.Length - strText.Replace(strPart, "").Length) \ strPart.Length
    End Function

    <Test>
    Public Sub RecentFilesAndDatabaseAreKeptInSettingsXml()
        Try
            Settings.MRU = Nothing
            For Each strFile In {"a.mdb", "b.mdb", "c.mdb", "d.mdb", "e.mdb"}
                ' Each call puts its file first, and the list keeps four entries, so after e.mdb
                ' the oldest, a.mdb, has dropped out.
                modMRU.UpdateMRU(strFile)
            Next
            Settings.Database = "e.mdb"
            modXML.WriteXML(strXml)
            ' Both values are cleared in memory, so whatever is read afterwards can only come from
            ' the XML file.
            Settings.MRU.Clear()
            Settings.Database = ""
            modXML.ReadAllXML(strXml)
            ' GetMRU fills the default main window's four menu items from the list that was read
            ' back.
            modMRU.GetMRU()
            Assert.AreEqual("e.mdb", Settings.Database)
            Dim frm As frmMain = Global.Genealogen.My.MyProject.Forms.frmMain
            ' Newest first; the oldest, a.mdb, has gone.
            Assert.AreEqual({"e.mdb", "d.mdb", "c.mdb", "b.mdb"}, {frm.mnuMRU1.Text, frm.mnuMRU2.Text, frm.mnuMRU3.Text, frm.mnuMRU4.Text})
        Finally
            ' Dropping the default frmMain instance used by GetMRU makes later tests start with a
            ' new one.
            Global.Genealogen.My.MyProject.Forms.frmMain = Nothing
        End Try
    End Sub

    <Test>
    Public Sub OpenDatabaseCancelledKeepsTheOpenOne()
        Dim strOther As String = FamilyDatabase()
        Dim strFile As String = FamilyDatabase()
        Dim frm As frmMain = StartMainWindow(strFile, 3)
        Try
            ' The dialog still holds the file chosen in it the time before.
            frm.ofd.FileName = strOther
            ' Answering is given Cancel for the dialog that the Open click brings up.
            Answering(DialogResult.Cancel, Sub() ClickItem(frm.tsMain, "Open"))
            Assert.AreEqual(strFile, frm.ssMain.Items(0).Text)
            Assert.AreEqual(strFile, Settings.Database)
        Finally
            CloseMainWindow()
        End Try
    End Sub

    <Test>
    Public Sub OwnLineIsWrittenAndItsChildShownBold()
        Dim strFile As String = FamilyDatabase()
        Dim frm As frmMain = StartAt(strFile, 5)
        Try
            Using frmLine As New frmLineage
                ' Run calls the form's member by its name; Anlinje is given the connection and
                ' Erik's id.
                Run(frmLine, "Anlinje", frm.strConn, 5L)
            End Using
            ' All five persons are Erik or his ancestors: his parents Olof and Anna, and Olof's
            ' parents Nils and Karin. Anna has no parents in the database.
            Assert.AreEqual(5L, Scalar(strFile, "SELECT COUNT(*) FROM Lineage"))
            ' On Olof's page Erik is listed as his child, and a child on the line is drawn in
            ' bold.
            frm.GetProband(3)
            Dim lvi As ListViewItem = frm.lvwFamily.Items.Cast(Of ListViewItem).First(Function(x) x.Text.Trim = "Erik Berg")
            Assert.IsTrue(lvi.Font.Bold)
        Finally
            CloseMainWindow()
        End Try
    End Sub

    <Test>
    Public Sub PrintBooksOfDescendantsAndAncestorsAreBuilt()
        Dim strConn As String = ConnStr(FamilyDatabase())
        Using frm As New frmPrint
            Dim strBook As String = Run(frm, "CreateBookDescendants", strConn, 1L, "Ättlingar till Nils Berg")
            StringAssert.Contains("<h1>Ättlingar till Nils Berg</h1>", strBook)
            ' Olof, listed as Nils's child, is referred to table 2, which holds his own family.
            ' Erik has no family, so his line ends with a break and no reference.
            StringAssert.Contains("Olof Berg, född 1850-10-03, <strong>tabell 2</strong>", strBook)
            StringAssert.Contains("<strong>Tabell 2</strong>", strBook)
            StringAssert.Contains("Erik Berg, född 1880<br>", strBook)
            ' A person without a family gets a table of his own.
            StringAssert.Contains("<strong>Tabell 1</strong>", Run(frm, "CreateBookDescendants", strConn, 5L, "Erik"))
            strBook = Run(frm, "CreateBookAncestors", strConn, "Anor till Erik Berg", 5L, 10D)
            ' Nils is Erik's father's father, so he comes under the Farfar heading.
            StringAssert.Contains("<p><strong>Farfar</strong></p><p>Nils Berg</p>", strBook)
            ' Karin's stored 1825 Cirka is printed with the qualifier before the year, in lower
            ' case.
            StringAssert.Contains("<p>Född cirka 1825</p>", strBook)
        End Using
    End Sub

    <Test>
    Public Sub PrintBookRefersAChildListedAgainToItsOwnTable()
        ' Olof is also listed in Nils's family with Lisa and in a family of Nils alone.
        Dim strFile As String = FamilyDatabase()
        AddPerson(strFile, 6, "Lisa", "Holm", "F", "1830")
        AddFamily(strFile, 3, 1, 6, 3)
        ' Id 0 in the second partner's place makes a family of Nils without a partner.
        AddFamily(strFile, 4, 1, 0, 3)
        Using frm As New frmPrint
            Dim strBook As String = Run(frm, "CreateBookDescendants", ConnStr(strFile), 1L, "Ättlingar till Nils Berg")
            ' Olof is Nils's child in families 1, 3 and 4. Each listing points to table 2, and no
            ' further table is made for him.
            Assert.AreEqual(3, Occurrences(strBook, "Olof Berg, född 1850-10-03, <strong>tabell 2</strong>"))
            StringAssert.DoesNotContain("tabell 3", strBook)
        End Using
    End Sub

    <Test>
    Public Sub PrintBookListsOnlyChildrenOfAFamilyWithoutPartnerAsSuch()
        ' Nils also has son Per in a family of his own.
        Dim strFile As String = FamilyDatabase()
        AddPerson(strFile, 7, "Per", "Berg", "M", "1860")
        AddFamily(strFile, 3, 1, 0, 7)
        Using frm As New frmPrint
            Dim strBook As String = Run(frm, "CreateBookDescendants", ConnStr(strFile), 1L, "Ättlingar till Nils Berg")
            ' Takes the text from the unknown-partner heading to the end of its paragraph. IndexOf
            ' returns -1 when the heading is missing, and Substring then throws, so the heading
            ' must be in the book.
            Dim strUnknown As String = strBook.Substring(strBook.IndexOf("Barn med okänd partner:"))
            strUnknown = strUnknown.Substring(0, strUnknown.IndexOf("</p>"))
            StringAssert.Contains("Per Berg, född 1860", strUnknown)
            StringAssert.DoesNotContain("Olof", strUnknown)
            ' Only the partnerless family's children go under that heading, so Olof, whose family
            ' 1 has Karin, appears once.
            Assert.AreEqual(1, Occurrences(strBook, "Olof Berg, född 1850-10-03, <strong>tabell 2</strong>"))
        End Using
    End Sub

    <Test>
    Public Sub PrintBookOfAPersonNotInTheDatabaseIsBuiltWithoutError()
        ' A new database has no persons, so the main window's proband is 0.
        Dim strConn As String = ConnStr(NewDatabase())
        Dim strBook As String = ""
        Using frm As New frmPrint
            ' The call runs under Answering so that a message box about the missing person would
            ' be caught; the empty list shows that none came up.
            Dim lstTexts As List(Of String) = Answering(DialogResult.OK, Sub() strBook = Run(frm, "CreateBookDescendants", strConn, 0L, "Ättlingar till"))
            Assert.IsEmpty(lstTexts)
        End Using
        ' Person 0 has no row, yet the book is still closed off as a full page.
        StringAssert.EndsWith("</body></html>", strBook)
    End Sub

    <Test>
    Public Sub SettingsAreAppliedToMainWindowAndKept()
        Dim frm As frmMain = StartAt(FamilyDatabase(), 3)
        ' The four settings are kept here and written back in Finally, since OK saves them to the
        ' shared Settings.xml.
        Dim clrProband As Color = Settings.BackgroundColorProband
        Dim bolDoubleClick As Boolean = Settings.NavigateDoubleClick
        Dim bolSiblings As Boolean = Settings.ShowSiblings
        Dim strUnknown As String = Settings.UnknownParent
        Try
            Dim frmSet As New frmSettings
            frmSet.Show()
            frmSet.btnBackgroundColorProband.BackColor = Color.Khaki
            ' Choosing the single-click option is what turns NavigateDoubleClick off.
            frmSet.rbClick.Checked = True
            frmSet.chkShowSiblings.Checked = True
            frmSet.txtUnknownParent.Text = "Okänd"
            ' OK applies the settings to the open main window and writes them to Settings.xml, and
            ' the assertions below check both.
            frmSet.btnOK.PerformClick()
            Assert.AreEqual(Color.Khaki.ToArgb, frm.lblProband.BackColor.ToArgb)
            Assert.IsTrue(frm.pnlSiblings.Visible)
            Assert.IsFalse(Settings.NavigateDoubleClick)
            StringAssert.Contains("<UnknownParent>Okänd</UnknownParent>", File.ReadAllText(strXml))
        Finally
            Settings.BackgroundColorProband = clrProband
            Settings.NavigateDoubleClick = bolDoubleClick
            Settings.ShowSiblings = bolSiblings
            Settings.UnknownParent = strUnknown
            ' Save after restoring writes the old values over those that OK wrote.
            Settings.Save()
            CloseMainWindow()
        End Try
    End Sub

    <Test>
    Public Sub HelpClosesAndLeavesMainWindowEnabled()
        Dim frm As frmMain = StartAt(FamilyDatabase(), 3)
        Try
            Dim frmHlp As frmHelp = Global.Genealogen.My.MyProject.Forms.frmHelp
            ' ShowDialog blocks until the help window closes. A 300 ms forms timer, ticking inside
            ' the dialog's message loop on this thread, clicks Exit; without it the test would not
            ' return.
            Dim tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, Sub()
                                     tmr.Stop()
                                     Run(frmHlp, "tsHelp_ItemClicked", frmHlp.tsHelp, New ToolStripItemClickedEventArgs(frmHlp.tsHelp.Items("Exit")))
                                 End Sub
            tmr.Start()
            frmHlp.ShowDialog()
            ' Closing a form shown with ShowDialog does not dispose it, so this checks that Exit
            ' disposes the dialog.
            Assert.IsTrue(frmHlp.IsDisposed)
            Assert.IsTrue(frm.Enabled)
        Finally
            CloseMainWindow()
        End Try
    End Sub

    <Test>
    Public Sub ImportedMarriageWithoutDivorceHasNoDivorceDate()
        Dim strGed As String = Path.Combine(Path.GetTempPath(), "gen_" & Guid.NewGuid().ToString("N") & ".ged")
        ' The family has a MARR event with a date and no DIV record.
        File.WriteAllLines(strGed, {"0 HEAD", "0 @I1@ INDI", "1 SEX M", "0 @I2@ INDI", "1 SEX F",
                                    "0 @F1@ FAM", "1 HUSB @I1@", "1 WIFE @I2@", "1 MARR", "2 DATE 24 JUN 1848", "0 TRLR"})
        Dim strFile As String = NewDatabase()
        modGedcom.ImportGedcom(strGed, strFile)
        ' The GEDCOM date 24 JUN 1848 is stored as 1848-06-24.
        Assert.AreEqual("1848-06-24", Scalar(strFile, "SELECT MarriageDate FROM Marriages WHERE FamilyID = 1"))
        ' With no divorce the column must be NULL, not an empty string or a date.
        Assert.IsInstanceOf(Of DBNull)(Scalar(strFile, "SELECT DivorceDate FROM Marriages WHERE FamilyID = 1"))
    End Sub

    <Test>
    Public Sub NoteKeepsItsEmptyLineThroughExportAndImport()
        Dim strFile As String = FamilyDatabase()
        ' The two line breaks leave an empty second line that must survive export and import.
        Dim strNote As String = "Första raden" & vbCrLf & vbCrLf & "Tredje raden"
        Exec(strFile, "INSERT INTO Notes (IndividualID, Description) VALUES (3, ?)", strNote)
        Dim strGed As String = Path.ChangeExtension(strFile, ".ged")
        modGedcom.ExportToGedcom(ConnStr(strFile), strGed)
        Dim strFile2 As String = NewDatabase()
        modGedcom.ImportGedcom(strGed, strFile2)
        Assert.AreEqual(strNote, Scalar(strFile2, "SELECT Description FROM Notes WHERE IndividualID = 3"))
    End Sub

    <Test>
    Public Sub ExportOfDatabaseWithUpperCaseExtensionKeepsTheDatabase()
        ' The upper-case .MDB extension is the case under test; Path.ChangeExtension replaces it
        ' whatever its case, giving the .ged name checked below.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "gen_" & Guid.NewGuid().ToString("N") & ".MDB")
        modDatabase.CreateDatabase(strFile, 5)
        Settings.Database = strFile
        AddPerson(strFile, 1, "Nils", "Berg", "M", "1820-05-01")
        StartMainWindow(strFile, 1)
        Try
            Dim frmExp As frmExport = Global.Genealogen.My.MyProject.Forms.frmExport
            frmExp.Show()
            ' An empty list of answered texts means the export showed no message.
            Dim lstTexts As List(Of String) = Answering(DialogResult.OK, Sub() frmExp.btnExport.PerformClick())
            frmExp.btnClose.PerformClick()
            Assert.IsEmpty(lstTexts)
            ' The database must still hold its one person after the GEDCOM file is written next to
            ' it.
            Assert.AreEqual(1L, Scalar(strFile, "SELECT COUNT(*) FROM Individuals"))
            Assert.Contains("0 @I1@ INDI", File.ReadAllLines(Path.ChangeExtension(strFile, ".ged")))
        Finally
            CloseMainWindow()
        End Try
    End Sub

    <Test>
    Public Sub ImportToNewDatabaseAnsweredNoKeepsTheExistingOne()
        Dim strName As String = "gen_" & Guid.NewGuid().ToString("N")
        Dim strGed As String = Path.Combine(Path.GetTempPath(), strName & ".ged")
        File.WriteAllLines(strGed, {"0 HEAD", "0 @I1@ INDI", "1 NAME Per /Ek/", "1 SEX M", "0 TRLR"})
        ' The import names its new database after the GEDCOM file, in the program folder.
        Dim strFile As String = Path.Combine(Application.StartupPath, strName & ".mdb")
        modDatabase.CreateDatabase(strFile, 5)
        AddPerson(strFile, 1, "Nils", "Berg", "M", "1820-05-01")
        Try
            Dim frmImp As frmImport = Global.Genealogen.My.MyProject.Forms.frmImport
            frmImp.Show()
            frmImp.rbImportGedcom.Checked = True
            frmImp.rbImportToNewDatabase.Checked = True
            ' The file is given through the label that shows the chosen file.
            frmImp.lblFile.Text = strGed
            ' Exactly one message is expected, answered No; the texts are printed if the count
            ' differs.
            Dim lstTexts As List(Of String) = Answering(DialogResult.No, Sub() frmImp.btnStart.PerformClick())
            Assert.AreEqual(1, lstTexts.Count, String.Join(" | ", lstTexts))
            ' Start stays usable after the import is refused.
            Assert.IsTrue(frmImp.btnStart.Enabled)
            frmImp.btnClose.PerformClick()
            Assert.AreEqual(1L, Scalar(strFile, "SELECT COUNT(*) FROM Individuals"))
            Assert.AreEqual("Nils", Scalar(strFile, "SELECT FirstName FROM Individuals"))
        Finally
            ' This database lies in the program folder, not the temp folder, so it is removed
            ' here.
            File.Delete(strFile)
        End Try
    End Sub

    <Test>
    Public Sub ConvertedOldDatabaseKeepsPlacesNotesAndColumnNames()
        ' An old-format database: Personer with address and parish, a hemman table without a sort
        ' order column, and Notis with occupation and title notes beside other notes.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "gen_" & Guid.NewGuid().ToString("N") & ".mdb")
        ' Only the columns the conversion reads are created. Nils has a parish but no address,
        ' Karin has both, and Nils has a death address only.
        Exec(strFile, "CREATE TABLE Personer (Personnr int, Förnamn nvarchar(50), Adress nvarchar(50), Församling nvarchar(200), DödAdress nvarchar(50), DödFörsamling nvarchar(200), Occupation nvarchar(100), Title nvarchar(100))")
        Exec(strFile, "INSERT INTO Personer (Personnr, Förnamn, Adress, Församling, DödAdress, DödFörsamling) VALUES (1, 'Nils', '', 'Uppsala', 'Byn', '')")
        Exec(strFile, "INSERT INTO Personer (Personnr, Förnamn, Adress, Församling) VALUES (2, 'Karin', 'Storgatan 1', 'Uppsala')")
        Exec(strFile, "CREATE TABLE Sockenhemman (Personnr int, Gård nvarchar(50))")
        Exec(strFile, "CREATE TABLE Notis (Personnr int, Notis nvarchar(200))")
        ' Two notes carry the Yrke: and Titel: prefixes; the other two only begin with similar
        ' words and must stay notes.
        For Each strNote In {"Yrke: Bonde", "Yrkesskolan i Uppsala 1838", "Titel: Länsman", "Titeln köpt 1860"}
            Exec(strFile, "INSERT INTO Notis (Personnr, Notis) VALUES (1, ?)", strNote)
        Next
        Dim strConn As String = ConnStr(strFile)
        Dim lstTexts As List(Of String)
        Using frm As New frmImport
            ' The steps in ConvertDatabase's order.
            lstTexts = Answering(DialogResult.OK, Sub()
                                                      Assert.IsTrue(CBool(Run(frm, "MergeLocations", strConn)))
                                                      Run(frm, "DeleteColumns", strConn)
                                                      modImport.RenameColumns(strConn)
                                                      Run(frm, "GetOccupations", strConn)
                                                      Run(frm, "GetTitles", strConn)
                                                  End Sub)
        End Using
        Assert.IsEmpty(lstTexts)
        ' Address and parish are joined with a comma, and an empty part is left out. Nils's empty
        ' address gives Uppsala, and his death address alone gives Byn.
        Assert.AreEqual("Uppsala", Scalar(strFile, "SELECT BirthPlace FROM Personer WHERE IndividualID = 1"))
        Assert.AreEqual("Byn", Scalar(strFile, "SELECT DeathPlace FROM Personer WHERE IndividualID = 1"))
        Assert.AreEqual("Storgatan 1, Uppsala", Scalar(strFile, "SELECT BirthPlace FROM Personer WHERE IndividualID = 2"))
        ' The prefix is cut off when the note becomes the column value.
        Assert.AreEqual("Bonde", Scalar(strFile, "SELECT Occupation FROM Personer WHERE IndividualID = 1"))
        Assert.AreEqual("Länsman", Scalar(strFile, "SELECT Title FROM Personer WHERE IndividualID = 1"))
        ' Only the two notes without a prefix are left, sorted and joined with |.
        Assert.AreEqual("Titeln köpt 1860|Yrkesskolan i Uppsala 1838", Scalar(strFile, "SELECT group_concat(Notis, '|') FROM (SELECT Notis FROM Notis WHERE IndividualID = 1 ORDER BY Notis)"))
    End Sub
End Class
