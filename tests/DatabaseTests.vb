''' <summary>
''' The database as the program makes, checks, converts and reads it (over the Jet stand-in in stubs/):
''' CreateDatabase and the format checks, sources written and read back, the conversion of an old
''' database's columns, the statistics query and a family read into the main window.
''' </summary>
<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class DatabaseTests
    ''' <summary>
    ''' Path of the empty database made for each test by MakeDatabase.
    ''' </summary>
    Private strFile As String
    Private strConn As String

    <SetUp>
    Public Sub MakeDatabase()
        strFile = NewDatabase()
        strConn = ConnStr(strFile)
    End Sub

    <Test>
    Public Sub NewDatabaseHasItsTablesAndOpensAgain()
        For Each strTable In {"Children", "Families", "Homesteads", "Images", "Individuals", "Lineage", "Marriages", "MarriageNotes", "Memo",
                              "Notes", "Notis", "Residences", "Settings", "Soldiers", "Sources", "Tags", "TagsIndividuals"}
            ' The connection string is checked with backslashes too, so the table check works
            ' whichever separator the path has.
            Assert.IsTrue(TableExists(strConn.Replace("/", "\"), strTable), strTable)
        Next
        ' No table keeps the old Swedish name Personer.
        Assert.IsFalse(TableExists(strConn, "Personer"))
        Assert.IsTrue(ColumnExist(strConn, "Individuals", "Title"))
        Assert.IsFalse(ColumnExist(strConn, "Individuals", "Adress"))
        Assert.IsFalse(HasPrimaryKey(strConn, "Families"))
        ' A database just made passes the format check.
        Assert.IsTrue(IsCorrectFormat(strFile))
    End Sub

    <Test>
    Public Sub DatabaseWithOldAddressColumnIsNotCorrectFormat()
        ' An old Adress column on Individuals is enough to fail the format check.
        Exec(strFile, "ALTER TABLE Individuals ADD COLUMN Adress nvarchar(100)")
        Assert.IsFalse(IsCorrectFormat(strFile))
    End Sub

    <Test>
    Public Sub SourceIsAddedOnceAndFoundWithoutRegardToCase()
        Dim conn = GetConnection()
        ' The first title is added and gets ID 1; the same title in other case finds that row
        ' instead of adding another one.
        Assert.AreEqual("1", GetSourceID(conn, "Husförhörslängd Alingsås"))
        Assert.AreEqual("1", GetSourceID(conn, "HUSFÖRHÖRSLÄNGD alingsås"))
        Assert.AreEqual("2", GetSourceID(conn, "Död- och begravningsbok"))
        Assert.AreEqual("Husförhörslängd Alingsås", GetSourceTitle(conn, "1"))
        conn.Close()
        Assert.AreEqual(2L, Scalar(strFile, "SELECT COUNT(*) FROM Sources"))
    End Sub

    <Test>
    Public Sub ReorganizeSourcesTurnsSourceTitlesIntoNumbers()
        ' An older database keeps the source titles themselves in text columns.
        Exec(strFile, "DROP TABLE Individuals")
        Exec(strFile, "CREATE TABLE Individuals (IndividualID Double PRIMARY KEY, BirthSource nvarchar(200) COLLATE NOCASE, DeathSource nvarchar(200) COLLATE NOCASE)")
        ' Person 1 has a title and a blank death source; person 2 has the same title in capitals.
        Exec(strFile, "INSERT INTO Individuals VALUES (1, 'Kyrkbok', ' '), (2, NULL, 'KYRKBOK')")
        ReorganizeSources(strConn)
        ' Compared in lower case, since either spelling of the title may be kept; the two
        ' spellings share one row.
        Assert.AreEqual("kyrkbok", Scalar(strFile, "SELECT Title FROM Sources WHERE ID = 1").ToString.ToLower)
        Assert.AreEqual(1L, Scalar(strFile, "SELECT COUNT(*) FROM Sources"))
        ' The text column now holds the source number as an integer.
        Assert.AreEqual("integer", Scalar(strFile, "SELECT typeof(BirthSource) FROM Individuals WHERE IndividualID = 1"))
        ' A blank source gives NULL, not a source.
        Assert.IsInstanceOf(Of DBNull)(Scalar(strFile, "SELECT DeathSource FROM Individuals WHERE IndividualID = 1"))
        Assert.AreEqual(1, Scalar(strFile, "SELECT DeathSource FROM Individuals WHERE IndividualID = 2"))
    End Sub

    <Test>
    Public Sub RenameColumnsGivesOldTablesTheNewColumnNames()
        ' An old Barn table with Swedish column names and a Double person number.
        Exec(strFile, "CREATE TABLE Barn (Familjenr int, Ordning int, Personnr Double)")
        Exec(strFile, "INSERT INTO Barn VALUES (3, 1, 7)")
        RenameColumns(strConn)
        Assert.IsTrue(ColumnExist(strConn, "Barn", "FamilyID"))
        Assert.IsFalse(ColumnExist(strConn, "Barn", "Familjenr"))
        ' The value 7 is kept as a Double under the new names.
        Assert.AreEqual(7.0, Scalar(strFile, "SELECT IndividualID FROM Barn WHERE FamilyID = 3 AND SortOrder = 1"))
    End Sub

    <Test>
    Public Sub StatisticsShowsCountAndAverageAgePerDecade()
        AddPerson(strFile, 1, "Anders", "Berg", "M", "1850-03-04")
        AddPerson(strFile, 2, "Anna", "Ek", "F", "1855-01-01")
        AddPerson(strFile, 3, "Okänd", "Ek", "F", "omkring 1856")
        ' Person 1 dies at 70 and person 2 at 75; person 3 is counted, though its birth date is
        ' not a plain date.
        Exec(strFile, "UPDATE Individuals SET DeathDate = '1920-05-06' WHERE IndividualID = 1")
        Exec(strFile, "UPDATE Individuals SET DeathDate = '1930-01-01' WHERE IndividualID IN (2, 3)")
        Using frm As New frmStatistics
            frm.Show()
            ' DoEvents lets the form finish loading before the labels are read.
            Application.DoEvents()
            StringAssert.EndsWith("Antal personer: 3", frm.lblAmount.Text)
            StringAssert.Contains("1850 - 1859: 73 år", frm.lblAverageAge.Text)
        End Using
    End Sub

    <Test>
    Public Sub StartPersonShowsSpouseAndChildrenInFamilyList()
        AddPerson(strFile, 1, "Karl", "Berg", "M", "1850")
        AddPerson(strFile, 2, "Maja", "Ek", "F", "1852")
        AddPerson(strFile, 3, "Erik", "Berg", "M", "1880")
        AddPerson(strFile, 4, "Lisa", "Berg", "F", "1882")
        ' Family 5: husband 1, wife 2 and the children 4 and 3, in that order.
        AddFamily(strFile, 5, 1, 2, 4, 3)
        Dim frm As frmMain = StartMainWindow(strFile, 1)
        Try
            ' The spouse is listed first and the children follow in family order, not in ID order;
            ' each item's Tag carries the person's ID.
            Assert.AreEqual("Maja Ek=2,Lisa Berg=4,Erik Berg=3",
                String.Join(",", frm.lvwFamily.Items.Cast(Of ListViewItem).Select(Function(x) x.Text.Trim & "=" & x.Tag.ToString)))
        Finally
            ' The main window is closed even when the assert fails, so no window is left open for
            ' the next test.
            CloseMainWindow()
        End Try
    End Sub
End Class
