Imports System.Reflection

''' <summary>
''' The file and report jobs of the main window: recent files and Settings.xml, own line, the two
''' print books, settings, help and the GEDCOM import of a marriage. The family: Nils Berg (1) and
''' Karin Ek (2) with son Olof (3); Olof and Anna Dal (4) with son Erik (5), who has no family.
''' </summary>
<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class FileJobsTests
    Private ReadOnly strXml As String = Global.Genealogen.My.MyProject.Application.Info.DirectoryPath & "\Settings.xml"

    Private Function FamilyDatabase() As String
        Dim strFile As String = NewDatabase()
        AddPerson(strFile, 1, "Nils", "Berg", "M", "1820-05-01")
        AddPerson(strFile, 2, "Karin", "Ek", "F", "1825 Cirka")
        AddPerson(strFile, 3, "Olof", "Berg", "M", "1850-10-03")
        AddPerson(strFile, 4, "Anna", "Dal", "F", "1852")
        AddPerson(strFile, 5, "Erik", "Berg", "M", "1880")
        AddFamily(strFile, 1, 1, 2, 3)
        AddFamily(strFile, 2, 3, 4, 5)
        Return strFile
    End Function

    ''' <summary>Starts the main window on the family's database at the given person.</summary>
    Private Function StartAt(strFile As String, lngPerson As Long) As frmMain
        SetStartPerson(strFile, lngPerson)
        modXML.WriteXML(strXml)
        Dim frm As frmMain = StartMainWindow()
        ' Settings.xml beside the exe is shared with other test runs, so the database is set again.
        Settings.Database = strFile
        frm.strConn = ConnStr(strFile)
        frm.GetProband(lngPerson)
        Return frm
    End Function

    <Test>
    Public Sub RecentFilesAndDatabaseAreKeptInSettingsXml()
        Try
            Settings.MRU = Nothing
            For Each strFile In {"a.mdb", "b.mdb", "c.mdb", "d.mdb", "e.mdb"}
                modMRU.UpdateMRU(strFile)
            Next
            Settings.Database = "e.mdb"
            modXML.WriteXML(strXml)
            Settings.MRU.Clear()
            Settings.Database = ""
            modXML.ReadAllXML(strXml)
            modMRU.GetMRU()
            Assert.AreEqual("e.mdb", Settings.Database)
            Dim frm As frmMain = Global.Genealogen.My.MyProject.Forms.frmMain
            ' Newest first; the oldest, a.mdb, has gone.
            Assert.AreEqual({"e.mdb", "d.mdb", "c.mdb", "b.mdb"}, {frm.mnuMRU1.Text, frm.mnuMRU2.Text, frm.mnuMRU3.Text, frm.mnuMRU4.Text})
        Finally
            Global.Genealogen.My.MyProject.Forms.frmMain = Nothing
        End Try
    End Sub

    <Test>
    Public Sub OpenDatabaseCancelledKeepsTheOpenOne()
        Dim strOther As String = FamilyDatabase()
        Dim strFile As String = FamilyDatabase()
        Dim frm As frmMain = StartMainWindow(strFile, 3)
        Try
            ' The dialog still holds the file chosen in it the time before.
            frm.ofd.FileName = strOther
            Answering(DialogResult.Cancel, Sub() ClickItem(frm.tsMain, "Open"))
            Assert.AreEqual(strFile, frm.ssMain.Items(0).Text)
            Assert.AreEqual(strFile, Settings.Database)
        Finally
            CloseMainWindow()
        End Try
    End Sub

    <Test>
    Public Sub OwnLineIsWrittenAndItsChildShownBold()
        Dim strFile As String = FamilyDatabase()
        Dim frm As frmMain = StartAt(strFile, 5)
        Try
            Using frmLine As New frmLineage
                Run(frmLine, "Anlinje", frm.strConn, 5L)
            End Using
            Assert.AreEqual(5L, Scalar(strFile, "SELECT COUNT(*) FROM Lineage"))
            frm.GetProband(3)
            Dim lvi As ListViewItem = frm.lvwFamily.Items.Cast(Of ListViewItem).First(Function(x) x.Text.Trim = "Erik Berg")
            Assert.IsTrue(lvi.Font.Bold)
        Finally
            CloseMainWindow()
        End Try
    End Sub

    <Test>
    Public Sub PrintBooksOfDescendantsAndAncestorsAreBuilt()
        Dim strConn As String = ConnStr(FamilyDatabase())
        Using frm As New frmPrint
            Dim strBook As String = Run(frm, "CreateBookDescendants", strConn, 1L, "Ättlingar till Nils Berg")
            StringAssert.Contains("<h1>Ättlingar till Nils Berg</h1>", strBook)
            StringAssert.Contains("Olof Berg, född 1850-10-03, <strong>tabell 2</strong>", strBook)
            StringAssert.Contains("<strong>Tabell 2</strong>", strBook)
            StringAssert.Contains("Erik Berg, född 1880<br>", strBook)
            ' A person without a family gets a table of his own.
            StringAssert.Contains("<strong>Tabell 1</strong>", Run(frm, "CreateBookDescendants", strConn, 5L, "Erik"))
            strBook = Run(frm, "CreateBookAncestors", strConn, "Anor till Erik Berg", 5L, 10D)
            StringAssert.Contains("<p><strong>Farfar</strong></p><p>Nils Berg</p>", strBook)
            StringAssert.Contains("<p>Född cirka 1825</p>", strBook)
        End Using
    End Sub

    <Test>
    Public Sub SettingsAreAppliedToMainWindowAndKept()
        Dim frm As frmMain = StartAt(FamilyDatabase(), 3)
        Dim clrProband As Color = Settings.BackgroundColorProband
        Dim bolDoubleClick As Boolean = Settings.NavigateDoubleClick
        Dim bolSiblings As Boolean = Settings.ShowSiblings
        Dim strUnknown As String = Settings.UnknownParent
        Try
            Dim frmSet As New frmSettings
            frmSet.Show()
            frmSet.btnBackgroundColorProband.BackColor = Color.Khaki
            frmSet.rbClick.Checked = True
            frmSet.chkShowSiblings.Checked = True
            frmSet.txtUnknownParent.Text = "Okänd"
            frmSet.btnOK.PerformClick()
            Assert.AreEqual(Color.Khaki.ToArgb, frm.lblProband.BackColor.ToArgb)
            Assert.IsTrue(frm.pnlSiblings.Visible)
            Assert.IsFalse(Settings.NavigateDoubleClick)
            StringAssert.Contains("<UnknownParent>Okänd</UnknownParent>", File.ReadAllText(strXml))
        Finally
            Settings.BackgroundColorProband = clrProband
            Settings.NavigateDoubleClick = bolDoubleClick
            Settings.ShowSiblings = bolSiblings
            Settings.UnknownParent = strUnknown
            Settings.Save()
            CloseMainWindow()
        End Try
    End Sub

    <Test>
    Public Sub HelpClosesAndLeavesMainWindowEnabled()
        Dim frm As frmMain = StartAt(FamilyDatabase(), 3)
        Try
            Dim frmHlp As frmHelp = Global.Genealogen.My.MyProject.Forms.frmHelp
            Dim tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, Sub()
                                     tmr.Stop()
                                     Run(frmHlp, "tsHelp_ItemClicked", frmHlp.tsHelp, New ToolStripItemClickedEventArgs(frmHlp.tsHelp.Items("Exit")))
                                 End Sub
            tmr.Start()
            frmHlp.ShowDialog()
            Assert.IsTrue(frmHlp.IsDisposed)
            Assert.IsTrue(frm.Enabled)
        Finally
            CloseMainWindow()
        End Try
    End Sub

    <Test>
    Public Sub ImportedMarriageWithoutDivorceHasNoDivorceDate()
        Dim strGed As String = Path.Combine(Path.GetTempPath(), "gen_" & Guid.NewGuid().ToString("N") & ".ged")
        File.WriteAllLines(strGed, {"0 HEAD", "0 @I1@ INDI", "1 SEX M", "0 @I2@ INDI", "1 SEX F",
                                    "0 @F1@ FAM", "1 HUSB @I1@", "1 WIFE @I2@", "1 MARR", "2 DATE 24 JUN 1848", "0 TRLR"})
        Dim strFile As String = NewDatabase()
        modGedcom.ImportGedcom(strGed, strFile)
        Assert.AreEqual("1848-06-24", Scalar(strFile, "SELECT MarriageDate FROM Marriages WHERE FamilyID = 1"))
        Assert.IsInstanceOf(Of DBNull)(Scalar(strFile, "SELECT DivorceDate FROM Marriages WHERE FamilyID = 1"))
    End Sub

    <Test>
    Public Sub NoteKeepsItsEmptyLineThroughExportAndImport()
        Dim strFile As String = FamilyDatabase()
        Dim strNote As String = "Första raden" & vbCrLf & vbCrLf & "Tredje raden"
        Exec(strFile, "INSERT INTO Notes (IndividualID, Description) VALUES (3, ?)", strNote)
        Dim strGed As String = Path.ChangeExtension(strFile, ".ged")
        modGedcom.ExportToGedcom(ConnStr(strFile), strGed)
        Dim strFile2 As String = NewDatabase()
        modGedcom.ImportGedcom(strGed, strFile2)
        Assert.AreEqual(strNote, Scalar(strFile2, "SELECT Description FROM Notes WHERE IndividualID = 3"))
    End Sub
End Class
