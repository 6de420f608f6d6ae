Imports System.IO

''' <summary>
''' Holds both directions of GEDCOM conversion. ExportToGedcom reads an OLE DB database and writes
''' GEDCOM lines. ImportGedcom parses a GEDCOM file into the three module lists and then writes them
''' to the database. All work runs on the calling form's thread; status text on frmExport or
''' frmImport and DoEvents calls keep the form repainting.
''' </summary>
Module modGedcom

#Region "Structures"
    ''' <summary>
    ''' Holds the parsed INDI records of the current import. ImportGedcom clears this list before
    ''' ParseGedcom fills it, then hands it to SaveIndividualsToDatabase. ReadOnly fixes only the
    ''' list reference; its contents change on every import.
    ''' </summary>
    Private ReadOnly Individuals As New List(Of INDI)
    ''' <summary>
    ''' Holds the parsed FAM records, filled by ParseGedcom through GetFamily. They are saved last,
    ''' by SaveFamiliesToDatabase, once the individuals exist in the database.
    ''' </summary>
    Private ReadOnly Families As New List(Of FAM)
    ''' <summary>
    ''' Holds the parsed SOURCE records. They are saved first so that the pointer lookups made while
    ''' saving individuals can find them by Xref.
    ''' </summary>
    Private ReadOnly Sources As New List(Of SOURCE)

    Public Structure INDI
        Dim ID As String
        Dim Name As String
        Dim NameGivn As String
        Dim NameSurn As String
        Dim Gender As String
        Dim Birt As String
        Dim BirtDate As String
        Dim BirtPlac As String
        Dim BirtNote As String
        Dim BirtSour As String
        Dim BirtSourPage As String
        ''' <summary>
        ''' True only when the birth SOUR value starts with "@". BirtSour then holds the source xref
        ''' without its "@" signs, and GetSourceWithPointer looks it up as Xref.
        ''' </summary>
        Dim BirthSourIsPointer As Boolean
        Dim Chr As String
        Dim ChrDate As String
        Dim ChrPlac As String
        Dim Occu As String
        Dim Titl As String
        ''' <summary>
        ''' Stays Nothing until GetIndividual meets the record's own level-0 line, where a new list
        ''' is created. SaveIndividualsToDatabase checks for Nothing before saving residences.
        ''' </summary>
        Dim Residences As List(Of RESIDENCE)
        Dim Deat As String
        Dim DeatDate As String
        Dim DeatPlac As String
        Dim DeatCaus As String
        Dim DeatNote As String
        Dim DeatSour As String
        Dim DeatSourPage As String
        ''' <summary>
        ''' Follows the same rule as BirthSourIsPointer, but for the death source.
        ''' </summary>
        Dim DeatSourIsPointer As Boolean
        Dim Buri As String
        Dim BuriDate As String
        Dim BuriPlac As String
        Dim IndiNote As String
    End Structure

    ''' <summary>
    ''' One residence, used in both directions. On export, GetResidences fills place and date from a
    ''' database row and leaves ID Nothing. On import, GetResidenceFromGedcom fills it and
    ''' GetIndividual sets ID to the owner's individual ID, which SaveResidencesToDatabase requires
    ''' to be non-empty.
    ''' </summary>
    Public Structure RESIDENCE
        Dim ID As String
        Dim ResiDate As String
        Dim ResiPlac As String

        ''' <summary>
        ''' Sets place and date only; ID stays Nothing, and the export path never reads it.
        ''' </summary>
        Sub New(strResidence As String, strResidenceDate As String)
            ResiPlac = strResidence
            ResiDate = strResidenceDate
        End Sub
    End Structure

    Public Structure FAM
        Dim FamID As String
        Dim Husb As String
        Dim Wife As String
        ''' <summary>
        ''' GetFamily always assigns a list here, possibly empty, so SaveFamiliesToDatabase can read
        ''' Count without a Nothing check.
        ''' </summary>
        Dim Children As List(Of String)
        Dim Enga As String
        Dim EngaDate As String
        Dim EngaPlac As String
        Dim Marr As String
        Dim MarrBann As String
        Dim MarrDate As String
        Dim MarrPlac As String
        Dim MarrNote As String
        Dim MarrSour As String
        Dim Div As String
        Dim DivDate As String
        Dim DivPlac As String
        Dim DivNote As String
    End Structure

    Public Structure SOURCE
        Dim ID As String
        Dim Titl As String
        Dim Auth As String
        Dim Note As String
        Dim Publ As String
        Dim PublDate As String
        Dim PublPlac As String
    End Structure

    ''' <summary>
    ''' Level and tag of the line that GetFamily, GetIndividual or GetSource is currently scanning.
    ''' intLevel receives the level as text and converts it implicitly, so the first token of each
    ''' line is expected to be a number.
    ''' </summary>
    Public Structure LINEINFO
        Dim intLevel As Integer
        Dim strTag As String
    End Structure
#End Region

