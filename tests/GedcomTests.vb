''' <summary>
''' Checks GEDCOM import and export through modGedcom. A small family database with qualified dates
''' and multi-line notes is exported with ExportToGedcom and read back with ImportGedcom into a
''' fresh database, while hand-written GEDCOM files test how import reads notes, names, places and
''' dates. FamilyDatabase builds the family, GedcomFile wraps record lines between a UTF-8 header
''' and a trailer in a temp file, and Import loads a file into a new database and returns its path.
''' Exported files sit beside their database, so the database path is recovered from the GEDCOM path
''' by changing the extension.
''' </summary>
<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class GedcomTests
    Private Function FamilyDatabase() As String
        Dim strFile As String = NewDatabase()
        AddPerson(strFile, 1, "Nils", "Berg", "M", "1820-05-01")
        ' Karin and Olof carry the Cirka and Före qualifiers, which export writes as ABT and BEF.
        AddPerson(strFile, 2, "Karin", "Berg", "F", "1825 Cirka")
        AddPerson(strFile, 3, "Olof", "Berg", "M", "1850-10-03 Före")
        AddFamily(strFile, 1, 1, 2, 3)
        Exec(strFile, "UPDATE Individuals SET BaptismDate = '1850-10-06' WHERE IndividualID = 3")
        ' Olof's note has an empty middle line and Nils's note begins with an empty line, two
        ' cases that a line-by-line note format can lose.
        Exec(strFile, "INSERT INTO Notes (IndividualID, Description) VALUES (3, ?)", "Första raden" & vbCrLf & vbCrLf & "Tredje raden")
        Exec(strFile, "INSERT INTO Notes (IndividualID, Description) VALUES (1, ?)", vbCrLf & "Andra raden")
        Return strFile
    End Function

    ''' <summary>Writes the given lines as a GEDCOM file.</summary>
    Private Function GedcomFile(ParamArray lines() As String) As String
        Dim strGed As String = Path.Combine(Path.GetTempPath(), "gen_" & Guid.NewGuid().ToString("N") & ".ged")
        ' The CHAR line declares UTF-8, the encoding File.WriteAllLines uses by default, so å, ä
        ' and ö read back as written.
        File.WriteAllLines(strGed, {"0 HEAD", "1 CHAR UTF-8"}.Concat(lines).Concat({"0 TRLR"}))
        Return strGed
    End Function

    Private Function Import(strGed As String) As String
        Dim strFile As String = NewDatabase()
        modGedcom.ImportGedcom(strGed, strFile)
        Return strFile
    End Function

    <Test>
    Public Sub ExportThenImportKeepsPersonsFamiliesAndDates()
        Dim strGed As String = Path.ChangeExtension(FamilyDatabase(), ".ged")
        ' FamilyDatabase's path ends in .mdb, so changing the extension back gives the database
        ' that the GEDCOM file was named after.
        modGedcom.ExportToGedcom(ConnStr(Path.ChangeExtension(strGed, ".mdb")), strGed)
        Dim strFile As String = Import(strGed)
        Assert.AreEqual(3L, Scalar(strFile, "SELECT COUNT(*) FROM Individuals"))
        ' One family with two spouses gives two Families rows, one per spouse, and its one child
        ' gives one Children row.
        Assert.AreEqual(2L, Scalar(strFile, "SELECT COUNT(*) FROM Families"))
        Assert.AreEqual(1L, Scalar(strFile, "SELECT COUNT(*) FROM Children"))
        Assert.AreEqual("1820-05-01", Scalar(strFile, "SELECT BirthDate FROM Individuals WHERE FirstName = 'Nils'"))
        ' Case is ignored because import may store the qualifier in lower case, as with 1850 cirka
        ' below.
        StringAssert.AreEqualIgnoringCase("1825 cirka", Scalar(strFile, "SELECT BirthDate FROM Individuals WHERE FirstName = 'Karin'"))
        StringAssert.AreEqualIgnoringCase("1850-10-03 före", Scalar(strFile, "SELECT BirthDate FROM Individuals WHERE FirstName = 'Olof'"))
        Assert.AreEqual("1850-10-06", Scalar(strFile, "SELECT BaptismDate FROM Individuals WHERE FirstName = 'Olof'"))
        Dim strNote As String = "SELECT Description FROM Notes n, Individuals i WHERE n.IndividualID = i.IndividualID AND i.FirstName = ?"
        Assert.AreEqual("Första raden" & vbCrLf & vbCrLf & "Tredje raden", Scalar(strFile, strNote, "Olof"))
        Assert.AreEqual(vbCrLf & "Andra raden", Scalar(strFile, strNote, "Nils"))
    End Sub

    <Test>
    Public Sub NotesOverSeveralLinesKeepEveryLine()
        Dim strFile As String = Import(GedcomFile(
            "0 @I1@ INDI", "1 NAME Nils /Berg/", "2 GIVN Nils", "2 SURN Berg", "1 SEX M",
            "1 BIRT", "2 DATE 1 JAN 1820", "2 NOTE Född på Ber", "3 CONC ga gård", "3 CONT i Vreta",
            "1 DEAT", "2 DATE 2 FEB 1880", "2 NOTE Död i", "3 CONT lunginflammation",
            "0 @I2@ INDI", "1 NAME Karin /Berg/", "2 GIVN Karin", "2 SURN Berg", "1 SEX F",
            "0 @F1@ FAM", "1 HUSB @I1@", "1 WIFE @I2@", "1 CHAN", "2 DATE 5 JAN 2020", "3 TIME 10:00:00", "1 MARR", "2 DATE 1 MAY 1845", "2 NOTE Vigda i", "3 CONT Vreta kyrka"))
        ' CONC joins with no space, so Ber and ga gård become Berga gård, while CONT starts a new
        ' line with vbCrLf.
        Assert.AreEqual("Född på Berga gård" & vbCrLf & "i Vreta", Scalar(strFile, "SELECT BirthComment FROM Individuals WHERE IndividualID = 1"))
        Assert.AreEqual("Död i" & vbCrLf & "lunginflammation", Scalar(strFile, "SELECT DeathComment FROM Individuals WHERE IndividualID = 1"))
        ' The CHAN block's own DATE and TIME come before MARR and must not be read as the
        ' marriage's.
        Assert.AreEqual("Vigda i" & vbCrLf & "Vreta kyrka", Scalar(strFile, "SELECT MarriageNote FROM Marriages WHERE FamilyID = 1"))

        ' Exported again, each further line is a CONT line of its note.
        Dim strGed As String = Path.ChangeExtension(strFile, ".ged")
        modGedcom.ExportToGedcom(ConnStr(strFile), strGed)
        Dim lines As String() = File.ReadAllLines(strGed)
        ' IndexOf gives -1 when the line is missing, and the check that follows then fails on the
        ' file's first line.
        Dim i As Integer = Array.IndexOf(lines, "2 NOTE Född på Berga gård")
        Assert.AreEqual("3 CONT i Vreta", lines(i + 1))
        i = Array.IndexOf(lines, "2 NOTE Vigda i")
        Assert.AreEqual("3 CONT Vreta kyrka", lines(i + 1))
    End Sub

    <Test>
    Public Sub NameLineAloneAndLinesBelowDatesArePersonData()
        Dim strFile As String = Import(GedcomFile(
            "0 @I1@ INDI", "1 NAME Anna Maria /Lind/", "1 SEX F",
            "1 CHAN", "2 DATE 5 JAN 2020", "3 TIME 10:00:00",
            "1 BIRT", "2 DATE 3 MAR 1830", "2 PLAC Vreta", "3 MAP", "4 LATI N58.5", "4 LONG E15.5",
            "1 DEAT", "2 DATE 4 APR 1890",
            "1 OCCU Piga", "2 DATE 1850"))
        Dim strSql As String = "SELECT FirstName || '|' || LastName || '|' || BirthDate || '|' || BirthPlace || '|' || DeathDate || '|' || Occupation FROM Individuals WHERE IndividualID = 1"
        ' With no GIVN or SURN, the NAME line is split at the slashes. The MAP coordinates under
        ' PLAC and the DATE under OCCU are not taken as birth or death data.
        Assert.AreEqual("Anna Maria|Lind|1830-03-03|Vreta|1890-04-04|Piga", Scalar(strFile, strSql))
    End Sub

    <Test>
    Public Sub DatesThatAreNotCalendarDatesKeepTheirText()
        Dim strFile As String = Import(GedcomFile(
            "0 @I1@ INDI", "1 NAME Per /Ek/", "1 BIRT", "2 DATE EST 1820",
            "1 RESI", "2 DATE ABT 1850", "2 PLAC Vreta",
            "1 RESI", "2 DATE 1 JAN 1860", "2 PLAC Berga"))
        ' EST keeps its text, ABT becomes the cirka qualifier, and each RESI becomes its own
        ' Residences row.
        Assert.AreEqual("EST 1820", Scalar(strFile, "SELECT BirthDate FROM Individuals WHERE IndividualID = 1"))
        Assert.AreEqual("1850 cirka", Scalar(strFile, "SELECT ResidenceDate FROM Residences WHERE Residence = 'Vreta'"))
        Assert.AreEqual("1860-01-01", Scalar(strFile, "SELECT ResidenceDate FROM Residences WHERE Residence = 'Berga'"))
    End Sub

    <Test>
    Public Sub ExportWritesPrefixesAndNoteLines()
        Dim strGed As String = Path.ChangeExtension(FamilyDatabase(), ".ged")
        modGedcom.ExportToGedcom(ConnStr(Path.ChangeExtension(strGed, ".mdb")), strGed)
        Dim lines As String() = File.ReadAllLines(strGed)
        ' Cirka is written as ABT before the year, and Före as BEF before the date as stored.
        CollectionAssert.Contains(lines, "2 DATE ABT 1825")
        CollectionAssert.Contains(lines, "2 DATE BEF 1850-10-03")
        Dim i As Integer = Array.IndexOf(lines, "1 NOTE Första raden")
        ' The empty middle line becomes a bare CONT line with nothing after the tag.
        Assert.AreEqual({"2 CONT", "2 CONT Tredje raden"}, {lines(i + 1), lines(i + 2)})
    End Sub

    <Test>
    Public Sub SecondImportInOneSessionDoesNotRepeatTheFirst()
        Dim strGed As String = Path.ChangeExtension(FamilyDatabase(), ".ged")
        modGedcom.ExportToGedcom(ConnStr(Path.ChangeExtension(strGed, ".mdb")), strGed)
        ' The first import's database is dropped; a second import into a new database must still
        ' give three persons, not three more.
        Import(strGed)
        Assert.AreEqual(3L, Scalar(Import(strGed), "SELECT COUNT(*) FROM Individuals"))
    End Sub
End Class
