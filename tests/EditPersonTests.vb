''' <summary>
''' Editing a person in frmEditPerson, opened from the main window's toolbar as a user opens it.
''' </summary>
<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class EditPersonTests

    <Test>
    Public Sub EditKeepsDatePrefixNoteAndTagsAndRefreshesMainWindow()
        Dim strFile As String = NewDatabase()
        ' Person 1 starts with a full birth date and no qualifier; the test cuts the date to year
        ' and month and adds a qualifier.
        AddPerson(strFile, 1, "Anna", "Berg", "F", "1850-03-05")
        Exec(strFile, "INSERT INTO Tags (TagID, Description) VALUES (1, 'Uppsala')")
        Exec(strFile, "INSERT INTO TagsIndividuals (TagID, IndividualID) VALUES (1, 1)")
        Dim frm As frmMain = StartMainWindow(strFile, 1)
        Try
            ClickItem(frm.tsInput, "Edit")
            Dim frmEdit As frmEditPerson = Global.Genealogen.My.MyProject.Forms.frmEditPerson
            frmEdit.txtBirthDate.Text = "1850-03"
            ' FindString picks the first item that begins with Cirka, so the qualifier is set
            ' through the combo box, apart from the date text.
            frmEdit.cboBirthDate.SelectedIndex = frmEdit.cboBirthDate.FindString("Cirka")
            frmEdit.txtComment.Text = "Piga"
            ClickItem(frmEdit.tsMain, "Save")

            ' Saving joins the date text and the qualifier with a space, so 1850-03 and Cirka are
            ' stored as 1850-03 Cirka; the tag link made above must survive the save.
            Assert.AreEqual("1850-03 Cirka", Scalar(strFile, "SELECT BirthDate FROM Individuals WHERE IndividualID = 1"))
            Assert.AreEqual("Piga", Scalar(strFile, "SELECT Description FROM Notes WHERE IndividualID = 1"))
            Assert.AreEqual(1L, Scalar(strFile, "SELECT COUNT(*) FROM TagsIndividuals WHERE TagID = 1 AND IndividualID = 1"))
            ' The main window shows the qualifier in lower case, so finding it there proves the
            ' window was refreshed after Save.
            StringAssert.Contains("1850-03 cirka", frm.lblProband.Text)

            ClickItem(frm.tsInput, "Edit")
            frmEdit = Global.Genealogen.My.MyProject.Forms.frmEditPerson
            ' A second Edit must split the stored value back into its two fields.
            Assert.AreEqual("1850-03", frmEdit.txtBirthDate.Text)
            Assert.AreEqual("Cirka", frmEdit.cboBirthDate.Text)
            frmEdit.Close()
        Finally
            CloseMainWindow()
        End Try
    End Sub

End Class
