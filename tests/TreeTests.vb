''' <summary>
''' The tree tab: antabell, antavla, stamtabell and stamtavla made from the main window's buttons for
''' the start person, each dialog answered as a user answers it. The person (id 101) has three
''' generations of ancestors on both sides, the ancestor with Kekulé number k having id 100 + k, and
''' three generations of descendants. Reports written as files land beside the program
''' (Application.StartupPath); those folders are removed again.
''' </summary>
<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class TreeTests
    ''' <summary>
    ''' These are the report folders the tree buttons may create beside the program.
    ''' </summary>
    Private ReadOnly strFolders() As String = {"antabell", "ansedlar", "antavla", "stamtabell", "stamtavla"}
    Private lstNewFolders As List(Of String)
    Private frm As frmMain

    <SetUp>
    Public Sub StartOnFamilyTree()
        ' Only folders missing before the test are recorded, so TearDown deletes what the test
        ' made and nothing that was already there.
        lstNewFolders = strFolders.Select(Function(s) Path.Combine(Application.StartupPath, s)).Where(Function(s) Not Directory.Exists(s)).ToList()
        Dim strFile As String = NewDatabase()
        Dim strAncestors() As String = {"Per* Ek M 1930-01-01", "Karl Ek M 1900-02-02", "Maria Lind F 1901-03-03", "Johan Ek M 1870-04-04",
            "Anna Berg F 1871-05-05", "Erik Lind M 1872-06-06", "Stina Holm F 1873-07-07", "Olof Ek M 1840-08-08", "Greta Sten F 1841",
            "Nils Berg M 1842", "Kerstin Dahl F 1843", "Anders Lind M 1844", "Brita Ros F 1845", "Lars Holm M 1846", "Elin Sjö F 1847"}
        For k = 1 To 15
            Dim s() As String = strAncestors(k - 1).Split(" "c)
            AddPerson(strFile, 100 + k, s(0), s(1), s(2), s(3))
            ' For k below 8, family k has father 100 + 2k, mother 101 + 2k and child 100 + k. For
            ' example, k = 1 gives parents 102 and 103 for 101, and k = 7 gives 114 and 115 for
            ' 107. Persons 108 to 115 get no parents.
            If k < 8 Then AddFamily(strFile, k, 100 + 2 * k, 101 + 2 * k, 100 + k)
        Next
        ' These descendants and spouses are all born 1960-01-01, as the report assertions expect.
        For Each strPerson In {"150 Gustav Ek M", "200 Eva Sund F", "201 Lars Ek M", "202 Karin Ek F", "300 Ida Falk F", "301 Bo Ek M", "400 Lena Ström F", "401 Sara Ek F"}
            Dim s() As String = strPerson.Split(" "c)
            AddPerson(strFile, CLng(s(0)), s(1), s(2), s(3), "1960-01-01")
        Next
        ' Person 150 becomes a second child of family 1, a sibling of the start person.
        Exec(strFile, "INSERT INTO Children (FamilyID, SortOrder, IndividualID) VALUES (1, 2, 150)")
        ' Descendants go down three generations: 101 has children 201 and 202, 201 has 301, and
        ' 301 has 401.
        AddFamily(strFile, 20, 101, 200, 201, 202)
        AddFamily(strFile, 21, 201, 300, 301)
        AddFamily(strFile, 22, 301, 400, 401)
        Exec(strFile, "INSERT INTO Notis (IndividualID, SortOrder, Notis) VALUES (201, 1, 'Yrke: snickare'), (202, 1, 'Titel: fröken'), (202, 2, 'Yrke: sömmerska'), (201, 2, 'Flyttade till Amerika')")
        Exec(strFile, "INSERT INTO Notes (IndividualID, Description) VALUES (101, 'Flyttade till stan.')")
        frm = StartMainWindow(strFile, 101)
        ' Index 1 is the tree tab that holds the report buttons.
        frm.tabMain.SelectedIndex = 1
        Application.DoEvents()
    End Sub

    <TearDown>
    Public Sub CloseAndRemoveReports()
        CloseMainWindow()
        For Each strFolder In lstNewFolders
            If Directory.Exists(strFolder) Then Directory.Delete(strFolder, True)
        Next
    End Sub

    ''' <summary>Clicks a tree-tab button and answers the dialog it opens as soon as it is shown.</summary>
    Private Shared Sub ClickAndAnswer(Of T As Form)(btn As Button, answer As Action(Of T))
        ' The dialog is modal, so PerformClick blocks until it closes. The timer ticks inside the
        ' modal loop and answers the dialog from there.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim dlg As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                 If dlg IsNot Nothing AndAlso dlg.Visible Then
                                     ' Stopping first makes the answer run once, even if it takes
                                     ' longer than a tick.
                                     tmr.Stop()
                                     answer(dlg)
                                 End If
                             End Sub
        tmr.Start()
        btn.PerformClick()
        tmr.Dispose()
        Application.DoEvents()
    End Sub

    Private Shared Function ReadReport(strFolder As String, lngID As Long) As String
        Return File.ReadAllText(Path.Combine(Application.StartupPath, strFolder, lngID.ToString & ".html"))
    End Function

    <Test>
    Public Sub AntabellWritesNumberedTableAnsedlarAndAntavlorUpToChosenGeneration()
        Dim lstCategories As New List(Of String)
        ClickAndAnswer(Of frmAntabell)(frm.btnAntabell, Sub(dlg)
                                                             dlg.optStradonitz.Checked = True
                                                             dlg.cboMaxGen.Text = "3"
                                                             dlg.chkCreateAnsedlar.Checked = True
                                                             dlg.chkNotis.Checked = True
                                                             lstCategories.AddRange(dlg.cboNotis.Items.Cast(Of Object).Select(Function(o) o.ToString))
                                                             dlg.cboNotis.Text = "Yrke"
                                                             dlg.chkCreateAntavlor.Checked = True
                                                             dlg.cboAntalGenerationer.Text = "2"
                                                             dlg.cmdOK.PerformClick()
                                                         End Sub)

        ' The note without a colon has no category; the list offers the others.
        CollectionAssert.AreEquivalent({"Titel", "Yrke"}, lstCategories)
        Dim strTable As String = ReadReport("antabell", 101)
        StringAssert.Contains("<th colspan=""4"">Generation 3</th></tr>" & vbCrLf & "<tr><td>4</td><td><a href=""../ansedlar/104.html"">Johan Ek</a></td><td>1870-04-04</td>", strTable)
        StringAssert.Contains("<tr><td>7</td><td><a href=""../ansedlar/107.html"">Stina Holm</a>", strTable)
        StringAssert.DoesNotContain("Olof", strTable)
        Dim strAnsedel As String = ReadReport("ansedlar", 101)
        StringAssert.Contains("Far: <a href=""102.html"">Karl Ek", strAnsedel)
        ' With category Yrke chosen, Karin's Yrke note is shown and her Titel note "fröken" is
        ' left out.
        StringAssert.Contains("Karin Ek, född 1960-01-01, Yrke: sömmerska<br>", strAnsedel)
        StringAssert.DoesNotContain("fröken", strAnsedel)
        ' Olof, who is beyond the chosen generation, is still named as father in 104's ansedel,
        ' but as plain text.
        StringAssert.Contains("Far: Olof Ek, född 1840-08-08<br>", ReadReport("ansedlar", 104))
        StringAssert.Contains("<small>3</small><br><strong>Anna Berg</strong>", ReadReport("antavla", 102))
        StringAssert.DoesNotContain("<small>4</small>", ReadReport("antavla", 102))
        Assert.IsFalse(File.Exists(Path.Combine(Application.StartupPath, "ansedlar", "108.html")))
    End Sub

    <Test>
    Public Sub AntabellByRelationNamesEachAncestor()
        ' Called directly with 4 generations. Farmor is 105, the father's mother. Morfars far is
        ' 112, the father of 106, who is the father of mother 103.
        Dim strHTML As String = CreateAntabell(frm.strConn, frm.lngProband, 4, False, False)
        StringAssert.Contains("<tr><td>Farmor</td><td>Anna Berg</td>", strHTML)
        StringAssert.Contains("<tr><td>Morfars far</td><td>Anders Lind</td>", strHTML)
        StringAssert.Contains("Generation 4", strHTML)
    End Sub

    <Test>
    Public Sub AntavlaPlacesEachPersonBesideBothParents()
        ClickAndAnswer(Of frmAntavla)(frm.btnAntavla, Sub(dlg)
                                                           dlg.cboMaxGen.SelectedIndex = 3
                                                           dlg.rbColor.Checked = True
                                                           dlg.cmdOK.PerformClick()
                                                       End Sub)

        ' The handler shows the chart in wb, which keeps no page here: build it again from the choices.
        Dim strHTML As String = CreateAntavla(frm.strConn, frm.lngProband, modStamtavla.intMaxGen, modAntabell.bolColor)
        ' Rowspans halve with each generation, 4 for Per, 2 for Karl and 1 for Stina, so each
        ' person sits beside both parents.
        StringAssert.Contains("<tr><td rowspan=""4"" class=""bg-green""><small>1</small><br><strong>Per Ek</strong><br>* 1930-01-01</td>" &
            "<td rowspan=""2"" class=""bg-blue""><small>2</small><br><strong>Karl Ek</strong>", strHTML)
        StringAssert.Contains("<tr><td rowspan=""1"" class=""bg-red""><small>7</small><br><strong>Stina Holm</strong>", strHTML)
        StringAssert.DoesNotContain("<small>8</small>", strHTML)
    End Sub

    <Test>
    Public Sub StamtabellWritesATableForEachMarriedDescendant()
        ClickAndAnswer(Of frmStamtabell)(frm.btnStamtabell, Sub(dlg)
                                                                 dlg.chkCreateFile.Checked = True
                                                                 dlg.chkIncludeDescription.Checked = True
                                                                 dlg.cmdOK.PerformClick()
                                                             End Sub)

        Dim strHTML As String = ReadReport("stamtabell", 101)
        StringAssert.Contains("<p>Flyttade till stan.</p>", strHTML)
        ' Lars has a family, so his line links to his own table 2.
        StringAssert.Contains("Lars Ek, född 1960-01-01, <a href=""#t2"">tabell 2</a>", strHTML)
        ' Bo's family gets table 3.
        StringAssert.Contains("<strong>TABELL 3</strong><br><img", strHTML)
        ' Sara has no family, so she is listed without a table link.
        StringAssert.Contains("Sara Ek, född 1960-01-01<br>", strHTML)
    End Sub

    <Test>
    Public Sub StamtavlaStopsAtChosenGeneration()
        ClickAndAnswer(Of frmStamtavla)(frm.btnStamtavla, Sub(dlg)
                                                               ' This index stops the stamtavla at Bo's generation,
                                                               ' so Sara is absent.
                                                               dlg.cboMaxGen.SelectedIndex = 3
                                                               dlg.chkCreateFile.Checked = True
                                                               dlg.cmdOK.PerformClick()
                                                           End Sub)

        Dim strHTML As String = ReadReport("stamtavla", 101)
        StringAssert.Contains("<li>" & vbCrLf & "Bo Ek" & vbCrLf & "</li>", strHTML)
        StringAssert.DoesNotContain("Sara", strHTML)
    End Sub

    <Test>
    Public Sub CancelBuildsNothing()
        ' The flags are set to True first, so the empty folders show that Cancel, and not leftover
        ' False values, kept files from being written.
        modStamtabell.bCreateFile = True
        modStamtavla.bolSaveToFile = True
        modAntabell.bCreateAnsedlar = True
        ClickAndAnswer(Of frmAntabell)(frm.btnAntabell, Sub(dlg) dlg.cmdCancel.PerformClick())
        ClickAndAnswer(Of frmStamtabell)(frm.btnStamtabell, Sub(dlg) dlg.cmdCancel.PerformClick())
        ClickAndAnswer(Of frmStamtavla)(frm.btnStamtavla, Sub(dlg) dlg.cmdCancel.PerformClick())

        For Each strFolder In lstNewFolders
            Assert.IsFalse(Directory.Exists(strFolder), strFolder)
        Next
    End Sub
End Class
