<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class MainWindowTests
    <Test>
    Public Sub StartShowsStartPersonOfLastDatabase()
        Dim strFile As String = NewDatabase()
        AddPerson(strFile, 1, "Anna", "Berg", "F", "1850-03-05")
        Dim frm As frmMain = StartMainWindow(strFile, 1)
        Try
            StringAssert.Contains("Anna Berg", frm.lblProband.Text)
            Assert.AreEqual(strFile, frm.ssMain.Items(0).Text)
        Finally
            CloseMainWindow()
        End Try
    End Sub
End Class