#Region "Export to GEDCOM"
    ''' <summary>
    ''' Turns a date as stored in the database into GEDCOM date text. Real dates are reformatted
    ''' according to how many hyphen-separated parts they have. The qualifier words "cirka", "före"
    ''' and "efter" become ABT, BEF and AFT prefixes, and a two-part non-date such as "1850-1860"
    ''' becomes "BET 1850 AND 1860". Anything else is returned unchanged. The checks run in this
    ''' order, so a two-part text that IsDate accepts, such as a year and month, is treated as a
    ''' date rather than a range.
    ''' </summary>
    Private Function ConvertDate(strDate As String) As String

        ' Starting from the input means unrecognised text is written to the file exactly as
        ' stored.
        Dim strReturn As String = strDate
        ' One split serves two decisions: the part count picks the date precision, and it also
        ' detects the from-to range form.
        Dim arrDate As String() = strDate.Split(New Char() {"-"c})

        If IsDate(strDate) Then
            Dim dtm As Date = CDate(strDate)
            ' Two parts give month and year, three give day, month and year; for example
            ' "1850-03-07" gives "7 Mar 1850". The en-US culture keeps English month abbreviations
            ' whatever the machine's culture, and ProperCase capitalises only the first letter of
            ' each word.
            If arrDate.Length = 2 Then
                strReturn = StrConv(dtm.ToString("MMM yyyy", Globalization.CultureInfo.CreateSpecificCulture("en-US")), VbStrConv.ProperCase)
            ElseIf arrDate.Length = 3 Then
                strReturn = StrConv(dtm.ToString("d MMM yyyy", Globalization.CultureInfo.CreateSpecificCulture("en-US")), VbStrConv.ProperCase)
            End If
        ElseIf InStr(strDate.ToLower, "cirka") > 0 Then
            strReturn = "ABT " & Replace(strReturn, "cirka", "", Compare:=CompareMethod.Text).Trim
        ElseIf InStr(strDate.ToLower, "före") > 0 Then
            strReturn = "BEF " & Replace(strReturn, "före", "", Compare:=CompareMethod.Text).Trim
        ElseIf InStr(strDate.ToLower, "efter") > 0 Then
            strReturn = "AFT " & Replace(strReturn, "efter", "", Compare:=CompareMethod.Text).Trim
        ElseIf arrDate.Length = 2 AndAlso Len(arrDate(0)) > 0 AndAlso Len(arrDate(1)) > 0 Then
            strReturn = "BET " & arrDate(0) & " AND " & arrDate(1)
        End If

        Return strReturn

    End Function

    ''' <summary>
    ''' Writes the whole database as one GEDCOM file: the header, one INDI record per row of the
    ''' person query, one FAM record per distinct FamilyID, then the trailer. The file is opened
    ''' before the database, and the trailer and Close come after the Try. So even when a query
    ''' fails and the message box is shown, the file still ends with "0 TRLR". GetResidences,
    ''' GetFamilies, GetSpouses, GetChildren and GetMarriage all run on the one connection opened
    ''' here.
    ''' </summary>
    Public Sub ExportToGedcom(strConn As String, strGedcomFile As String)

        ' The second argument, False, opens the file for overwrite rather than append, so an
        ' existing file is replaced.
        Dim fsObj As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strGedcomFile, False)

        ' Each line's level number places it under the closest earlier line of one level less.
        ' VERS and FORM belong to GEDC, and the level-3 VERS belongs to FORM.
        fsObj.WriteLine("0 HEAD")
        fsObj.WriteLine("1 GEDC")
        fsObj.WriteLine("2 VERS 5.5.1")
        fsObj.WriteLine("2 FORM LINEAGE-LINKED")
        fsObj.WriteLine("3 VERS 5.5.1")
        fsObj.WriteLine("1 CHAR UTF-8")
        ' The product name and version come from the running application, so SOUR names whatever
        ' program performs this export.
        fsObj.WriteLine("1 SOUR " & Application.ProductName)
        fsObj.WriteLine("2 NAME " & Application.ProductName)
        fsObj.WriteLine("2 VERS " & Application.ProductVersion)
        fsObj.WriteLine("3 WWW www.genealogy-software.example")
        ' Formatted with the en-US culture so the header date uses English month abbreviations
        ' regardless of the machine's culture.
        Dim strDate As String = StrConv(Now.ToString("d MMM yyyy", Globalization.CultureInfo.CreateSpecificCulture("en-US")), VbStrConv.ProperCase)
        fsObj.WriteLine("1 DATE " & strDate)
        ' Only the file name is recorded, without its folder.
        fsObj.WriteLine("1 FILE " & My.Computer.FileSystem.GetName(strGedcomFile))
        fsObj.WriteLine("1 LANG Swedish")

        Dim conn As OleDb.OleDbConnection = New OleDb.OleDbConnection
        conn.ConnectionString = strConn
        Try
            conn.Open()
            ' Everything below runs only with an open connection. A failing Open throws straight
            ' into the Catch, and then only the trailer follows the header.
            If conn.State = ConnectionState.Open Then
                Dim cmd As New OleDb.OleDbCommand()
                cmd.Connection = conn

                ' The left joins keep every person, even one without a note, parent family or
                ' source. Columns that occur in more than one joined table are read below by
                ' alias-qualified names such as "p.IndividualID" and "s1.Title"; unique columns
                ' such as FirstName are read by plain name. s1 supplies the birth source title and
                ' s2 the death source title. Ordering by ID writes the INDI records in ID order.
                cmd.CommandText = "SELECT * FROM (((Individuals p LEFT JOIN Notes l ON p.IndividualID = l.IndividualID) LEFT JOIN Children b ON p.IndividualID = b.IndividualID) LEFT JOIN Sources s1 ON p.BirthSource = s1.ID) LEFT JOIN Sources s2 ON p.DeathSource = s2.ID ORDER BY p.IndividualID"
                Dim oRdr As OleDb.OleDbDataReader = cmd.ExecuteReader
                If oRdr.IsClosed = False Then
                    If oRdr.HasRows = True Then
                        Do While oRdr.Read
                            ' FAMC, FAMS, HUSB, WIFE and CHIL lines all point to this "@I<id>@"
                            ' xref form, and the importer strips it back to the bare number.
                            fsObj.WriteLine("0 @I" & oRdr("p.IndividualID").ToString & "@ INDI")
                            frmExport.lblStatus.Text = "Person " & oRdr("p.IndividualID").ToString
                            ' DoEvents lets the status label repaint during this long loop, which
                            ' runs on the form's thread.
                            Application.DoEvents()

                            Dim strFirstName As String = ""
                            Dim strLastName As String = ""
                            If IsDBNull(oRdr("FirstName")) = False Then strFirstName = oRdr("FirstName").ToString
                            If IsDBNull(oRdr("LastName")) = False Then strLastName = oRdr("LastName").ToString
                            ' Chooses the NAME form from the parts that exist. Surname only gives
                            ' "/Berg/", given name only gives "Anna", and both give "Anna /Berg/".
                            ' With neither, no NAME, GIVN or SURN line is written.
                            If Len(strFirstName) = 0 And Len(strLastName) > 0 Then
                                fsObj.WriteLine("1 NAME /" & strLastName & "/")
                            ElseIf Len(strFirstName) > 0 And Len(strLastName) = 0 Then
                                fsObj.WriteLine("1 NAME " & strFirstName)
                            ElseIf Len(strFirstName) > 0 And Len(strLastName) > 0 Then
                                fsObj.WriteLine("1 NAME " & strFirstName & " /" & strLastName & "/")
                            End If

                            ' SURN and GIVN sit at level 2 under the NAME line just written, and
                            ' each is written only when its part exists.
                            If Len(strLastName) > 0 Then fsObj.WriteLine("2 SURN " & strLastName)
                            If Len(strFirstName) > 0 Then fsObj.WriteLine("2 GIVN " & strFirstName)

                            ' A NULL gender writes no SEX line. "M" and "F" pass through, and any
                            ' other stored value is written as "U".
                            If IsDBNull(oRdr("Gender")) = False Then
                                If oRdr("Gender") = "M" Then
                                    fsObj.WriteLine("1 SEX M")
                                ElseIf oRdr("Gender") = "F" Then
                                    fsObj.WriteLine("1 SEX F")
                                Else
                                    fsObj.WriteLine("1 SEX U")
                                End If
                            End If

                            ' A BIRT event is written when any of the four birth columns has a
                            ' value. Each level-2 line below then appears only for its own
                            ' non-null column, so a person with only a birth place gets BIRT and
                            ' PLAC.
                            If IsDBNull(oRdr("BirthDate")) = False Or IsDBNull(oRdr("BirthPlace")) = False Or IsDBNull(oRdr("BirthComment")) = False Or IsDBNull(oRdr("BirthSource")) = False Then
                                fsObj.WriteLine("1 BIRT")
                                If IsDBNull(oRdr("BirthDate")) = False Then fsObj.WriteLine("2 DATE " & ConvertDate(oRdr("BirthDate").ToString))
                                If IsDBNull(oRdr("BirthPlace")) = False Then fsObj.WriteLine("2 PLAC " & oRdr("BirthPlace").ToString)
                                ' Each CRLF in the comment becomes CRLF plus "3 CONT ". A stored
                                ' "a" CRLF "b" is therefore written as "2 NOTE a" followed by "3
                                ' CONT b" under the same note. Unlike GetText, this does not split
                                ' lines by length.
                                If IsDBNull(oRdr("BirthComment")) = False Then fsObj.WriteLine("2 NOTE " & oRdr("BirthComment").ToString.Replace(vbCrLf, vbCrLf & "3 CONT "))
                                ' The title comes from the s1 join on BirthSource. A BirthSource
                                ' with no matching Sources row still produces the BIRT event above
                                ' but no SOUR line.
                                If IsDBNull(oRdr("s1.Title")) = False Then fsObj.WriteLine("2 SOUR " & oRdr("s1.Title").ToString)
                            End If

                            ' Only the baptism date is exported, as a CHR event.
                            If IsDBNull(oRdr("BaptismDate")) = False Then
                                fsObj.WriteLine("1 CHR")
                                fsObj.WriteLine("2 DATE " & ConvertDate(oRdr("BaptismDate")))
                            End If

                            Dim lstResidences As List(Of RESIDENCE)
                            ' GetResidences returns only rows that have both a place and a date,
                            ' ordered by the date text. Each one becomes its own RESI event with
                            ' DATE and PLAC.
                            lstResidences = GetResidences(conn, oRdr("p.IndividualID").ToString)
                            If lstResidences.Count > 0 Then
                                For Each resi As RESIDENCE In lstResidences
                                    fsObj.WriteLine("1 RESI")
                                    fsObj.WriteLine("2 DATE " & ConvertDate(resi.ResiDate))
                                    fsObj.WriteLine("2 PLAC " & resi.ResiPlac)
                                Next
                            End If
                            lstResidences.Clear()

                            ' Follows the same pattern as the birth block, adding the cause of
                            ' death as a CAUS line and taking the death source title from the s2
                            ' join.
                            If IsDBNull(oRdr("DeathDate")) = False Or IsDBNull(oRdr("DeathPlace")) = False Or
                               IsDBNull(oRdr("DeathCause")) = False Or IsDBNull(oRdr("DeathComment")) = False Or
                               IsDBNull(oRdr("DeathSource")) = False Then
                                fsObj.WriteLine("1 DEAT")
                                If IsDBNull(oRdr("DeathDate")) = False Then fsObj.WriteLine("2 DATE " & ConvertDate(oRdr("DeathDate").ToString))
                                If IsDBNull(oRdr("DeathPlace")) = False Then fsObj.WriteLine("2 PLAC " & oRdr("DeathPlace").ToString)
                                If IsDBNull(oRdr("DeathCause")) = False Then fsObj.WriteLine("2 CAUS " & oRdr("DeathCause").ToString)
                                If IsDBNull(oRdr("DeathComment")) = False Then fsObj.WriteLine("2 NOTE " & oRdr("DeathComment").ToString.Replace(vbCrLf, vbCrLf & "3 CONT "))
                                If IsDBNull(oRdr("s2.Title")) = False Then fsObj.WriteLine("2 SOUR " & oRdr("s2.Title").ToString)
                            End If

                            ' Burial exports only a date.
                            If IsDBNull(oRdr("BurialDate")) = False Then
                                fsObj.WriteLine("1 BURI")
                                fsObj.WriteLine("2 DATE " & ConvertDate(oRdr("BurialDate").ToString))
                            End If

                            If IsDBNull(oRdr("Occupation")) = False Then fsObj.WriteLine("1 OCCU " & oRdr("Occupation").ToString)
                            If IsDBNull(oRdr("p.Title")) = False Then fsObj.WriteLine("1 TITL " & oRdr("p.Title").ToString)

                            ' The person's note comes from the Notes join. GetText breaks it into
                            ' a "1 NOTE" line followed by level-2 CONT and CONC lines, each
                            ' carrying at most 200 characters of text. It is called only for
                            ' non-empty text.
                            If IsDBNull(oRdr("Description")) = False Then
                                Dim strNote As String = oRdr("Description").ToString
                                If Not String.IsNullOrEmpty(strNote) Then
                                    Dim arrNote() As String = GetText(strNote)
                                    If arrNote IsNot Nothing Then
                                        For Each lineNote In arrNote
                                            fsObj.WriteLine(lineNote)
                                        Next
                                    End If
                                End If
                            End If

                            ' FAMC points to the family in which this person is a child, taken
                            ' from the Children join.
                            If IsDBNull(oRdr("FamilyID")) = False Then fsObj.WriteLine("1 FAMC @F" & oRdr("FamilyID").ToString & "@")

                            ' GetFamilies yields one "1 FAMS" line for each family that lists this
                            ' person as a spouse, in SortOrder, or Nothing when there is none.
                            Dim arrLines As String() = GetFamilies(conn, oRdr("p.IndividualID"))
                            If arrLines IsNot Nothing Then
                                For Each lineFam In arrLines
                                    fsObj.WriteLine(lineFam)
                                Next
                            End If
                        Loop
                    End If
                    ' The reader is closed before the same command runs the family query below.
                    oRdr.Close()
                End If

                ' DISTINCT is needed because Families holds one row per spouse, so a family with a
                ' husband and a wife appears twice.
                cmd.CommandText = "SELECT DISTINCT(FamilyID) FROM [Families]"
                oRdr = cmd.ExecuteReader
                If oRdr.IsClosed = False Then
                    Do While oRdr.Read
                        ' This FAM xref matches the FAMC and FAMS pointers written in the person
                        ' records.
                        fsObj.WriteLine("0 @F" & oRdr(0) & "@ FAM")
                        frmExport.lblStatus.Text = "Familj " & oRdr(0)
                        Application.DoEvents()
                        ' Within each FAM record the spouse lines come first, then the children,
                        ' then the marriage, banns, engagement and divorce events from
                        ' GetMarriage.
                        Dim arrLines As String() = GetSpouses(conn, oRdr(0))
                        If arrLines IsNot Nothing Then
                            For Each lineFam In arrLines
                                fsObj.WriteLine(lineFam)
                            Next
                        End If
                        arrLines = GetChildren(conn, oRdr(0))
                        If arrLines IsNot Nothing Then
                            For Each lineFam In arrLines
                                fsObj.WriteLine(lineFam)
                            Next
                        End If
                        arrLines = GetMarriage(conn, oRdr(0))
                        If arrLines IsNot Nothing Then
                            For Each lineFam In arrLines
                                fsObj.WriteLine(lineFam)
                            Next
                        End If
                    Loop
                    oRdr.Close()
                End If

                ' This cleanup runs only when no exception occurred; after an exception, only the
                ' Dispose below releases the connection.
                cmd.Dispose()
                conn.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ExportToGedcom")
        End Try

        conn.Dispose()

        ' Written after the Try whether or not a database error was shown, so the file ends with a
        ' trailer once the header is out.
        fsObj.WriteLine("0 TRLR")
        fsObj.Close()
    End Sub

    ''' <summary>
    ''' Turns a GEDCOM date into the text stored in the database, the reverse of ConvertDate.
    ''' Qualifiers move behind the date as Swedish words: "BEF 1850" and "före 1850" both give "1850
    ''' före", and AFT and ABT likewise become "efter" and "cirka". Other dates are parsed with the
    ''' current culture and stored as "yyyy-MM-dd" or "yyyy-MM". Text that does not parse, and
    ''' single-word dates such as a bare year, are returned unchanged.
    ''' </summary>
    Private Function FormatDate(strDate As String) As String

        ' The English prefixes are removed with Replace and need the space after them, so "ABT
        ' 1850" gives "1850 cirka". The Swedish branches take only the second word, so they expect
        ' at least two words, and anything after the second word is dropped.
        If strDate.ToUpper.StartsWith("BEF") Then
            Return strDate.Replace("BEF ", "") & " före"
        ElseIf strDate.ToUpper.StartsWith("FÖRE") Then
            Return Split(strDate, " ")(1) & " före"
        ElseIf strDate.ToUpper.StartsWith("AFT") Then
            Return strDate.Replace("AFT ", "") & " efter"
        ElseIf strDate.ToUpper.StartsWith("EFTER") Then
            Return Split(strDate, " ")(1) & " efter"
        ElseIf strDate.ToUpper.StartsWith("ABT") Then
            Return strDate.Replace("ABT ", "") & " cirka"
        ElseIf strDate.ToUpper.StartsWith("CIRKA ") Then
            Return Split(strDate, " ")(1) & " cirka"
        Else
            ' Month names are shortened before parsing, longer forms first. "Augusti" is replaced
            ' before "August" and "September" before "Sept"; otherwise the shorter search would
            ' leave "Augi" or "Sepember" behind. Replace is case-sensitive here, so "MARCH" is
            ' left as written.
            Dim dtm As Date
            ' A date the culture cannot read is kept as written.
            If Not Date.TryParse(strDate.Replace("January", "Jan").
                          Replace("February", "Feb").
                          Replace("March", "Mar").Replace("Mars", "Mar").
                          Replace("April", "Apr").
                          Replace("May", "Maj").
                          Replace("June", "Jun").
                          Replace("July", "Jul").
                          Replace("Augusti", "Aug").Replace("August", "Aug").
                          Replace("September", "Sep").Replace("Sept", "Sep").
                          Replace("Oktober", "Okt").Replace("October", "Okt").
                          Replace("November", "Nov").Replace("December", "Dec"), dtm) Then Return strDate
            ' Precision follows the word count of the original text, not the parsed value. "7
            ' March 1850" has three words and gives "1850-03-07"; "March 1850" has two and gives
            ' "1850-03". Any other count falls through to the unchanged return below.
            Select Case strDate.Split(New Char() {" "c}).Length
                Case 3
                    Return dtm.ToString("yyyy-MM-dd")
                Case 2
                    Return dtm.ToString("yyyy-MM")
            End Select
        End If

        Return strDate

    End Function

    Private Function GetChildren(ByRef conn As OleDb.OleDbConnection, intFamiljenr As Integer) As String()

        Dim arrLines As String() = Nothing

        Try
            If conn.State = ConnectionState.Open Then
                Dim cmd As New OleDb.OleDbCommand()
                cmd.Connection = conn

                cmd.CommandText = "SELECT '1 CHIL @I' & IndividualID & '@' FROM [Children] WHERE FamilyID = " & intFamiljenr.ToString & " ORDER BY SortOrder"

                Dim oRdr As OleDb.OleDbDataReader = cmd.ExecuteReader
                If oRdr.IsClosed = False Then
                    Dim intPosition As Integer = 0
                    Do While oRdr.Read
                        ' ReDim Preserve grows the array by one slot per row, so a family with
                        ' three children gives a three-element array.
                        ReDim Preserve arrLines(intPosition)
                        arrLines(intPosition) = oRdr(0)
                        intPosition = intPosition + 1
                    Loop
                    oRdr.Close()
                End If

                cmd.Dispose()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetChildren")
        End Try

        Return arrLines

    End Function

    Private Function GetFamilies(ByRef conn As OleDb.OleDbConnection, lngPersonnr As Long) As String()

        Dim arrLines As String() = Nothing

        Try
            If conn.State = ConnectionState.Open Then
                Dim cmd As New OleDb.OleDbCommand()
                cmd.Connection = conn

                cmd.CommandText = "SELECT * FROM Families WHERE IndividualID = " & lngPersonnr & " ORDER BY SortOrder"

                Dim oRdr As OleDb.OleDbDataReader = cmd.ExecuteReader
                If oRdr.IsClosed = False Then
                    Dim intPosition As Integer = 0
                    Do While oRdr.Read
                        ReDim Preserve arrLines(intPosition)
                        arrLines(intPosition) = "1 FAMS @F" & oRdr("FamilyID") & "@"
                        intPosition = intPosition + 1
                    Loop
                    oRdr.Close()
                End If

                cmd.Dispose()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetFamilies")
        End Try

        Return arrLines

    End Function

#End Region

    ''' <summary>
    ''' Reads one FAM record. ParseGedcom passes the record's level-0 line and its index, and the
    ''' scan starts there. It remembers the latest level-1 and level-2 tags, so a value line such as
    ''' "2 DATE" is credited to its parent event, and it stops at the next level-0 line. Values are
    ''' kept as written; dates are converted only when saving.
    ''' </summary>
    Private Function GetFamily(strFamID As String, strLines() As String, intStartIndex As Integer) As FAM

        Dim recFamily As New FAM
        Dim bolFamily As Boolean = False
        Dim intCount As Integer
        Dim recLine As New LINEINFO
        Dim strLevel1 As String = ""
        Dim strLevel2 As String = ""
        Dim lstChildren As New List(Of String)

        ' The first line visited is the record's own header, which the match below recognises, so
        ' the family state switches on at once.
        For i As Integer = intStartIndex To UBound(strLines)

            Dim strLine As String = strLines(i)
            Application.DoEvents()

            ' When the level digit drops below the previous line's, the level-2 tag left over from
            ' the previous event is cleared. Without this, after "2 DATE 1870" the line "1 DIV"
            ' would still see "DATE" as the level-2 tag and would itself be read as a divorce
            ' date. Only the first character is compared, as text.
            If i > 0 Then
                If Left(strLines(i), 1) < Left(strLines(i - 1), 1) Then
                    Select Case Left(strLines(i - 1), 1)
                        Case "2"
                            strLevel2 = ""
                        Case "3"

                    End Select
                End If
            End If

            ' The helper splits the line into at most three parts and reports its level and tag.
            ' The parts array is Nothing when the line has no value, so index 2 exists only when
            ' the array is not Nothing.
            Dim arrGedcomLineAndLevelAndTag As (strGedcomLine As String(), strLevel As String, strTag As String) = GetSplittedGedcomLineAndLevelAndTag(strLine)
            Dim strGedcomLine As String() = arrGedcomLineAndLevelAndTag.strGedcomLine

            recLine.intLevel = arrGedcomLineAndLevelAndTag.strLevel
            recLine.strTag = arrGedcomLineAndLevelAndTag.strTag

            ' A level-1 line starts a new event or link, and a level-2 line names a detail within
            ' it. Level 4 leaves both tags unchanged.
            Select Case recLine.intLevel
                Case 1
                    strLevel1 = recLine.strTag
                Case 2
                    strLevel2 = recLine.strTag
                Case 3
                    ' A level-3 line (a NOTE's CONT/CONC, read by GetNote, or a TIME or MAP) is no level-2 value.
                    strLevel2 = ""

                Case 4

            End Select

            ' The record is found by comparing whole lines, so ParseGedcom must pass the exact
            ' header line. The ID is the xref with "@" and every "F" removed, so "0 @F12@ FAM"
            ' gives "12".
            If strLine = strFamID Then
                bolFamily = True
                recFamily.FamID = strGedcomLine(1).Replace("@", "").Replace("F", "").Trim
            End If

            ' intCount counts lines from the header, where it is 1. The checks below therefore
            ' skip the header and act from the next line on.
            If bolFamily = True Then
                intCount = intCount + 1
            End If

            If bolFamily = True And intCount > 1 Then
                ' The next level-0 line starts another record and ends this family.
                If recLine.intLevel = 0 Then
                    Exit For
                End If
            End If

            If bolFamily = True And intCount > 1 Then
                ' Tags are compared in upper case. Pointer lines take their value from the third
                ' part, so "1 HUSB @I5@" stores "5", and each CHIL adds one ID to the children
                ' list in file order.
                Select Case strLevel1.ToUpper
                    Case "HUSB"
                        recFamily.Husb = strGedcomLine(2).Replace("@", "").Replace("I", "")
                    Case "WIFE"
                        recFamily.Wife = strGedcomLine(2).Replace("@", "").Replace("I", "")
                    Case "MARR"
                        Select Case strLevel2.ToUpper
                            Case "DATE"
                                ' Dates stay in GEDCOM form here; SaveFamiliesToDatabase runs
                                ' FormatDate on them.
                                recFamily.MarrDate = strGedcomLine(2)
                            Case "PLAC"
                                recFamily.MarrPlac = strGedcomLine(2)
                            Case "NOTE"
                                ' GetNote starts at this NOTE line and gathers its continuation
                                ' lines into one text.
                                recFamily.MarrNote = GetNote(strLines, i)
                        End Select
                    Case "CHIL"
                        lstChildren.Add(strGedcomLine(2).Replace("@", "").Replace("I", ""))
                    Case "ENGA"
                        Select Case strLevel2.ToUpper
                            Case "DATE"
                                recFamily.EngaDate = strGedcomLine(2)
                            Case "PLAC"
                                recFamily.EngaPlac = strGedcomLine(2)
                        End Select
                    Case "DIV"
                        Select Case strLevel2.ToUpper
                            Case "DATE"
                                recFamily.DivDate = strGedcomLine(2)
                            Case "PLAC"
                                recFamily.DivPlac = strGedcomLine(2)
                            Case "NOTE"
                                recFamily.DivNote = GetNote(strLines, i)
                        End Select
                End Select
            End If
        Next

        ' Assigned even when empty, so every returned family carries a list.
        recFamily.Children = lstChildren

        Return recFamily

    End Function

    ''' <summary>
    ''' Reads one INDI record the same way GetFamily reads a family: it starts at the header line,
    ''' tracks the level-1 and level-2 tags, and stops at the next level-0 line. The last parameter
    ''' is set by ParseGedcom from the header's SOUR line and decides whether the "_DCAUSE" tag is
    ''' read as a cause of death.
    ''' </summary>
    Private Function GetIndividual(strIndividualID As String, strLines() As String, intStartIndex As Integer, bolAncestry As Boolean) As INDI

        ' Detta är proceduren för import via GEDCOM. Här tar vi fram fält och värde och skickar vidare

        Dim recIndividual As New INDI
        Dim bolIndividual As Boolean = False
        Dim intCount As Integer
        Dim recLine As New LINEINFO
        Dim strLevel1 As String = ""
        Dim strLevel2 As String = ""

        For i As Integer = intStartIndex To UBound(strLines)

            Dim strLine As String = strLines(i)
            Application.DoEvents()

            If i > 0 Then
                If Left(strLines(i), 1) < Left(strLines(i - 1), 1) Then
                    Select Case Left(strLines(i - 1), 1)
                        Case "2"
                            strLevel2 = ""
                        Case "3"

                        Case "4"

                    End Select
                End If
            End If

            Dim arrGedcomLineAndLevelAndTag As (strGedcomLine As String(), strLevel As String, strTag As String) = GetSplittedGedcomLineAndLevelAndTag(strLine)
            Dim strGedcomLine As String() = arrGedcomLineAndLevelAndTag.strGedcomLine

            recLine.intLevel = arrGedcomLineAndLevelAndTag.strLevel
            recLine.strTag = arrGedcomLineAndLevelAndTag.strTag

            Select Case recLine.intLevel
                Case 1
                    strLevel1 = recLine.strTag
                Case 2
                    strLevel2 = recLine.strTag
                Case 3
                    ' A level-3 line (a NOTE's CONT/CONC, read by GetNote, or a TIME or MAP) is no level-2 value.
                    strLevel2 = ""

                Case 4

            End Select

            ' "0 @I7@ INDI" gives ID "7". The residence list is created here so that RESI lines
            ' below can add to it.
            If strLine = strIndividualID Then
                bolIndividual = True
                recIndividual.ID = strGedcomLine(1).Replace("@", "").Replace("I", "").Trim
                recIndividual.Residences = New List(Of RESIDENCE)
            End If

            If bolIndividual = True Then
                intCount = intCount + 1
            End If

            If bolIndividual = True And intCount > 1 Then
                If recLine.intLevel = 0 Then
                    Exit For
                End If
            End If

            If bolIndividual = True And intCount > 1 Then
                Select Case strLevel1.ToUpper
                    Case "NAME"
                        If recLine.intLevel = 1 AndAlso strGedcomLine IsNot Nothing Then ' The NAME line "Given /Surname/"; GIVN and SURN lines below win
                            ' "Anna /Berg/" splits at "/" into "Anna ", "Berg" and "", giving
                            ' given name "Anna" and surname "Berg". "/Berg/" gives an empty given
                            ' name.
                            Dim arrName As String() = strGedcomLine(2).Split(New Char() {"/"c})
                            recIndividual.NameGivn = arrName(0).Trim
                            If arrName.Length > 1 Then recIndividual.NameSurn = arrName(1).Trim
                        End If
                        ' GIVN and SURN lines follow the NAME line in the file, so their values
                        ' replace the ones split from it.
                        Select Case strLevel2.ToUpper
                            Case "SURN"
                                recIndividual.NameSurn = strGedcomLine(2)
                            Case "GIVN"
                                recIndividual.NameGivn = strGedcomLine(2)
                        End Select
                    Case "SEX"
                        If IsNothing(strGedcomLine) = False Then
                            If recLine.intLevel = 1 Then
                                recIndividual.Gender = strGedcomLine(2)
                            End If
                        End If
                    Case "BIRT" ' Födelse
                        ' Here the level-2 tag is matched as written, without upper-casing, so the
                        ' file's tags are expected in upper case.
                        Select Case strLevel2
                            Case "DATE"
                                recIndividual.BirtDate = strGedcomLine(2)
                            Case "PLAC"
                                recIndividual.BirtPlac = strGedcomLine(2)
                            Case "NOTE"
                                ' This markup sequence in notes becomes a blank line, that is, two
                                ' CRLFs.
                                recIndividual.BirtNote = GetNote(strLines, i).Replace("</line><line /><line>", vbCrLf & vbCrLf)
                            ' Only a pointer source such as "@S3@" is kept, as "S3". A source
                            ' given as inline text leaves BirtSour Nothing, and the saved
                            ' BirthSource is then NULL.
                            Case "SOUR"
                                If strGedcomLine IsNot Nothing Then
                                    If strGedcomLine.Length > 2 Then
                                        If strGedcomLine(2).StartsWith("@") = True Then
                                            recIndividual.BirthSourIsPointer = True
                                            recIndividual.BirtSour = strGedcomLine(2).Replace("@", "")
                                        End If
                                    End If
                                End If
                        End Select
                    Case "CHR" ' Dop
                        If strLevel2 = "DATE" Then recIndividual.ChrDate = strGedcomLine(2)
                    Case "RESI"
                        ' Only the level-1 RESI line triggers the read. GetResidenceFromGedcom
                        ' reads the DATE and PLAC lines after it; this loop then passes over those
                        ' lines again without effect, since they are not level 1.
                        If recLine.intLevel = 1 Then
                            Dim recResi As RESIDENCE = GetResidenceFromGedcom(strLines, i + 1)
                            recResi.ID = recIndividual.ID
                            recIndividual.Residences.Add(recResi)
                        End If
                    Case "DEAT" ' Död
                        Select Case strLevel2
                            Case "DATE"
                                recIndividual.DeatDate = strGedcomLine(2)
                            Case "PLAC"
                                recIndividual.DeatPlac = strGedcomLine(2)
                            Case "CAUS"
                                recIndividual.DeatCaus = strGedcomLine(2)
                            Case "NOTE"
                                recIndividual.DeatNote = GetNote(strLines, i).Replace("</line><line /><line>", vbCrLf & vbCrLf)
                            Case "SOUR"
                                If strGedcomLine IsNot Nothing Then
                                    If strGedcomLine.Length > 2 Then
                                        If strGedcomLine(2).StartsWith("@") = True Then
                                            recIndividual.DeatSourIsPointer = True
                                            recIndividual.DeatSour = strGedcomLine(2).Replace("@", "")
                                        End If
                                    End If
                                End If
                        End Select
                    Case "_DCAUSE"
                        ' Read only for files whose header set the flag in ParseGedcom, and only
                        ' when the line has a value.
                        If bolAncestry = True Then
                            If strGedcomLine IsNot Nothing Then
                                If UBound(strGedcomLine) > 1 Then
                                    recIndividual.DeatCaus = strGedcomLine(2)
                                End If
                            End If
                        End If
                    Case "OCCU"
                        If IsNothing(strGedcomLine) = False Then
                            If UBound(strGedcomLine) > 1 AndAlso recLine.intLevel = 1 Then ' not its DATE or PLAC
                                recIndividual.Occu = strGedcomLine(2)
                            End If
                        End If
                    Case "TITL"
                        If IsNothing(strGedcomLine) = False Then
                            If UBound(strGedcomLine) > 1 AndAlso recLine.intLevel = 1 Then ' not its DATE or PLAC
                                recIndividual.Titl = strGedcomLine(2)
                            End If
                        End If
                    Case "NOTE"
                        ' Only a note on the person itself, at level 1, becomes IndiNote; notes
                        ' inside events are read under their event above.
                        If recLine.intLevel = 1 Then
                            recIndividual.IndiNote = GetNote(strLines, i).Replace("</line><line /><line>", vbCrLf & vbCrLf)
                        End If
                End Select
            End If
        Next

        Return recIndividual

    End Function

    ''' <summary>
    ''' Builds the marriage block of a FAM record from the family's Marriages row and its optional
    ''' MarriageNotes row. When a row exists, "1 MARR" heads the array, followed by its DATE, PLAC,
    ''' NOTE and SOUR lines. MARB, ENGA and DIV then follow as level-1 events of their own. A row
    ''' with only a marriage date and a divorce date gives "1 MARR", "2 DATE …", "1 DIV", "2 DATE
    ''' …". Returns Nothing when the family has no Marriages row.
    ''' </summary>
    Private Function GetMarriage(ByRef conn As OleDb.OleDbConnection, intFamiljenr As Integer) As String()

        Dim arrLines As String() = Nothing

        Try
            If conn.State = ConnectionState.Open Then
                Dim cmd As New OleDb.OleDbCommand()
                cmd.Connection = conn

                cmd.CommandText = "SELECT * FROM [Marriages] v LEFT JOIN MarriageNotes vt ON v.FamilyID = vt.FamilyID WHERE v.FamilyID = " & intFamiljenr

                Dim oRdr As OleDb.OleDbDataReader = cmd.ExecuteReader
                If oRdr.IsClosed = False Then
                    If oRdr.HasRows Then
                        Dim intPosition As Integer = 0

                        ' ReDim Preserve on a Nothing array creates the first slot. "1 MARR" is
                        ' placed before reading, so it appears once even if the join returns
                        ' several rows.
                        ReDim Preserve arrLines(intPosition)
                        arrLines(intPosition) = "1 MARR"

                        Do While oRdr.Read

                            If IsDBNull(oRdr("MarriageDate")) = False Then
                                intPosition = intPosition + 1
                                ReDim Preserve arrLines(intPosition)
                                arrLines(intPosition) = "2 DATE " & ConvertDate(oRdr("MarriageDate"))
                            End If
                            If IsDBNull(oRdr("MarriagePlace")) = False Then
                                intPosition = intPosition + 1
                                ReDim Preserve arrLines(intPosition)
                                arrLines(intPosition) = "2 PLAC " & oRdr("MarriagePlace")
                            End If
                            ' MarriageNote wins; Description is used only when MarriageNote is
                            ' NULL.
                            If IsDBNull(oRdr("MarriageNote")) = False Then
                                intPosition = intPosition + 1
                                ReDim Preserve arrLines(intPosition)
                                arrLines(intPosition) = "2 NOTE " & oRdr("MarriageNote").ToString.Replace(vbCrLf, vbCrLf & "3 CONT ")
                            ElseIf IsDBNull(oRdr("Description")) = False Then
                                intPosition = intPosition + 1
                                ReDim Preserve arrLines(intPosition)
                                arrLines(intPosition) = "2 NOTE " & oRdr("Description").ToString.Replace(vbCrLf, vbCrLf & "3 CONT ")
                            End If
                            If IsDBNull(oRdr("MarriageSource")) = False Then
                                intPosition = intPosition + 1
                                ReDim Preserve arrLines(intPosition)
                                ' The SOUR line carries whatever GetSourceTitle returns for the
                                ' MarriageSource value.
                                arrLines(intPosition) = "2 SOUR " & GetSourceTitle(conn, oRdr("MarriageSource"))
                            End If
                            ' Banns become a separate level-1 MARB event that carries only a date.
                            If IsDBNull(oRdr("Banns")) = False Then
                                intPosition = intPosition + 1
                                ReDim Preserve arrLines(intPosition)
                                arrLines(intPosition) = "1 MARB"
                                intPosition = intPosition + 1
                                ReDim Preserve arrLines(intPosition)
                                arrLines(intPosition) = "2 DATE " & ConvertDate(oRdr("Banns"))
                            End If
                            ' An ENGA event is written when either engagement column has a value,
                            ' then each detail only for its own column.
                            If IsDBNull(oRdr("EngagementDate")) = False Or IsDBNull(oRdr("EngagementPlace")) = False Then
                                intPosition = intPosition + 1
                                ReDim Preserve arrLines(intPosition)
                                arrLines(intPosition) = "1 ENGA"
                                If IsDBNull(oRdr("EngagementDate")) = False Then
                                    intPosition = intPosition + 1
                                    ReDim Preserve arrLines(intPosition)
                                    arrLines(intPosition) = "2 DATE " & ConvertDate(oRdr("EngagementDate"))
                                End If
                                If IsDBNull(oRdr("EngagementPlace")) = False Then
                                    intPosition = intPosition + 1
                                    ReDim Preserve arrLines(intPosition)
                                    arrLines(intPosition) = "2 PLAC " & oRdr("EngagementPlace")
                                End If
                            End If
                            If IsDBNull(oRdr("DivorceDate")) = False Then
                                intPosition = intPosition + 1
                                ReDim Preserve arrLines(intPosition)
                                arrLines(intPosition) = "1 DIV"
                                intPosition = intPosition + 1
                                ReDim Preserve arrLines(intPosition)
                                arrLines(intPosition) = "2 DATE " & ConvertDate(oRdr("DivorceDate"))
                            End If
                        Loop
                    End If
                    oRdr.Close()
                End If

                cmd.Dispose()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetMarriage")
        End Try

        Return arrLines

    End Function

    ''' <summary>
    ''' Collects a note, starting at its NOTE line: the NOTE value first, then CONC text joined
    ''' directly and CONT text on a new line. It stops at the first line whose level is lower than
    ''' the line before it, at any other tag, or at a line without a tag. For example, "2 NOTE Hello
    ''' wor", "3 CONC ld" and "3 CONT Bye" give "Hello world" CRLF "Bye".
    ''' </summary>
    Private Function GetNote(arrLines As String(), intStartIndex As Integer) As String

        Dim strNote As String = ""

        Dim intLine As Integer
        Dim intPreviousLine As Integer

        For i As Integer = intStartIndex To UBound(arrLines)

            Dim arrElements As String() = arrLines(i).Split(New Char() {" "c})
            ' A first token that is not a number gives level 0, which ends the loop unless it is
            ' the first line. intPreviousLine starts at 0, so the first line never ends it.
            Integer.TryParse(arrElements(0), intLine)
            If intPreviousLine > intLine Then Exit For

            If UBound(arrElements) > 0 Then
                If arrElements(1).ToUpper = "NOTE" Then
                    ' A bare NOTE line with no text adds nothing but keeps the scan going, so its
                    ' CONT lines are still collected.
                    If UBound(arrElements) > 1 Then strNote = strNote & arrLines(i).Replace("1 NOTE ", "").Replace("2 NOTE ", "")
                ElseIf arrElements(1).ToUpper = "CONC" Then
                    ' CONC joins with no separator, so any space between the pieces must be part
                    ' of the file's text.
                    strNote = strNote & arrLines(i).Replace("2 CONC ", "").Replace("3 CONC ", "")
                ElseIf arrElements(1).ToUpper = "CONT" Then
                    ' A bare CONT line such as "3 CONT" is exactly six characters long and adds
                    ' only a line break.
                    If arrLines(i).ToUpper.EndsWith("CONT") = True And Len(arrLines(i)) = 6 Then
                        ' A bare CONT is an empty line; the next CONT starts its own line.
                        strNote = strNote & vbCrLf
                    Else
                        strNote = strNote & vbCrLf & arrLines(i).Replace("2 CONT ", "").Replace("3 CONT ", "")
                    End If
                Else
                    Exit For
                End If
            Else
                Exit For
            End If

            intPreviousLine = intLine

        Next

        Return strNote

    End Function

    ''' <summary>
    ''' Loads one person's residences for the export. Rows lacking a place or a date are skipped,
    ''' and the rest come back in ResidenceDate text order. There is no Try here, so a failing query
    ''' surfaces in ExportToGedcom's Catch; otherwise the result is a list, empty when nothing
    ''' matches.
    ''' </summary>
    Private Function GetResidences(conn As OleDb.OleDbConnection, strIndividualID As String) As List(Of RESIDENCE)

        Dim lstResidences As New List(Of RESIDENCE)

        If conn.State = ConnectionState.Open Then
            Dim cmd As New OleDb.OleDbCommand()
            cmd.Connection = conn

            ' The ID is concatenated into the SQL as a number, so it must be numeric text.
            cmd.CommandText = "SELECT Residence, ResidenceDate FROM Residences WHERE IndividualID = " & strIndividualID & " ORDER BY ResidenceDate"

            Dim oRdr As OleDb.OleDbDataReader = cmd.ExecuteReader
            If oRdr.IsClosed = False Then
                If oRdr.HasRows = True Then
                    Do While oRdr.Read
                        If IsDBNull(oRdr("Residence")) = False Then
                            If IsDBNull(oRdr("ResidenceDate")) = False Then
                                lstResidences.Add(New RESIDENCE(oRdr("Residence").ToString, oRdr("ResidenceDate").ToString))
                            End If
                        End If
                    Loop
                End If
                oRdr.Close()
            End If

            cmd.Dispose()
        End If

        Return lstResidences

    End Function

    ''' <summary>
    ''' Reads the DATE and PLAC lines that follow a RESI line, starting at the line after it. It
    ''' stops at another RESI, at any other tag, or at a line with fewer than three parts such as "1
    ''' BIRT". A range "BET 1850 AND 1860" is stored as "1850-1860", the form ConvertDate turns back
    ''' into BET on export. Other dates go through FormatDate.
    ''' </summary>
    Private Function GetResidenceFromGedcom(arrLines As String(), intStartIndex As Integer) As RESIDENCE

        Dim recResidence As New RESIDENCE

        For i As Integer = intStartIndex To UBound(arrLines)

            ' Splitting into at most three parts keeps a place name that contains spaces whole in
            ' the third element.
            Dim arrElements As String() = arrLines(i).Split(New Char() {" "c}, 3)
            If UBound(arrElements) > 1 Then

                If arrElements(1).ToUpper = "RESI" Then
                    Exit For
                ElseIf arrElements(1).ToUpper = "DATE" Then
                    Dim arrDate As String() = arrElements(2).Split(New Char() {" "c})
                    ' Only exactly four words with BET and AND in place count as a range. Anything
                    ' else, even a four-word date, goes to FormatDate.
                    If arrDate.Length = 4 Then
                        If arrDate(0).ToUpper = "BET" And arrDate(2).ToUpper = "AND" Then
                            recResidence.ResiDate = arrDate(1) & "-" & arrDate(3)
                        Else
                            recResidence.ResiDate = FormatDate(arrElements(2))
                        End If
                    Else
                        recResidence.ResiDate = FormatDate(arrElements(2))
                    End If
                ElseIf arrElements(1).ToUpper = "PLAC" Then
                    recResidence.ResiPlac = arrElements(2)
                Else
                    Exit For
                End If
            Else
                Exit For
            End If

        Next

        Return recResidence

    End Function

    ''' <summary>
    ''' Reads one SOUR record from its header to the next level-0 line, as GetFamily does, keeping
    ''' the values of level-1 TITL, AUTH and PUBL lines.
    ''' </summary>
    Private Function GetSource(strSourceID As String, strLines() As String, intStartIndex As Integer) As SOURCE

        Dim recSource As New SOURCE
        Dim bolSource As Boolean = False
        Dim intCount As Integer
        Dim recLine As New LINEINFO
        Dim strLevel1 As String = ""

        For i As Integer = intStartIndex To UBound(strLines)

            Dim strLine As String = strLines(i)
            Application.DoEvents()

            If i > 0 Then
                If Left(strLines(i), 1) < Left(strLines(i - 1), 1) Then
                    Select Case Left(strLines(i - 1), 1)
                        Case "2"
                        Case "3"
                    End Select
                End If
            End If

            Dim arrGedcomLineAndLevelAndTag As (strGedcomLine As String(), strLevel As String, strTag As String) = GetSplittedGedcomLineAndLevelAndTag(strLine)
            Dim strGedcomLine As String() = arrGedcomLineAndLevelAndTag.strGedcomLine

            recLine.intLevel = arrGedcomLineAndLevelAndTag.strLevel
            recLine.strTag = arrGedcomLineAndLevelAndTag.strTag

            Select Case recLine.intLevel
                Case 1
                    strLevel1 = recLine.strTag
                Case 2

                Case 3

                Case 4

            End Select

            If strLine = strSourceID Then
                bolSource = True
                ' Only the "@" signs are removed, so "0 @S3@ SOUR" gives "S3", which becomes the
                ' Xref column when saved.
                recSource.ID = strGedcomLine(1).Replace("@", "").Trim
            End If

            If bolSource = True Then
                intCount = intCount + 1
            End If

            If bolSource = True And intCount > 1 Then
                If recLine.intLevel = 0 Then
                    Exit For
                End If
            End If

            If bolSource = True And intCount > 1 Then
                Select Case strLevel1.ToUpper
                    ' Each value needs a third part; a bare "1 TITL" line changes nothing.
                    Case "TITL"
                        If IsNothing(strGedcomLine) = False Then
                            If UBound(strGedcomLine) > 1 Then
                                recSource.Titl = strGedcomLine(2)
                            End If
                        End If
                    Case "AUTH"
                        If IsNothing(strGedcomLine) = False Then
                            If UBound(strGedcomLine) > 1 Then
                                recSource.Auth = strGedcomLine(2)
                            End If
                        End If
                    Case "PUBL"
                        If IsNothing(strGedcomLine) = False Then
                            If UBound(strGedcomLine) > 1 Then
                                recSource.Publ = strGedcomLine(2)
                            End If
                        End If
                End Select
            End If
        Next

        Return recSource

    End Function

    ''' <summary>
    ''' Gathers an inline source text, starting at a SOUR line: the SOUR value first, then CONC text
    ''' joined directly and CONT text on a new line. A line whose value is an "@…@" pointer is
    ''' passed over without ending the scan. The scan ends at any other tag or at a line without a
    ''' tag.
    ''' </summary>
    Private Function GetSourceWithoutPointer(arrLines As String(), intStartIndex As Integer) As String

        Dim strSour As String = ""
        Dim bolSourPointer As Boolean

        For i As Integer = intStartIndex To UBound(arrLines)
            Dim arrElements As String() = arrLines(i).Split(New Char() {" "c})
            bolSourPointer = False
            If arrElements.Length > 2 Then bolSourPointer = (arrElements(2).StartsWith("@") And arrElements(2).EndsWith("@"))

            If bolSourPointer = False Then
                If UBound(arrElements) > 0 Then
                    If arrElements(1).ToUpper = "SOUR" Then
                        strSour = strSour & arrLines(i).Replace("1 SOUR ", "").Replace("2 SOUR ", "")
                    ElseIf arrElements(1).ToUpper = "CONC" Then
                        strSour = strSour & arrLines(i).Replace("2 CONC ", "").Replace("3 CONC ", "")
                    ElseIf arrElements(1).ToUpper = "CONT" Then
                        strSour = strSour & vbCrLf & arrLines(i).Replace("2 CONT ", "").Replace("3 CONT ", "")
                    Else
                        Exit For
                    End If
                Else
                    Exit For
                End If
            End If

        Next

        Return strSour

    End Function

    ''' <summary>
    ''' Finds a source's database ID by the Xref stored when sources were saved, such as "S3".
    ''' Returns "0" when the connection is closed or no row matches, and SaveIndividualsToDatabase
    ''' turns that into NULL. The OLE DB provider binds parameters by position, so the order of the
    ''' parameters, not their names, must match the placeholders.
    ''' </summary>
    Private Function GetSourceWithPointer(conn As OleDb.OleDbConnection, strSourceXref As String) As String

        Dim intSour As Integer = 0

        If conn.State = ConnectionState.Open Then
            Dim cmdSour As New OleDb.OleDbCommand With {
                .Connection = conn,
                .CommandText = "SELECT ID FROM Sources WHERE Xref = @Xref"
            }
            cmdSour.Parameters.AddWithValue("@Xref", strSourceXref)
            Dim oRdrSour As OleDb.OleDbDataReader = cmdSour.ExecuteReader
            If oRdrSour.IsClosed = False Then
                If oRdrSour.HasRows = True Then
                    ' Only the first row returned is read, so when several rows share an Xref,
                    ' that row wins.
                    oRdrSour.Read()
                    If IsDBNull(oRdrSour(0)) = False Then
                        intSour = oRdrSour(0).ToString
                    End If
                End If
                oRdrSour.Close()
            End If

            cmdSour.Dispose()
        End If

        Return intSour

    End Function

    Private Function GetSplittedGedcomLineAndLevelAndTag(strLine As String) As (strGedcomLine As String(), strLevel As String, strTag As String)

        Dim arrElements As String() = strLine.Split(New Char() {" "c}, 3)
        Dim strLevel As String = arrElements(0)
        Dim strTag As String = ""
        Dim strGedcomLine As String() = Nothing

        ' Kontrollera om strGedcomLine finns
        If UBound(arrElements) > 1 Then
            strGedcomLine = arrElements
        End If

        If UBound(arrElements) > 0 Then
            If arrElements(1).StartsWith("@") = True And arrElements(1).EndsWith("@") = True Then
                If UBound(arrElements) > 1 Then
                    strTag = arrElements(2)
                End If
            Else
                strTag = arrElements(1)
            End If
        End If

        Return (strGedcomLine, strLevel, strTag)

    End Function

    ''' <summary>
    ''' Returns one "1 HUSB" or "1 WIFE" pointer line per spouse row of the family. The SQL maps
    ''' gender M to HUSB and F to WIFE, and any other gender leaves the tag empty. The inner join
    ''' drops spouses that have no Individuals row. Ordering by gender puts "F" before "M", so the
    ''' wife's line comes first. Returns Nothing when no row matches.
    ''' </summary>
    Private Function GetSpouses(ByRef conn As OleDb.OleDbConnection, intFamiljenr As Integer) As String()

        Dim arrLines As String() = Nothing

        Try
            If conn.State = ConnectionState.Open Then
                Dim cmd As New OleDb.OleDbCommand()
                cmd.Connection = conn

                cmd.CommandText = "SELECT '1 ' & Switch (p.Gender = 'M', 'HUSB', p.Gender = 'F', 'WIFE', True, '') & ' @I' & f.IndividualID & '@' FROM [Families] f, Individuals p WHERE f.IndividualID = p.IndividualID AND f.FamilyID = " & intFamiljenr & " ORDER BY p.Gender"

                Dim oRdr As OleDb.OleDbDataReader = cmd.ExecuteReader
                If oRdr.IsClosed = False Then
                    Dim intPosition As Integer = 0
                    Do While oRdr.Read
                        ReDim Preserve arrLines(intPosition)
                        arrLines(intPosition) = oRdr(0)
                        intPosition = intPosition + 1
                    Loop
                    oRdr.Close()
                End If

                cmd.Dispose()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetSpouses")
        End Try

        Return arrLines

    End Function

    ''' <summary>
    ''' Breaks a note into GEDCOM lines. The text is split at CRLF, and each paragraph into pieces
    ''' of at most 200 characters. The very first piece becomes "1 NOTE"; later, a paragraph's first
    ''' piece becomes "2 CONT" and its further pieces "2 CONC". After each paragraph a bare "2 CONT"
    ''' is placed in the next slot. The next paragraph's first piece finds it and fills it in, while
    ''' later pieces land in empty slots and become CONC.
    ''' </summary>
    Private Function GetText(strText As String) As String()

        Dim strLines As String() = Nothing
        Dim arrStrings As String() = Split(strText, vbCrLf)

        If arrStrings IsNot Nothing Then
            Dim maxlen As Integer = 200
            Dim intPosition As Integer = 0

            ' Example: "abc" CRLF CRLF "def" gives "1 NOTE abc", a bare "2 CONT" kept for the
            ' empty paragraph, and "2 CONT def". A 450-character first paragraph gives "1 NOTE"
            ' with 200 characters, then "2 CONC" with 200 and "2 CONC" with 50.
            For Each stringLine As String In arrStrings
                Dim length As Integer = Len(stringLine)
                ' An empty line keeps the bare "2 CONT" written after the line before it.
                If Len(stringLine) = 0 Then
                    ReDim Preserve strLines(intPosition)
                    If intPosition = 0 Then strLines(0) = "1 NOTE"
                    intPosition = intPosition + 1
                End If
                ' Steps run over one-based positions 1, 201, 401 and so on, and Mid takes up to
                ' 200 characters from each.
                For index As Integer = 1 To length Step maxlen
                    If intPosition = 0 Then
                        ReDim strLines(0)
                        strLines(0) = "1 NOTE " & Left(stringLine, maxlen)
                    Else
                        ReDim Preserve strLines(intPosition)
                        ' The placeholder left after the previous paragraph marks this piece as
                        ' the start of a new paragraph.
                        If strLines(intPosition) = "2 CONT" Then
                            strLines(intPosition) = "2 CONT " & Mid(stringLine, index, maxlen)
                        Else
                            strLines(intPosition) = "2 CONC " & Mid(stringLine, index, maxlen)
                        End If
                    End If
                    intPosition = intPosition + 1
                Next

                ReDim Preserve strLines(intPosition)
                strLines(intPosition) = "2 CONT"
            Next
            ' The mark after the last line starts no line.
            ReDim Preserve strLines(intPosition - 1)
        End If

        Return strLines

    End Function

#Region "Import GEDCOM"
    ''' <summary>
    ''' Runs the import. ParseGedcom fills the three freshly cleared lists, which are then saved in
    ''' a fixed order. Sources go first because saving individuals looks up source IDs by Xref.
    ''' Families go last because their child numbering joins on the Individuals table. Each save
    ''' opens its own connection from the string built here.
    ''' </summary>
    Public Sub ImportGedcom(strGedcomFile As String, strDatabase As String)
        Dim strConn As String

        Individuals.Clear()
        Families.Clear()
        Sources.Clear()
        ParseGedcom(strGedcomFile)
        ' The database path is placed into the connection string as given.
        strConn = "Provider= Microsoft.Jet.OLEDB.4.0;Data source=" & strDatabase & ";"
        SaveSourcesToDatabase(strConn, Sources)
        SaveIndividualsToDatabase(strConn, Individuals)
        SaveFamiliesToDatabase(strConn, Families)
        frmImport.lblStatus.Text = "Klar"

    End Sub

    ''' <summary>
    ''' Reads the whole file into memory and walks it once. Each level-0 line decides which record
    ''' kind is current. For each INDI, FAM or SOUR header, the matching reader gets the whole array
    ''' and the header's index and scans forward on its own; the lines between headers are visited
    ''' here but cause no action. The header's SOUR line, read before any record, sets the flag
    ''' passed to GetIndividual.
    ''' </summary>
    Private Sub ParseGedcom(strGedcomFile As String)
        Dim intLine As Integer
        Dim strLevel As String
        Dim bolAncestry As Boolean
        Dim bolHead, bolSubm, bolIndi, bolFam, bolObje, bolSour As Boolean
        Dim strGedcom() As String = File.ReadAllLines(strGedcomFile)

        For intLine = LBound(strGedcom) To UBound(strGedcom)           ' För varje rad
            Dim strLine As String = strGedcom(intLine)
            strLevel = Left(strLine, 1)

            ' HEAD is tested first, and every branch sets all six flags, so at most one record
            ' kind is current after any level-0 line.
            If strLine.ToUpper.StartsWith("0 HEAD") = True Then
                bolHead = True
                bolSubm = False
                bolIndi = False
                bolFam = False
                bolObje = False
                bolSour = False
            ElseIf strLine.StartsWith("0") = True AndAlso strLine.ToUpper.EndsWith("SUBM") = True Then
                bolHead = False
                bolSubm = True
                bolIndi = False
                bolFam = False
                bolObje = False
                bolSour = False
            ElseIf strLine.StartsWith("0") = True AndAlso strLine.ToUpper.EndsWith("INDI") = True Then
                bolHead = False
                bolSubm = False
                bolIndi = True
                bolFam = False
                bolObje = False
                bolSour = False
            ElseIf strLine.StartsWith("0") = True AndAlso strLine.ToUpper.EndsWith("FAM") = True Then
                bolHead = False
                bolSubm = False
                bolIndi = False
                bolFam = True
                bolObje = False
                bolSour = False
            ElseIf strLine.StartsWith("0") = True AndAlso strLine.ToUpper.EndsWith("OBJE") = True Then
                bolHead = False
                bolSubm = False
                bolIndi = False
                bolFam = False
                bolObje = True
                bolSour = False
            ElseIf strLine.StartsWith("0") = True AndAlso strLine.ToUpper.EndsWith("SOUR") = True Then
                bolHead = False
                bolSubm = False
                bolIndi = False
                bolFam = False
                bolObje = False
                bolSour = True
            ElseIf strLine.StartsWith("0") = True Then
                bolHead = False
                bolSubm = False
                bolIndi = False
                bolFam = False
                bolObje = False
                bolSour = False
            End If

            If bolHead = True Then
                If strLine.ToUpper.StartsWith("1 SOUR") = True Then
                    ' The third word of the "1 SOUR" line is searched for the text given here, so
                    ' the line must carry a third word. The flag then stays set for the rest of
                    ' the file.
                    bolAncestry = strLine.Split(New Char() {" "c})(2).Contains("Ancestry.com")
                End If
            ElseIf bolIndi = True Then
                If strLevel = "0" Then
                    ' The header line itself serves as the record key; GetIndividual finds the
                    ' record's start by comparing lines.
                    Dim recIndividual As INDI = GetIndividual(strLine, strGedcom, intLine, bolAncestry)
                    Individuals.Add(recIndividual)
                    frmImport.lblStatus.Text = "Läser person " & recIndividual.ID
                End If
            ElseIf bolFam = True Then
                If strLevel = "0" Then
                    Dim recFamily As FAM = GetFamily(strLine, strGedcom, intLine)
                    Families.Add(recFamily)
                    frmImport.lblStatus.Text = "Läser familj " & recFamily.FamID
                End If
            ElseIf bolSour = True Then
                If strLevel = "0" Then
                    Dim recSource As SOURCE = GetSource(strLine, strGedcom, intLine)
                    Sources.Add(recSource)
                    frmImport.lblStatus.Text = "Läser källa " & recSource.ID
                End If
            ElseIf bolSubm = True Then
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes the parsed families, ordered by FamID as text, so "10" sorts before "2". They go to
    ''' the Families, Children and Marriages tables, and SortOrder is renumbered afterwards. Spouse
    ''' and child rows are inserted with SortOrder NULL because their order is known only once all
    ''' marriages are stored. The two passes at the end number each person's families by marriage
    ''' date and each family's children by birth date.
    ''' </summary>
    Private Sub SaveFamiliesToDatabase(strConn As String, Families As List(Of FAM))

        If Len(strConn) > 0 Then
            Dim conn As OleDb.OleDbConnection = New OleDb.OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim cmd As New OleDb.OleDbCommand()
                    cmd.Connection = conn

                    Dim sqlFamily As IEnumerable(Of FAM) = From f In Families
                                                           Order By f.FamID
                                                           Select f

                    For Each fam As FAM In sqlFamily
                        frmImport.lblStatus.Text = "Sparar familj " & fam.FamID
                        Application.DoEvents()

                        ' Each spouse gets one Families row, so a family with both spouses gets
                        ' two rows sharing the FamilyID; this is why ExportToGedcom uses DISTINCT.
                        If Len(fam.Husb) > 0 Then
                            cmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) " &
                                    "VALUES (" & CLng(fam.Husb) & ", NULL, " & CLng(fam.FamID) & ")"
                            cmd.ExecuteNonQuery()
                        End If

                        If Len(fam.Wife) > 0 Then
                            cmd.CommandText = "INSERT INTO Families (IndividualID, SortOrder, FamilyID) " &
                            "VALUES (" & CLng(fam.Wife) & ", NULL, " & CLng(fam.FamID) & ")"
                            cmd.ExecuteNonQuery()
                        End If

                        If fam.Children.Count > 0 Then
                            For Each child As String In fam.Children
                                cmd.CommandText = "INSERT INTO Children (FamilyID, SortOrder, IndividualID) " &
                                    "VALUES (" & CLng(fam.FamID) & ", NULL, " & CLng(child) & ")"
                                cmd.ExecuteNonQuery()
                            Next
                        End If

                        ' A Marriages row is written only when at least one of these fields has
                        ' text. Len of a Nothing string is 0, so missing fields count as empty.
                        If Len(fam.MarrDate) > 0 Or Len(fam.MarrPlac) > 0 Or Len(fam.MarrNote) > 0 Or Len(fam.DivDate) > 0 Or Len(fam.EngaDate) > 0 Or Len(fam.EngaPlac) > 0 Then
                            Dim strMarriageDate As String = ""
                            Dim strMarriagePlace As String = ""
                            Dim strMarriageNote As String = ""
                            Dim strBanns As String = ""
                            Dim strDivorceDate As String = ""
                            Dim strEngagementDate As String = ""
                            Dim strEngagementPlace As String = ""

                            If Not fam.MarrDate Is Nothing Then
                                If Len(fam.MarrDate) > 0 Then strMarriageDate = FormatDate(fam.MarrDate)
                            End If
                            If Not fam.MarrPlac Is Nothing Then
                                If Len(fam.MarrPlac) > 0 Then strMarriagePlace = fam.MarrPlac
                            End If
                            If Len(fam.MarrNote) > 0 Then strMarriageNote = fam.MarrNote
                            If Len(fam.MarrSour) > 0 Then
                            End If

                            If Len(fam.MarrBann) > 0 Then strBanns = fam.MarrBann
                            If Not fam.DivDate Is Nothing Then
                                If Len(fam.DivDate) > 0 Then strDivorceDate = FormatDate(fam.DivDate)
                            End If
                            If Not fam.EngaDate Is Nothing Then
                                If Len(fam.EngaDate) > 0 Then strEngagementDate = FormatDate(fam.EngaDate)
                            End If
                            If Not fam.EngaPlac Is Nothing Then
                                If Len(fam.EngaPlac) > 0 Then strEngagementPlace = fam.EngaPlac
                            End If

                            ' The command is reused for every family, and clearing drops the
                            ' previous family's parameters. The provider binds parameters by
                            ' position, so the Add calls below must follow the order of the
                            ' placeholders in VALUES.
                            cmd.Parameters.Clear()
                            cmd.CommandText = "INSERT INTO Marriages (FamilyID, MarriageDate, MarriagePlace, MarriageNote, Banns, DivorceDate, EngagementDate, EngagementPlace) VALUES (@ID, @strMarriageDate, @strMarriagePlace, @strMarriageNote, @strMarriageBanns, @strDivorceDate, @strEngagementDate, @strEngagementPlace)"

                            Dim intFamilyID As Integer
                            ' A FamID that is not a number leaves intFamilyID at 0.
                            Integer.TryParse(fam.FamID, intFamilyID)

                            cmd.Parameters.Add("@ID", OleDb.OleDbType.Integer, Len(intFamilyID), "FamilyID")
                            cmd.Parameters.Add("@strMarriageDate", OleDb.OleDbType.VarWChar, Len(strMarriageDate), "MarriageDate")
                            cmd.Parameters.Add("@strMarriagePlace", OleDb.OleDbType.VarWChar, Len(strMarriagePlace), "MarriagePlace")
                            cmd.Parameters.Add("@strMarriageNote", OleDb.OleDbType.VarWChar, Len(strMarriageNote), "MarriageNote")
                            cmd.Parameters.Add("@strMarriageBanns", OleDb.OleDbType.VarWChar, Len(strBanns), "Banns")
                            cmd.Parameters.Add("@strDivorceDate", OleDb.OleDbType.VarWChar, Len(strDivorceDate), "DivorceDate")
                            cmd.Parameters.Add("@strEngagementDate", OleDb.OleDbType.VarWChar, Len(strEngagementDate), "EngagementDate")
                            cmd.Parameters.Add("@strEngagementPlace", OleDb.OleDbType.VarWChar, Len(strEngagementPlace), "EngagementPlace")

                            cmd.Parameters("@ID").Value = intFamilyID
                            ' Empty strings become DBNull, so missing details are stored as NULL
                            ' rather than as empty text.
                            cmd.Parameters("@strMarriageDate").Value = IIf(Len(strMarriageDate) > 0, strMarriageDate, DBNull.Value)
                            cmd.Parameters("@strMarriagePlace").Value = IIf(Len(strMarriagePlace) > 0, strMarriagePlace, DBNull.Value)
                            cmd.Parameters("@strMarriageNote").Value = IIf(Len(strMarriageNote) > 0, strMarriageNote, DBNull.Value)
                            cmd.Parameters("@strMarriageBanns").Value = IIf(Len(strBanns) > 0, strBanns, DBNull.Value)
                            cmd.Parameters("@strDivorceDate").Value = IIf(Len(strDivorceDate) > 0, strDivorceDate, DBNull.Value)
                            cmd.Parameters("@strEngagementDate").Value = IIf(Len(strEngagementDate) > 0, strEngagementDate, DBNull.Value)
                            cmd.Parameters("@strEngagementPlace").Value = IIf(Len(strEngagementPlace) > 0, strEngagementPlace, DBNull.Value)
                            cmd.ExecuteNonQuery()

                        End If
                    Next

                    ' Sortera om Families-tabellen så det blir rätt för A-tabellen
                    cmd.CommandText = "SELECT f.IndividualID, f.FamilyID FROM [Families] f LEFT JOIN Marriages m ON m.FamilyID = f.FamilyID ORDER BY f.IndividualID, m.MarriageDate"
                    ' Fill loads every row before the loop starts, which leaves cmd free to run
                    ' the UPDATEs while iterating. MarriageDate holds FormatDate output such as
                    ' "yyyy-MM-dd" text, which sorts chronologically.
                    Dim dtable As New DataTable
                    Dim da As New OleDb.OleDbDataAdapter(cmd.CommandText, conn)
                    da.Fill(dtable)
                    da.Dispose()
                    ' Numbering restarts at 1 whenever the person changes. For example, person 5
                    ' in family 3 (married 1870) and family 8 (married 1882) gets SortOrder 1 for
                    ' family 3 and 2 for family 8. The ORDER BY keeps each person's rows together,
                    ' which this counting needs.
                    Dim currentPerson As Long = 0
                    Dim sortOrder As Integer = 1
                    For Each row As DataRow In dtable.Rows
                        If currentPerson = row(0) Then
                            sortOrder = sortOrder + 1
                        Else
                            sortOrder = 1
                        End If
                        cmd.CommandText = "UPDATE Families SET " &
                                        "SortOrder = " & sortOrder & " " &
                                        "WHERE IndividualID = " & row(0).ToString & " AND " &
                                        "FamilyID = " & row(1).ToString
                        cmd.ExecuteNonQuery()
                        currentPerson = row(0)
                        frmImport.lblStatus.Text = "Sorterar familj " & row(1).ToString
                        Application.DoEvents()
                    Next
                    dtable.Dispose()

                    ' Sortera om Children-tabellen så det blir rätt för B-tabellen
                    cmd.CommandText = "SELECT c.FamilyID, c.IndividualID FROM [Children] c LEFT JOIN Individuals i ON i.IndividualID = c.IndividualID ORDER BY c.FamilyID, i.BirthDate"
                    ' Applies the same renumbering to children: each family's children are
                    ' numbered from 1 in BirthDate text order, which is why individuals must
                    ' already be saved.
                    dtable = New DataTable
                    da = New OleDb.OleDbDataAdapter(cmd.CommandText, conn)
                    da.Fill(dtable)
                    da.Dispose()
                    Dim currentFamily As Integer = 0
                    sortOrder = 1
                    For Each row As DataRow In dtable.Rows
                        If currentFamily = row(0) Then
                            sortOrder = sortOrder + 1
                        Else
                            sortOrder = 1
                        End If
                        cmd.CommandText = "UPDATE Children SET " &
                                        "SortOrder = " & sortOrder & " " &
                                        "WHERE FamilyID = " & row(0).ToString & " AND " &
                                        "IndividualID = " & row(1).ToString
                        cmd.ExecuteNonQuery()
                        currentFamily = row(0)
                        frmImport.lblStatus.Text = "Sorterar barn " & row(1).ToString
                        Application.DoEvents()
                    Next
                    dtable.Dispose()

                    cmd.Dispose()
                    conn.Close()
                End If

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SaveFamiliesToDatabase")
            End Try

            conn.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Inserts one Individuals row per parsed person, writing the values into the SQL text. Text is
    ''' wrapped in quotes with each "'" doubled, and a missing value becomes NULL. Dates pass
    ''' through FormatDate first, pointer sources are resolved to database IDs, and residences are
    ''' saved through SaveResidencesToDatabase. A person note goes into Notes with a parameterised
    ''' insert.
    ''' </summary>
    Private Sub SaveIndividualsToDatabase(strConn As String, Individuals As List(Of INDI))

        If Len(strConn) > 0 Then
            Dim conn As OleDb.OleDbConnection = New OleDb.OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim cmd As New OleDb.OleDbCommand()
                    cmd.Connection = conn

                    For Each individual As INDI In Individuals
                        ' Only a one-character gender such as "M" is stored; anything longer, or
                        ' missing, becomes NULL.
                        Dim strGender As String = IIf(Len(individual.Gender) = 1, "'" & Replace(individual.Gender, "'", "''") & "'", "NULL")
                        Dim strFirstName As String = "NULL"
                        If Not individual.NameGivn Is Nothing Then
                            If Len(individual.NameGivn) > 0 Then strFirstName = "'" & individual.NameGivn.Replace("'", "''") & "'"
                        End If
                        Dim strLastName As String = "NULL"
                        If Not individual.NameSurn Is Nothing Then
                            If Len(individual.NameSurn) > 0 Then strLastName = "'" & individual.NameSurn.Replace("'", "''") & "'"
                        End If
                        Dim strBirthDate As String = "NULL"
                        If Not individual.BirtDate Is Nothing Then strBirthDate = IIf(Len(individual.BirtDate) > 0, "'" & Replace(FormatDate(individual.BirtDate), "'", "''") & "'", "NULL")
                        Dim strChristeningDate As String = "NULL"
                        If Not individual.ChrDate Is Nothing Then strChristeningDate = IIf(Len(individual.ChrDate) > 0, "'" & Replace(FormatDate(individual.ChrDate), "'", "''") & "'", "NULL")
                        Dim strBirthPlace As String = "NULL"
                        If Not individual.BirtPlac Is Nothing Then
                            If Len(individual.BirtPlac) > 0 Then strBirthPlace = "'" & individual.BirtPlac.Replace("'", "''") & "'"
                        End If
                        ' Len of a Nothing string is 0, so an absent note gives NULL.
                        Dim strBirthComment As String = IIf(Len(individual.BirtNote) > 0, "'" & Replace(individual.BirtNote, "'", "''") & "'", "NULL")
                        Dim strBirthSource As String = "NULL"
                        If Not individual.BirtSour Is Nothing Then
                            If individual.BirthSourIsPointer = True Then
                                ' Pointer sources are looked up by Xref, and "0" means no matching
                                ' source, which becomes NULL. An inline source leaves the column
                                ' NULL.
                                strBirthSource = GetSourceWithPointer(conn, individual.BirtSour)
                                If strBirthSource = "0" Then strBirthSource = "NULL"
                            End If
                        End If
                        ' SaveResidencesToDatabase opens its own connection for each person and
                        ' runs before this person's Individuals row is inserted.
                        If Not individual.Residences Is Nothing Then SaveResidencesToDatabase(strConn, individual.Residences)
                        Dim strDeathDate As String = "NULL"
                        If Not individual.DeatDate Is Nothing Then strDeathDate = IIf(Len(individual.DeatDate) > 0, "'" & Replace(FormatDate(individual.DeatDate), "'", "''") & "'", "NULL")
                        Dim strDeathPlace As String = "NULL"
                        If Not individual.DeatPlac Is Nothing Then
                            If Len(individual.DeatPlac) > 0 Then strDeathPlace = "'" & individual.DeatPlac.Replace("'", "''") & "'"
                        End If
                        Dim strDeathComment As String = IIf(Len(individual.DeatNote) > 0, "'" & Replace(individual.DeatNote, "'", "''") & "'", "NULL")
                        Dim strDeathSource As String = "NULL"
                        If Not individual.DeatSour Is Nothing Then
                            If individual.DeatSourIsPointer = True Then
                                strDeathSource = GetSourceWithPointer(conn, individual.DeatSour)
                                If strDeathSource = "0" Then strDeathSource = "NULL"
                            End If
                        End If
                        Dim strDeathCause As String = IIf(Len(individual.DeatCaus) > 0, "'" & Replace(individual.DeatCaus, "'", "''") & "'", "NULL")
                        Dim strOccupation As String = IIf(Len(individual.Occu) > 0, "'" & Replace(individual.Occu, "'", "''") & "'", "NULL")
                        Dim strTitle As String = IIf(Len(individual.Titl) > 0, "'" & Replace(individual.Titl, "'", "''") & "'", "NULL")

                        ' ID must be numeric text for CLng, and the column list and the VALUES
                        ' list must stay in the same order.
                        cmd.CommandText = "INSERT INTO Individuals (IndividualID, Gender, FirstName, LastName, BirthDate, BaptismDate, BirthPlace, BirthComment, BirthSource, DeathDate, DeathPlace, DeathComment, DeathCause, DeathSource, Occupation, Title) " &
                            "VALUES" &
                            "(" & CLng(individual.ID) & ", " & strGender & ", " & strFirstName & ", " & strLastName & ", " & strBirthDate & ", " & strChristeningDate & ", " & strBirthPlace & ", " & strBirthComment & ", " & strBirthSource & ", " & strDeathDate & ", " & strDeathPlace & ", " & strDeathComment & ", " & strDeathCause & ", " & strDeathSource & ", " & strOccupation & ", " & strTitle & ")"

                        cmd.ExecuteNonQuery()

                        frmImport.lblStatus.Text = "Sparar person " & individual.ID
                        Application.DoEvents()

                        If Len(individual.IndiNote) > 0 Then
                            ' Parameters are cleared because the same command may still carry the
                            ' previous person's note parameters.
                            cmd.Parameters.Clear()
                            cmd.CommandText = "INSERT INTO [Notes] (IndividualID, Description) VALUES (@IndividualID, @Description)"
                            cmd.Parameters.Add("@IndividualID", OleDb.OleDbType.Double, Len(individual.ID), "IndividualID")
                            cmd.Parameters.Add("@Description", OleDb.OleDbType.LongVarWChar, Len(individual.IndiNote), "Description")
                            cmd.Parameters("@IndividualID").Value = individual.ID
                            ' The longer markup sequence is replaced first; replacing "<line />"
                            ' alone first would leave "</line>" behind.
                            cmd.Parameters("@Description").Value = individual.IndiNote.Replace("</line><line />", vbCrLf).Replace("<line />", vbCrLf)
                            cmd.ExecuteNonQuery()
                        End If
                    Next

                    cmd.Dispose()
                    conn.Close()
                End If

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SaveIndividualsToDatabase")
            End Try

            conn.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Inserts a person's parsed residences using its own connection. Each residence is inserted
    ''' only when its ID, place and date are all non-empty. The date is stored as the text
    ''' GetResidenceFromGedcom produced.
    ''' </summary>
    Private Sub SaveResidencesToDatabase(strConn As String, Residences As List(Of RESIDENCE))

        If Not String.IsNullOrEmpty(strConn) Then
            Dim conn As OleDb.OleDbConnection = New OleDb.OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim cmd As New OleDb.OleDbCommand()
                    cmd.Connection = conn

                    For Each residence As RESIDENCE In Residences
                        If Not residence.ID Is Nothing Then
                            If Len(residence.ID) > 0 Then
                                If Not residence.ResiPlac Is Nothing Then
                                    If Len(residence.ResiPlac) > 0 Then
                                        If Not residence.ResiDate Is Nothing Then
                                            If Len(residence.ResiDate) > 0 Then

                                                Dim strResiDate As String = residence.ResiDate ' FormatDate ran in GetResidenceFromGedcom

                                                cmd.Parameters.Clear()
                                                cmd.CommandText = "INSERT INTO [Residences] (IndividualID, Residence, ResidenceDate) VALUES (@ID, @ResiPlac, @ResiDate)"
                                                Dim intIndividual As Double
                                                ' An ID that is not a number leaves 0.
                                                Double.TryParse(residence.ID, intIndividual)
                                                cmd.Parameters.Add("@ID", OleDb.OleDbType.Double, Len(intIndividual), "IndividualID")
                                                cmd.Parameters.Add("@ResiPlac", OleDb.OleDbType.VarWChar, Len(residence.ResiPlac), "Residence")
                                                cmd.Parameters.Add("@ResiDate", OleDb.OleDbType.VarWChar, Len(strResiDate), "ResidenceDate")
                                                cmd.Parameters("@ID").Value = intIndividual
                                                cmd.Parameters("@ResiPlac").Value = residence.ResiPlac
                                                cmd.Parameters("@ResiDate").Value = strResiDate
                                                cmd.ExecuteNonQuery()

                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

                    cmd.Dispose()
                    conn.Close()

                End If

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SaveResidencesToDatabase")
            End Try

            conn.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Inserts each parsed source that has a title not yet present in Sources. The new ID comes
    ''' from GetFreeSourceID, the GEDCOM xref such as "S3" goes into Xref, and the title into Title.
    ''' Two sources in the file with the same title give one row: the first insert is already
    ''' visible to SourceExist on the same connection when the second is checked.
    ''' </summary>
    Private Sub SaveSourcesToDatabase(strConn As String, Sources As List(Of SOURCE))

        If Len(strConn) > 0 Then
            Dim conn As OleDb.OleDbConnection = New OleDb.OleDbConnection
            conn.ConnectionString = strConn
            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim cmd As New OleDb.OleDbCommand()
                    cmd.Connection = conn

                    For Each source As SOURCE In Sources

                        If Len(source.Titl) > 0 Then
                            ' The title, not the Xref, decides whether a source counts as a
                            ' duplicate.
                            If Not SourceExist(conn, source.Titl) = True Then
                                Dim intSourceID As Integer = GetFreeSourceID(conn)
                                cmd.Parameters.Clear()
                                cmd.CommandText = "INSERT INTO [Sources] (ID, Xref, Title) VALUES (@ID, @Xref, @Title)"
                                cmd.Parameters.Add("@ID", OleDb.OleDbType.Double, Len(intSourceID), "ID")
                                cmd.Parameters.Add("@Xref", OleDb.OleDbType.VarWChar, Len(source.ID), "Xref")
                                cmd.Parameters.Add("@Title", OleDb.OleDbType.VarWChar, Len(source.Titl), "Title")
                                cmd.Parameters("@ID").Value = intSourceID
                                cmd.Parameters("@Xref").Value = source.ID
                                cmd.Parameters("@Title").Value = source.Titl
                                cmd.ExecuteNonQuery()
                                frmImport.lblStatus.Text = "Sparar källa " & source.ID
                                Application.DoEvents()
                            End If
                        End If

                    Next

                    cmd.Dispose()
                    conn.Close()
                End If

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SaveSourcesToDatabase")
            End Try

            conn.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' True when Sources holds at least one row whose Title equals the given text, and False when
    ''' none does or the connection is not open. Only HasRows is read, so the rows themselves are
    ''' never fetched.
    ''' </summary>
    Public Function SourceExist(ByVal conn As OleDb.OleDbConnection, ByVal strSourceTitle As String) As Boolean

        Dim bolExist As Boolean = False

        If conn.State = ConnectionState.Open Then
            Dim cmd As New OleDb.OleDbCommand With {
                .Connection = conn,
                .CommandText = "SELECT * FROM Sources WHERE Title = @Title"
            }
            cmd.Parameters.Add("@Title", OleDb.OleDbType.VarWChar, Len(strSourceTitle), "Title")
            cmd.Parameters("@Title").Value = strSourceTitle

            Dim oRdr As OleDb.OleDbDataReader = cmd.ExecuteReader
            If oRdr.IsClosed = False Then
                bolExist = oRdr.HasRows
                oRdr.Close()
            End If

            cmd.Dispose()
        End If

        Return bolExist

    End Function
#End Region

End Module
