''' <summary>
''' Starts the program's main window on a fresh database and checks what it shows: the start person,
''' the database path in the status strip, navigation through the family list with its Back and
''' Forward history, and a person's first image. Each test seeds its own rows with SQL and starts
''' the window through the shared helpers. Each closes the window in a Finally block, so the default
''' form instance does not carry over into the next test.
''' </summary>
<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class MainWindowTests
    <Test>
    Public Sub StartShowsStartPersonOfLastDatabase()
        Dim strFile As String = NewDatabase()
        AddPerson(strFile, 1, "Anna", "Berg", "F", "1850-03-05")
        Dim frm As frmMain = StartMainWindow(strFile, 1)
        Try
            StringAssert.Contains("Anna Berg", frm.lblProband.Text)
            ' The first status strip item holds the path of the open database file.
            Assert.AreEqual(strFile, frm.ssMain.Items(0).Text)
        Finally
            CloseMainWindow()
        End Try
    End Sub

    ''' <summary>Clicks the family list row with the given text, as a user does.</summary>
    Private Shared Sub ClickFamilyRow(frm As frmMain, strText As String, Optional btn As MouseButtons = MouseButtons.Left)
        frm.lvwFamily.Items.Cast(Of ListViewItem).First(Function(i) i.Text.Trim = strText).Selected = True
        ' Setting Selected raises no mouse event. Invoking the protected OnMouseUp through
        ' reflection raises the list's MouseUp as a real click would, at point 5,5 with the chosen
        ' button.
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm.lvwFamily, {New MouseEventArgs(btn, 1, 5, 5, 0)})
        ' Lets the messages queued by the handler run before the caller asserts.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Navigating with single clicks: the row for the unknown other parent goes nowhere, a child's
    ''' row shows the child, and Back and Forward step through the persons shown.
    ''' </summary>
    <Test>
    Public Sub FamilyRowsAndBackAndForwardNavigate()
        Dim strFile As String = NewDatabase()
        AddPerson(strFile, 1, "Erik", "Berg", "M", "1850-01-01")
        AddPerson(strFile, 2, "Nils", "Berg", "M", "1880-02-02")
        AddFamily(strFile, 1, 1, 0, 2)
        ' Settings are shared by every test, so the current value is saved here and restored in
        ' Finally.
        Dim bolDoubleClick As Boolean = Settings.NavigateDoubleClick
        Settings.NavigateDoubleClick = False
        Dim frm As frmMain = Nothing
        Try
            ' The first person shown starts the history without an error message.
            Assert.IsEmpty(Answering(DialogResult.OK, Sub() frm = StartMainWindow(strFile, 1)))
            Assert.IsFalse(frm.tsInput.Items("Back").Enabled)
            ClickFamilyRow(frm, Settings.UnknownParent)
            StringAssert.Contains("Erik Berg", frm.lblProband.Text)
            ' The StartUp setting is still 1, so the click on the unknown parent left the start
            ' person unchanged.
            Assert.AreEqual("1", Scalar(strFile, "SELECT SettingValue FROM Settings WHERE Setting = 'StartUp'"))
            ' Nor does its menu offer to edit it.
            ClickFamilyRow(frm, Settings.UnknownParent, MouseButtons.Right)
            Assert.IsFalse(frm.cmsFamily.Items("Edit").Enabled)
            frm.cmsFamily.Close()

            ClickFamilyRow(frm, "Nils Berg")
            StringAssert.Contains("Nils Berg", frm.lblProband.Text)
            ClickItem(frm.tsInput, "Back")
            StringAssert.Contains("Erik Berg", frm.lblProband.Text)
            ' After stepping back, the history is at its first entry, so Back is disabled again.
            Assert.IsFalse(frm.tsInput.Items("Back").Enabled)
            ClickItem(frm.tsInput, "Forward")
            StringAssert.Contains("Nils Berg", frm.lblProband.Text)
            Assert.IsFalse(frm.tsInput.Items("Forward").Enabled)
        Finally
            Settings.NavigateDoubleClick = bolDoubleClick
            CloseMainWindow()
        End Try
    End Sub

    <Test>
    Public Sub FirstImageOfPersonIsShown()
        Dim strFile As String = NewDatabase()
        AddPerson(strFile, 1, "Anna", "Berg", "F", "1850-03-05")
        ' The PNG is written beside the database with a distinct 4 by 3 size, so the size
        ' assertion proves this file was loaded.
        Dim strPng As String = Path.ChangeExtension(strFile, ".png")
        Using bmp As New Bitmap(4, 3)
            bmp.Save(strPng, Imaging.ImageFormat.Png)
        End Using
        Exec(strFile, "INSERT INTO Images (IndividualID, SortOrder, ImageFile) VALUES (1, 1, ?)", strPng)
        Dim frm As frmMain = StartMainWindow(strFile, 1)
        Try
            ' GetImage is private, so Run invokes it by reflection. The id is passed as 1L so the
            ' argument is a Long.
            Run(frm, "GetImage", frm.strConn, 1L)
            Assert.IsNotNull(frm.picTemp.Image)
            Assert.AreEqual(New Size(4, 3), frm.picTemp.Image.Size)
        Finally
            CloseMainWindow()
        End Try
    End Sub
End Class
