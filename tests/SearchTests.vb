''' <summary>
''' The four searches of frmSearch on three generations: grandparents 1 and 2, their sons 3 and 4,
''' 3's children 7 (Anna) and 8, 4's children 9 and 10, and 3 a soldier.
''' </summary>
<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class SearchTests
    Private strConn As String

    <SetUp>
    Public Sub MakeFamily()
        Dim strFile As String = NewDatabase()
        ' frmSearch takes a Jet OLE DB connection string, while the seeding below writes through
        ' SQLite to the same file.
        strConn = ConnStr(strFile)
        AddPerson(strFile, 1, "Johan", "Berg", "M", "1820")
        AddPerson(strFile, 2, "Maja", "Ek", "F", "1822")
        AddPerson(strFile, 3, "Karl", "Berg", "M", "1850")
        AddPerson(strFile, 4, "Per", "Berg", "M", "1852")
        AddPerson(strFile, 7, "Anna", "Berg", "F", "1880")
        AddPerson(strFile, 8, "Erik", "Berg", "M", "1882")
        AddPerson(strFile, 9, "Lisa", "Berg", "F", "1881")
        AddPerson(strFile, 10, "Olof", "Berg", "M", "1883")
        AddPerson(strFile, 11, "Sven", "Dal", "M", "1880")
        AddFamily(strFile, 1, 1, 2, 3, 4)
        ' Family 2 has father 3 and no mother (0).
        AddFamily(strFile, 2, 3, 0, 7, 8)
        AddFamily(strFile, 3, 4, 0, 9, 10)
        Exec(strFile, "INSERT INTO Soldiers (IndividualID, SortOrder, Regiment, Title) VALUES (3, 1, 'Upplands regemente', 'Korpral')")
    End Sub

    Private Function Tags(lvw As ListView) As String
        ' Each row is rendered as "text=Tag", so one string compares both the names and the ids,
        ' in order.
        Return String.Join(",", lvw.Items.Cast(Of ListViewItem).Select(Function(x) x.Text & "=" & x.Tag.ToString))
    End Function

    <Test>
    Public Sub SearchPersonCombinesCriteria()
        Using frm As New frmSearch
            ' Empty criteria add no condition. "berg" with "188" gives only the Bergs born in the
            ' 1880s, which excludes Sven Dal and the older Bergs.
            frm.SearchPersons(strConn, "", "berg", "188", "", "", "", frm.lvwPersons)
            Assert.AreEqual("Anna=7,Erik=8,Lisa=9,Olof=10", Tags(frm.lvwPersons))
        End Using
    End Sub

    <Test>
    Public Sub SearchRelativesListsSiblingsAndCousinsFromCousinsDatabase()
        ' SearchRelatives writes Cousins.mdb beside the program, so any earlier file is removed
        ' first so the count below is fresh.
        Dim strCousins As String = Application.StartupPath & "/Cousins.mdb"
        If File.Exists(strCousins) Then File.Delete(strCousins)
        Using frm As New frmSearch
            frm.SearchRelatives(strConn, 7, frm.lvwRelatives)
            Assert.AreEqual("Syskon=8,Kusin=9,Kusin=10", Tags(frm.lvwRelatives))
        End Using
        ' The two cousins, 9 and 10, are stored at Generation 2.
        Assert.AreEqual(2L, Scalar(strCousins, "SELECT COUNT(*) FROM Cousins WHERE Generation = 2"))
        File.Delete(strCousins)
    End Sub

    <Test>
    Public Sub SearchRelationFindsCommonGrandparents()
        Using frm As New frmSearch
            ' Persons 7 and 10 share grandparents 1 and 2 through their fathers, 3 and 4.
            Assert.IsTrue(frm.SearchRelation(strConn, 7, 10, frm.lvwRelation))
            Assert.AreEqual("Johan Berg=1,Maja Ek=2", Tags(frm.lvwRelation))
            ' The second column traces the path from Anna through her father Karl up to Johan.
            Assert.AreEqual("Anna Berg - Karl Berg - Johan Berg", frm.lvwRelation.Items(0).SubItems(1).Text)
        End Using
    End Sub

    <Test>
    Public Sub SearchRelationWithoutCommonAncestorGivesEmptyList()
        Using frm As New frmSearch
            ' Sven (11) has no family rows, so no common ancestor exists and the call returns
            ' False.
            Assert.IsFalse(frm.SearchRelation(strConn, 7, 11, frm.lvwRelation))
            Assert.AreEqual(0, frm.lvwRelation.Items.Count)
        End Using
    End Sub

    <Test>
    Public Sub SearchSoldiersListsSoldiersTable()
        Using frm As New frmSearch
            frm.SearchSoldiers(strConn, frm.lvwSoldiers)
            Assert.AreEqual("Karl=3", Tags(frm.lvwSoldiers))
            ' The fourth column (index 3) holds the regiment.
            Assert.AreEqual("Upplands regemente", frm.lvwSoldiers.Items(0).SubItems(3).Text)
        End Using
    End Sub
End Class
