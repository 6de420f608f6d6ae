<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class MainWindowTests
    <Test>
    Public Sub StartShowsStartPersonOfLastDatabase()
        Dim strFile As String = NewDatabase()
        AddPerson(strFile, 1, "Anna", "Berg", "F", "1850-03-05")
        SetStartPerson(strFile, 1)
        modXML.WriteXML(Global.Genealogen.My.MyProject.Application.Info.DirectoryPath & "\Settings.xml")
        Settings.Database = ""
        Dim frm As frmMain = StartMainWindow()
        Try
            StringAssert.Contains("Anna Berg", frm.lblProband.Text)
            Assert.AreEqual(strFile, frm.ssMain.Items(0).Text)
        Finally
            CloseMainWindow()
        End Try
    End Sub
End Class
