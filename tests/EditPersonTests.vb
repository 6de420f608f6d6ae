''' <summary>
''' Editing a person in frmEditPerson, opened from the main window's toolbar as a user opens it.
''' </summary>
<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class EditPersonTests

    ''' <summary>Clicks a toolbar item the way the mouse does, so the strip's ItemClicked runs.</summary>
    Private Shared Sub ClickItem(ts As ToolStrip, strName As String)
        Dim r As Rectangle = ts.Items(strName).Bounds
        For Each strEvent In {"OnMouseMove", "OnMouseDown", "OnMouseUp"}
            Dim btn As MouseButtons = If(strEvent = "OnMouseMove", MouseButtons.None, MouseButtons.Left)
            GetType(ToolStrip).GetMethod(strEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ts, {New MouseEventArgs(btn, 1, r.Left + r.Width \ 2, r.Top + r.Height \ 2, 0)})
        Next
        Application.DoEvents()
    End Sub

    <Test>
    Public Sub EditKeepsDatePrefixNoteAndTagsAndRefreshesMainWindow()
        Dim strFile As String = NewDatabase()
        AddPerson(strFile, 1, "Anna", "Berg", "F", "1850-03-05")
        SetStartPerson(strFile, 1)
        Exec(strFile, "INSERT INTO Tags (TagID, Description) VALUES (1, 'Uppsala')")
        Exec(strFile, "INSERT INTO TagsIndividuals (TagID, IndividualID) VALUES (1, 1)")
        modXML.WriteXML(Global.Genealogen.My.MyProject.Application.Info.DirectoryPath & "\Settings.xml")
        Settings.Database = ""
        Dim frm As frmMain = StartMainWindow()
        Try
            ClickItem(frm.tsInput, "Edit")
            Dim frmEdit As frmEditPerson = Global.Genealogen.My.MyProject.Forms.frmEditPerson
            frmEdit.txtBirthDate.Text = "1850-03"
            frmEdit.cboBirthDate.SelectedIndex = frmEdit.cboBirthDate.FindString("Cirka")
            frmEdit.txtComment.Text = "Piga"
            ClickItem(frmEdit.tsMain, "Save")

            Assert.AreEqual("1850-03 Cirka", Scalar(strFile, "SELECT BirthDate FROM Individuals WHERE IndividualID = 1"))
            Assert.AreEqual("Piga", Scalar(strFile, "SELECT Description FROM Notes WHERE IndividualID = 1"))
            Assert.AreEqual(1L, Scalar(strFile, "SELECT COUNT(*) FROM TagsIndividuals WHERE TagID = 1 AND IndividualID = 1"))
            StringAssert.Contains("1850-03 cirka", frm.lblProband.Text)

            ClickItem(frm.tsInput, "Edit")
            frmEdit = Global.Genealogen.My.MyProject.Forms.frmEditPerson
            Assert.AreEqual("1850-03", frmEdit.txtBirthDate.Text)
            Assert.AreEqual("Cirka", frmEdit.cboBirthDate.Text)
            frmEdit.Close()
        Finally
            CloseMainWindow()
        End Try
    End Sub

End Class
