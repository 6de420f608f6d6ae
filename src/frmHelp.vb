''' <summary>
''' Builds and shows a fixed Swedish help page. Load adds Print and Exit buttons to tsHelp with
''' images from frmMain.ils32, then assigns the HTML returned by GetHTML to wb.DocumentText.
''' tsHelp_ItemClicked dispatches on the Name each button was given in Load, so those names and the
''' Case labels must stay identical. GetHTML builds the page piece by piece, adding the Anarkiv
''' paragraph only when bolAnarkiv is true and embedding icons as base64 data from GetImageString.
''' The page is built once per Load, and Exit disposes the form, so each opening builds it again.
''' </summary>
Public Class frmHelp
    Private Sub frmHelp_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = "Hjälp"
        With tsHelp
            ' ImageScalingSize is set to 32 by 32 so the button images are drawn at that size
            ' rather than scaled to the ToolStrip default of 16 by 16.
            .ImageList = frmMain.ils32
            .ImageScalingSize = New Size(32, 32)
            ' The button gets empty text, so only its image shows and the tooltip set below
            ' carries the label. Items(0) and Items(1) refer to these two buttons only if the
            ' strip holds no other items before Load runs.
            .Items.Add(New ToolStripButton("", frmMain.ils32.Images("Print")))
            ' This Name is the key matched by tsHelp_ItemClicked; renaming it here without
            ' changing the Case label leaves the button doing nothing.
            .Items(0).Name = "Print"
            .Items(0).ToolTipText = "Skriv ut"
            .Items.Add(New ToolStripButton("", frmMain.ils32.Images("Exit")))
            .Items(1).Name = "Exit"
            .Items(1).ToolTipText = "Stäng"
        End With
        ' The page is assigned once, after the toolstrip is set up. GetHTML reads bolAnarkiv at
        ' this moment, so a later change to it shows only when the form is opened again.
        wb.DocumentText = GetHTML()
    End Sub

    Private Sub tsHelp_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles tsHelp.ItemClicked
        ' Items are told apart by Name, not by position or text; a click on an item whose Name
        ' matches neither case does nothing.
        Select Case e.ClickedItem.Name
            Case "Print"
                ' The preview uses the page assigned in Load, so printed output matches the HTML
                ' from GetHTML.
                wb.ShowPrintPreviewDialog()
            Case "Exit"
                ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
                Me.Close() : Me.Dispose()
        End Select
    End Sub

    ''' <summary>
    ''' Returns one complete HTML document built by appending fixed fragments in order: head with
    ''' inline styles, a contents list, then one section per entry. Each section heading carries an
    ''' id that a contents link points to, so adding a section needs both a list item in the
    ''' contents and a matching id on its heading.
    ''' </summary>
    Private Function GetHTML() As String
        Dim strHTML As String = "<!DOCTYPE html>"

        strHTML += "<html>"
        strHTML += "<head>"
        strHTML += "<title>Hjälp</title>"
        strHTML += "<meta charset=""utf-8"">"
        strHTML += "<style>"
        strHTML += "body {font-family:'Segoe UI', Tahoma, Geneva, Verdana, sans-serif;font-size:1rem;}"
        strHTML += ".d-none {display:none!important;}"
        ' fw-bold styles the dt terms in the search section, so the class name here and on those
        ' elements must match.
        strHTML += ".fw-bold {font-weight:bold;}"
        strHTML += "</style>"
        strHTML += "</head>"

        strHTML += "<body>"
        strHTML += "<h1>Innehåll</h1>"
        strHTML += "<ul>"
        ' Each href fragment, such as #new, must equal the id of a heading further down, otherwise
        ' clicking the link moves nowhere.
        strHTML += "<li><a href=""#new"">Skapa ny databas</a></li>"
        strHTML += "<li><a href=""#open"">Öppna databas</a></li>"
        strHTML += "<li><a href=""#import"">Importera databas</a></li>"
        strHTML += "<li><a href=""#export"">Exportera databas</a></li>"
        strHTML += "<li><a href=""#registration"">Inmatning</a></li>"
        strHTML += "<li><a href=""#trees"">Släktträd</a></li>"
        strHTML += "<li><a href=""#lineage"">Eget led</a></li>"
        strHTML += "<li><a href=""#search"">Sökning</a></li>"
        strHTML += "<li><a href=""#statistics"">Statistik</a></li>"
        strHTML += "<li><a href=""#settings"">Inställningar</a></li>"
        strHTML += "</ul>"

        '------------------------------------------------------------------------
        strHTML += "<h2 id=""new"">Skapa ny databas</h2>"
        strHTML += "<p>Skapa en ny databas genom att klicka på ""Arkiv"" och ""Ny databas..."" eller klicka på knappen ""Ny databas"". En dialogruta visas där du bläddrar dig fram till en lämplig mapp att spara databasen i. Skriv in ett namn och spara. Databasen sparas i Microsoft Access-format.</p>"

        '------------------------------------------------------------------------
        strHTML += "<h2 id=""open"">Öppna databas</h2>"
        strHTML += "<p>Öppna en befintlig databas genom att klicka på ""Arkiv"" och ""Öppna databas..."" eller klicka på knappen ""Öppna databas"".</p>"

        '------------------------------------------------------------------------
        strHTML += "<h2 id=""import"">Importera databas</h2>"
        strHTML += "<p>Det går att importera grundläggande information från GEDCOM-filer. Exempelvis importeras inte mediaobjekt och inte alla typer av källor.</p>"
        ' Only this paragraph depends on bolAnarkiv; the import heading and the GEDCOM paragraph
        ' are always included, so with bolAnarkiv false the section has a single paragraph.
        If bolAnarkiv Then
            strHTML += "<p>Det går även att konvertera en databas från Anarkiv. Klicka på Arkiv och Importera. Yrken importeras från notiser om de börjar med Yrke:. Titlar importeras om de börjar med Titel:. Egna skapade tabeller importeras inte. Faddrar och hemman importeras inte.</p>"
        End If
        '------------------------------------------------------------------------
        strHTML += "<h2 id=""export"">Exportera databas</h2>"
        strHTML += "<p>Det går att exportera en databas till GEDCOM-format för att utbyta data med andra system. Till exempel kan en GEDCOM-fil importeras till Ancestry och flera andra system. Klicka på Arkiv och Exportera.</p>"

        '------------------------------------------------------------------------
        strHTML += "<h2 id=""registration"">Inmatning</h2>"
        strHTML += "<p>Börja med att mata in en ny person genom att högerklicka i fältet för aktuell person eller klicka på knappen ""Ny person"". Ett nytt fönster öppnas. Mata in de uppgifter du känner till om personen.</p>"
        strHTML += "<p>För att visa vilket av förnamnen som är tilltalsnamnet, skriver du en asterisk (*) direkt efter tilltalsnamnet.</p>"
        strHTML += "<p>Fortsätt sedan med att mata in föräldrar och barn. Barn och gemål matas in via klick på knapp eller via menyn ""Redigera"".</p>"
        strHTML += "<p>Genom att högerklicka på ett befintligt barn, och sedan klicka på ""Klona..."" kan du mata in ett nytt barn med namn och födelseuppgifter förifyllt från befintligt barn.</p>"

        '------------------------------------------------------------------------
        strHTML += "<h3>Redigering</h3>"
        strHTML += "<p>Dessa varianter finns för att redigera en befintlig person:</p>"
        strHTML += "<ul>"
        ' Each icon is embedded as a data URI: GetImageString's result is placed directly after
        ' base64, so it must be base64 text of PNG data for the named image, and the alt text is
        ' shown if it is not.
        strHTML += "<li>Högerklicka på aktuell person, eller klicka på ""Redigera"" och ""Lägg till/redigera aktuell person..."", eller knappen ""Redigera aktuell person"" <img src = ""data:image/png;base64," & GetImageString("NotepadLight16") & """ alt=""Anteckningsblock""></li>"
        strHTML += "<li>Högerklicka på far eller mor, eller klicka på ""Redigera"" och ""Lägg till/redigera far..."" eller ""Lägg till/redigera mor..."", eller knapparna ""Far"" <img src = ""data:image/png;base64," & GetImageString("Man16") & """ alt=""Man""> eller ""Mor"" <img src = ""data:image/png;base64," & GetImageString("Woman16") & """ alt=""Kvinna""></li>"
        strHTML += "<li>Högerklicka på farfar, farmor, morfar eller mormor</li>"
        strHTML += "<li>Högerklicka på ett barn och klicka på ""Redigera...""</li>"
        strHTML += "</ul>"

        '------------------------------------------------------------------------
        strHTML += "<h3>Datum</h3>"
        strHTML += "<p>Giltiga format för inmatning av datum är dessa:<ul><li>yyyy-mm-dd</li><li>yyyy-mm</li><li>yyyy</li></ul></p>"

        '------------------------------------------------------------------------
        strHTML += "<h2 id=""trees"">Släktträd</h2>"
        strHTML += "<p>Här kan du skapa antabell, antavla, stamtabell och stamtavla för aktuell person.</p>"
        strHTML += "<p>Klicka i tavlan och tryck på tangenterna Ctrl och - för att zooma ut, och Ctrl och + för att zooma in.</p>"

        '------------------------------------------------------------------------
        strHTML += "<h2 id=""lineage"">Eget led</h2>"
        strHTML += "<p>Det går att följa det egna ledet genom att ett barn visas fetstilt.</p>"
        strHTML += "<p>Gör personen du vill utgå ifrån som aktuell person. Klicka på ""Verktyg"" och ""Eget led..."". Klicka sedan på knappen ""Skapa eget led"" och vänta tills processen är klar.</p>"

        '------------------------------------------------------------------------
        strHTML += "<h2 id=""search"">Sökning</h2>"
        strHTML += "<p>Klicka på knappen med ett förstoringsglas. Ett nytt fönster öppnas. Här finns fyra flikar med olika sökningar.</p>"
        ' A definition list pairs each search tab name, made bold through fw-bold, with its
        ' description; the four dt entries match the four tabs the paragraph above announces.
        strHTML += "<dl>"
        strHTML += "<dt class=""fw-bold"">Sök person</dt>"
        strHTML += "<dd>Sök personer med olika kombinationer av sökkriterier.</dd>"
        strHTML += "<dt class=""fw-bold"">Sök släktingar</dt>"
        strHTML += "<dd>Sök syskon, kusiner, sysslingar, bryllingar och pysslingar.</dd>"
        strHTML += "<dt class=""fw-bold"">Sök relation</dt>"
        strHTML += "<dd>Sök två personer och kontrollera om de är släkt med varandra.</dd>"
        strHTML += "<dt class=""fw-bold"">Sök soldat</dt>"
        strHTML += "<dd>Sök alla soldater.</dd>"
        strHTML += "</dl>"

        '------------------------------------------------------------------------
        strHTML += "<h2 id=""statistics"">Statistik</h2>"
        strHTML += "<p>Klicka på ""Verktyg"" och ""Statistik..."" för att visa statistik.</p>"

        '------------------------------------------------------------------------
        strHTML += "<h2 id=""settings"">Inställningar</h2>"
        strHTML += "<p>Klicka på ""Verktyg"" och ""Inställningar..."".</p>"
        strHTML += "<p>Under fliken ""Font och färg"" kan du ändra utseendet i programmet.</p>"
        strHTML += "<p>Under fliken ""Datum"" kan bestämma brytpunkten för när patrynymikon slutade användas. Denna funktion används för att ge förslag på efternamn när nya personer matas in.</p>"
        strHTML += "<p>Under fliken ""Navigering"" kan du välja om du vill navigera i släktträdet med enkelklick eller dubbelklick. Här kan du även välja om du vill se aktuell persons syskon i en rullgardinsmeny.</p>"
        ' Closing body and then html here completes the document; nothing is appended after this
        ' point, so the returned string is well formed only if every earlier fragment closed its
        ' own tags.
        strHTML += "</body>"

        strHTML += "</html>"

        Return strHTML
    End Function
End Class
