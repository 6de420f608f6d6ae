''' <summary>
''' The order of a person's families and children: btnUp and btnDown beside the main window's family
''' list, and the sort view frmSortFamily. Karl has family 10 with Anna (children Erik, Maria) and,
''' after it, family 11 with Greta.
''' </summary>
<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class FamilyOrderTests
    ''' <summary>
    ''' Both fields are set anew by StartOnKarl before every test.
    ''' </summary>
    Private strFile As String
    Private frm As frmMain

    <SetUp>
    Public Sub StartOnKarl()
        strFile = NewDatabase()
        AddPerson(strFile, 1, "Karl", "Berg", "M")
        AddPerson(strFile, 2, "Anna", "Lind", "F")
        AddPerson(strFile, 3, "Erik", "Berg", "M")
        AddPerson(strFile, 4, "Maria", "Berg", "F")
        AddPerson(strFile, 6, "Greta", "Holm", "F")
        AddFamily(strFile, 10, 1, 2, 3, 4)
        AddFamily(strFile, 11, 1, 6)
        ' Puts Karl's second family after family 10 in his list of families.
        Exec(strFile, "UPDATE Families SET SortOrder = 2 WHERE FamilyID = 11 AND IndividualID = 1")
        frm = StartMainWindow(strFile, 1)
    End Sub

    <TearDown>
    Public Sub CloseWindows()
        ' Clearing the default instance makes the next use of frmSortFamily create a new form
        ' instead of reusing this test's form.
        Global.Genealogen.My.MyProject.Forms.frmSortFamily = Nothing
        CloseMainWindow()
    End Sub

    ''' <summary>The family list's rows as shown: names, and the selected one in brackets.</summary>
    Private Function Rows() As String
        ' With Erik selected in the starting order this gives Anna Lind,[Erik Berg],Maria
        ' Berg,Greta Holm, where each spouse is followed by that family's children.
        Return String.Join(",", frm.lvwFamily.Items.Cast(Of ListViewItem).Select(Function(lvi) If(lvi.Selected, "[" & lvi.Text.Trim & "]", lvi.Text.Trim)))
    End Function

    Private Sub SelectRow(strName As String)
        ' First throws when no row has the name; DoEvents lets the window handle pending messages
        ' from the selection before the buttons are read.
        frm.lvwFamily.Items.Cast(Of ListViewItem).First(Function(lvi) lvi.Text.Trim = strName).Selected = True
        Application.DoEvents()
    End Sub

    Private Function SortOrder(strTable As String, intFamily As Integer, lngID As Long) As Integer
        ' The table name is joined into the SQL text, and the two ids go as parameters.
        Return CInt(Scalar(strFile, "SELECT SortOrder FROM " & strTable & " WHERE FamilyID = ? AND IndividualID = ?", intFamily, lngID))
    End Function

    <Test>
    Public Sub DownAndUpMoveAChildAmongItsFamilysChildren()
        SelectRow("Erik Berg")
        Assert.IsFalse(frm.btnUp.Enabled, "Up on the first child")

        frm.btnDown.PerformClick()
        Assert.AreEqual("Anna Lind,Maria Berg,[Erik Berg],Greta Holm", Rows())
        ' Moving Erik down swaps the two children's SortOrder values in family 10, so Maria gets 1
        ' and Erik 2.
        Assert.AreEqual({1, 2}, {SortOrder("Children", 10, 4), SortOrder("Children", 10, 3)})
        Assert.IsFalse(frm.btnDown.Enabled, "Down on the last child")

        frm.btnUp.PerformClick()
        Assert.AreEqual("Anna Lind,[Erik Berg],Maria Berg,Greta Holm", Rows())
        Assert.AreEqual({1, 2}, {SortOrder("Children", 10, 3), SortOrder("Children", 10, 4)})
    End Sub

    <Test>
    Public Sub UpAndDownMoveASpousesFamilyAmongThePersonsFamilies()
        SelectRow("Greta Holm")
        Assert.IsFalse(frm.btnDown.Enabled, "Down on the last family")

        frm.btnUp.PerformClick()
        ' Moving Greta up moves her whole family ahead of family 10, and Karl's two Families rows
        ' swap sort orders 1 and 2.
        Assert.AreEqual("[Greta Holm],Anna Lind,Erik Berg,Maria Berg", Rows())
        Assert.AreEqual({1, 2}, {SortOrder("Families", 11, 1), SortOrder("Families", 10, 1)})
        Assert.IsFalse(frm.btnUp.Enabled, "Up on the first family")

        frm.btnDown.PerformClick()
        Assert.AreEqual("Anna Lind,Erik Berg,Maria Berg,[Greta Holm]", Rows())
        Assert.AreEqual({1, 2}, {SortOrder("Families", 10, 1), SortOrder("Families", 11, 1)})
    End Sub

    <Test>
    Public Sub SortViewListsSpousesAndChildrenWithTheirSortOrders()
        SelectRow("Erik Berg")
        frm.btnDown.PerformClick()
        frm.mnuSortFamily.PerformClick()
        Application.DoEvents()

        Dim lvw As ListView = Global.Genealogen.My.MyProject.Forms.frmSortFamily.lvwFamily
        Dim lstRows = lvw.Items.Cast(Of ListViewItem).Select(Function(lvi) String.Join("|", lvi.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text)))
        ' Each row's subitems are joined with |. The sixth subitem carries the family's sort order
        ' and the seventh the child's, so after Erik moves down Maria shows 1|1 and Erik shows
        ' 1|2.
        Assert.AreEqual({"Anna Lind|||||1|", "Maria Berg|||||1|1", "Erik Berg|||||1|2", "Greta Holm|||||2|"}, lstRows.ToArray())
    End Sub
End Class
