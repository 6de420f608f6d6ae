<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class GedcomTests
    Private Function FamilyDatabase() As String
        Dim strFile As String = NewDatabase()
        AddPerson(strFile, 1, "Nils", "Berg", "M", "1820-05-01")
        AddPerson(strFile, 2, "Karin", "Berg", "F", "1825 Cirka")
        AddPerson(strFile, 3, "Olof", "Berg", "M", "1850-10-03 Före")
        AddFamily(strFile, 1, 1, 2, 3)
        Exec(strFile, "UPDATE Individuals SET BaptismDate = '1850-10-06' WHERE IndividualID = 3")
        Exec(strFile, "INSERT INTO Notes (IndividualID, Description) VALUES (3, ?)", "Första raden" & vbCrLf & vbCrLf & "Tredje raden")
        Return strFile
    End Function

    Private Function Import(strGed As String) As String
        Dim strFile As String = NewDatabase()
        modGedcom.ImportGedcom(strGed, strFile)
        Return strFile
    End Function

    <Test>
    Public Sub ExportThenImportKeepsPersonsFamiliesAndDates()
        Dim strGed As String = Path.ChangeExtension(FamilyDatabase(), ".ged")
        modGedcom.ExportToGedcom(ConnStr(Path.ChangeExtension(strGed, ".mdb")), strGed)
        Dim strFile As String = Import(strGed)
        Assert.AreEqual(3L, Scalar(strFile, "SELECT COUNT(*) FROM Individuals"))
        Assert.AreEqual(2L, Scalar(strFile, "SELECT COUNT(*) FROM Families"))
        Assert.AreEqual(1L, Scalar(strFile, "SELECT COUNT(*) FROM Children"))
        Assert.AreEqual("1820-05-01", Scalar(strFile, "SELECT BirthDate FROM Individuals WHERE FirstName = 'Nils'"))
        StringAssert.AreEqualIgnoringCase("1825 cirka", Scalar(strFile, "SELECT BirthDate FROM Individuals WHERE FirstName = 'Karin'"))
        StringAssert.AreEqualIgnoringCase("1850-10-03 före", Scalar(strFile, "SELECT BirthDate FROM Individuals WHERE FirstName = 'Olof'"))
        Assert.AreEqual("1850-10-06", Scalar(strFile, "SELECT BaptismDate FROM Individuals WHERE FirstName = 'Olof'"))
    End Sub

    <Test>
    Public Sub ExportWritesPrefixesAndNoteLines()
        Dim strGed As String = Path.ChangeExtension(FamilyDatabase(), ".ged")
        modGedcom.ExportToGedcom(ConnStr(Path.ChangeExtension(strGed, ".mdb")), strGed)
        Dim lines As String() = File.ReadAllLines(strGed)
        CollectionAssert.Contains(lines, "2 DATE ABT 1825")
        CollectionAssert.Contains(lines, "2 DATE BEF 1850-10-03")
        Dim i As Integer = Array.IndexOf(lines, "1 NOTE Första raden")
        Assert.AreEqual({"2 CONT", "2 CONT Tredje raden"}, {lines(i + 1), lines(i + 2)})
    End Sub

    <Test>
    Public Sub SecondImportInOneSessionDoesNotRepeatTheFirst()
        Dim strGed As String = Path.ChangeExtension(FamilyDatabase(), ".ged")
        modGedcom.ExportToGedcom(ConnStr(Path.ChangeExtension(strGed, ".mdb")), strGed)
        Import(strGed)
        Assert.AreEqual(3L, Scalar(Import(strGed), "SELECT COUNT(*) FROM Individuals"))
    End Sub
End Class
