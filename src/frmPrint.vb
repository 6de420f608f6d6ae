' Builds a printable HTML genealogy book from an OLE DB database and shows it in the web browser
' control's print preview. The print handler stores author and intro in My.Settings, then calls
' one of two builders. Each builder opens a single connection, reads those settings back and
' passes the connection to small query helpers that each return a string, flag or ID. The
' descendant builder walks an array of numbered tables as a queue, adding a table for each married
' child. The ancestor builder fills a DataTable through GetParentRecursive with Kekulé numbers and
' writes one entry per couple, while the radio buttons pick the book type, set its title and
' enable printing.
Imports System.Data.OleDb

''' <summary>
''' The form keeps no fields of its own; each build works on locals, the open connection and the two
''' My.Settings values, so nothing carries over between prints.
''' </summary>
Public Class frmPrint

#Region "Structures"
    ' Structure for the table
    Private Structure TABLE
        ''' <summary>
        ''' Individual whose table this is. A table's printed number is its array index plus one,
        ''' which is also what DescendantExist returns.
        ''' </summary>
        Dim Nr As Long
        ''' <summary>
        ''' One entry per Families row of Nr in SortOrder. It is Nothing until the spouse query
        ''' fills it, and becomes an empty (-1) array for a person with no family.
        ''' </summary>
        Dim Spouse() As FAMILY
    End Structure
    ' Structure for the spouses
    Private Structure FAMILY
        ''' <summary>
        ''' The other member of the family as found by GetSpouse, or 0 when the family holds only
        ''' this person, which sends the writer to the unknown-partner branch.
        ''' </summary>
        Dim SpouseNr As Long
        ''' <summary>
        ''' FamilyID from the Families row, converted with CInt.
        ''' </summary>
        Dim FamNr As Integer
        ''' <summary>
        ''' IndividualIDs from Children for this family in SortOrder; left Nothing when the family
        ''' has no child rows.
        ''' </summary>
        Dim Child() As Long
    End Structure
#End Region

#Region "Events"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Close the form and release all its resources
        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the whole build on the UI thread, then hands the finished HTML string straight to the
    ''' browser control without writing a file.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Display cursor
        btnPrint.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        ' Lets the disabled button and the wait cursor repaint before the long synchronous build
        ' starts.
        Application.DoEvents()
        ' Save author and intro
        My.Settings.Author = txtAuthor.Text
        My.Settings.Intro = txtIntro.Text
        modXML.WriteXML(My.Application.Info.DirectoryPath & "\Settings.xml")
        ' Create html document for the selected person and her/his descendants or ancestors
        Dim strHTML As String = ""
        ' With neither button checked strHTML stays empty. Both builders also return an empty or
        ' nearly empty string when the connection string is missing or an error occurred, so the
        ' preview may show a blank page.
        If rbDescendants.Checked = True Then
            strHTML = CreateBookDescendants(frmMain.strConn, frmMain.lngProband, txtTitle.Text)
        ElseIf rbAncestors.Checked = True Then
            ' The generation limit is the NumericUpDown's Decimal value. This builder takes the
            ' title before the proband number, unlike the descendant builder.
            strHTML = CreateBookAncestors(frmMain.strConn, txtTitle.Text, frmMain.lngProband, numMaxGenerations.Value)
        End If
        ' Send it to the web browser, then print it
        wb.DocumentText = strHTML
        ' DocumentText loads asynchronously. Pending messages are processed until the browser has
        ' loaded the page, so the preview opens on it. A browser without an engine stays uninitialized.
        Do
            Application.DoEvents()
        Loop While wb.ReadyState > WebBrowserReadyState.Uninitialized And wb.ReadyState < WebBrowserReadyState.Complete
        Me.Cursor = Cursors.Default
        ' Show print preview dialog
        wb.ShowPrintPreviewDialog()
        btnPrint.Enabled = True

    End Sub

    ''' <summary>
    ''' Keeps the form at least 480 by 300; setting Height or Width here raises Resize again, which
    ''' then passes the checks. The intro box takes the height left after the five other controls
    ''' and 86 pixels of margin, so a form 400 high with those controls totalling 150 gives the
    ''' intro 164.
    ''' </summary>
    Private Sub frmPrint_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.Height < 300 Then
            Me.Height = 300
        End If
        If Me.Width < 480 Then
            Me.Width = 480
        End If
        txtIntro.Height = Me.Height - rbAncestors.Height - lblInfo.Height - btnPrint.Height - txtAuthor.Height - txtTitle.Height - 86
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for both buttons when the choice switches, so this handler also runs
    ''' when ancestors becomes unchecked, and it hides the generation limit then. GetName opens its
    ''' own connection from frmMain.strConn, so the title can be set before any book is built.
    ''' </summary>
    Private Sub rbAncestors_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAncestors.CheckedChanged
        If rbAncestors.Checked = True Then
            txtTitle.Text = "Anor till " & GetName(frmMain.strConn, frmMain.lngProband)
        End If
        ' Printing is allowed once either button is checked; it starts disabled in Load.
        btnPrint.Enabled = (rbDescendants.Checked Or rbAncestors.Checked)
        lblMaxGenerations.Visible = rbAncestors.Checked
        numMaxGenerations.Visible = rbAncestors.Checked
    End Sub

    ''' <summary>
    ''' Only the checked button rewrites the title, so after a switch the title matches the chosen
    ''' book type. The generation controls are left to the ancestors handler, which receives its own
    ''' CheckedChanged at the same switch.
    ''' </summary>
    Private Sub rbDescendants_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDescendants.CheckedChanged
        If rbDescendants.Checked = True Then
            txtTitle.Text = "Ättlingar till " & GetName(frmMain.strConn, frmMain.lngProband)
        End If
        btnPrint.Enabled = (rbDescendants.Checked Or rbAncestors.Checked)
    End Sub

#End Region

    ''' <summary>
    ''' Restores author and intro from My.Settings. Printing stays off until a book type is picked,
    ''' which enables it through a CheckedChanged handler.
    ''' </summary>
    Private Sub frmPrint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Skriv ut"
        ' Load author and intro
        txtAuthor.Text = My.Settings.Author
        txtIntro.Text = My.Settings.Intro
        ' Disable print button
        btnPrint.Enabled = False
        ' Disable max generations
        lblMaxGenerations.Visible = False
        numMaxGenerations.Visible = False
    End Sub

    ''' <summary>
    ''' Answers from HasRows alone, without reading any row: True when any Children row belongs to a
    ''' family in which the person is listed in Families, whoever the other parent is.
    ''' </summary>
    Private Function ChildrenExists(ByRef conn As OleDbConnection, ByVal lngPersonnr As Long) As Boolean
        ' A method, which returns True if this person got children

        Dim bReturn As Boolean = False

        ' Get data
        Dim oCmd As New OleDbCommand
        oCmd.Connection = conn
        oCmd.CommandText = "SELECT IndividualID FROM [Children] WHERE FamilyID IN " & _
                        "(SELECT FamilyID FROM Families WHERE IndividualID = " & _
                        lngPersonnr.ToString & ")"
        Dim rs As OleDbDataReader = oCmd.ExecuteReader
        If Not rs.IsClosed Then
            bReturn = rs.HasRows
            rs.Close()
        End If
        oCmd.Dispose()

        Return bReturn

    End Function

    ''' <summary>
    ''' The derived tables a and b hold each person's Families rows, and their join yields the
    ''' FamilyID both share. The outer query then checks whether that family has any Children row.
    ''' </summary>
    Private Function ChildrenWithSpouseExists(ByRef conn As OleDbConnection, ByVal lngPersonnr As Long, ByVal lngSpouse As Long) As Boolean
        ' A method, which returns True if this spouse got children

        Dim bReturn As Boolean = False

        ' Get data
        Dim oCmd As New OleDbCommand
        oCmd.Connection = conn
        oCmd.CommandText = "SELECT * FROM Children WHERE FamilyID = " & _
                           "(SELECT a.FamilyID FROM " & _
                                "(SELECT * FROM Families WHERE IndividualID = " & lngPersonnr.ToString & ") a, " & _
                                "(SELECT * FROM Families WHERE IndividualID = " & lngSpouse.ToString & ") b " & _
                                "WHERE a.FamilyID = b.FamilyID)"
        ' Any error during the query is reported in a message box and leaves the result False, so
        ' the caller writes no children heading for that spouse.
        Try
            Dim rs As OleDbDataReader = oCmd.ExecuteReader
            If Not rs.IsClosed Then
                bReturn = rs.HasRows
                rs.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ChildrenExists")
        End Try
        oCmd.Dispose()

        Return bReturn

    End Function

    ''' <summary>
    ''' Writes the proband entry first, then collects ancestors with their Kekulé numbers (father
    ''' 2n, mother 2n+1 of person n). They are written generation by generation, with each father
    ''' paired with the mother numbered one higher in a single entry. Returns an empty string on a
    ''' missing connection string or on any exception, which is shown in a message box.
    ''' </summary>
    Private Function CreateBookAncestors(ByVal strConn As String, ByVal strTitle As String, ByVal lngProband As Long, Optional ByVal decMaxGenerations As Decimal = 10) As String
        ' A method, which creates a genealogical book of ancestors to the selected person using the tabulating system called Ahnentafel

        ' Output
        Dim strReturn As String = ""
        Dim strHTML As String = ""

        ' Exit the procedure if connection is missing
        If String.IsNullOrEmpty(strConn) Then
            ' Returning before anything is built lets the caller show an empty page instead of
            ' raising an error.
            Return strReturn
        End If

        ' Connection
        Dim conn As New OleDbConnection
        conn.ConnectionString = strConn

        Try
            strHTML = "<!DOCTYPE html>"

            ' Open connection
            conn.Open()
            If conn.State = ConnectionState.Open Then

                ' Create a data table with ancestors
                Dim dt As New DataTable
                ' One row per ancestor found: the IndividualID, its Kekulé number and its
                ' generation, counted from the proband at 0. The proband has no row here.
                dt.Columns.Add("AncestorID", GetType(Long))
                dt.Columns.Add("KekulesRelation", GetType(Long))
                dt.Columns.Add("Generation", GetType(Integer))

                ' Create head
                strHTML &= "<html lang=""sv"">"
                strHTML &= "<head>"
                strHTML &= "<title>" & strTitle & "</title>"
                strHTML &= "<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"">"
                strHTML &= GetInlineStyle()
                strHTML &= "</head>"

                ' Create the body
                strHTML &= "<body>"

                ' Add a title
                strHTML &= "<h1>" & strTitle & "</h1>"

                ' Keep track of the Kekulé numbers
                Dim lstKekulesRelations As New List(Of Long)

                ' Add intro
                If Not String.IsNullOrEmpty(My.Settings.Intro) Then
                    ' Line breaks in the intro become <br>, so the paragraph keeps the layout
                    ' typed into the form.
                    strHTML &= "<p>" & My.Settings.Intro.Replace(vbCrLf, "<br>") & "</p>"
                End If

                ' Add author
                If Not String.IsNullOrEmpty(My.Settings.Author) Then
                    strHTML &= "<p>" & My.Settings.Author.Replace(vbCrLf, "<br>") & "</p>"
                End If

                ' Page break if intro or author
                If strHTML.Contains("<p>") Then
                    strHTML &= "<div class=""pagebreak""></div>"
                End If

                ' Get the profile
                strHTML &= GetAnsedel(conn, lngProband, 1, 0, strTitle)
                ' Holds every number already handled. A mother is skipped later when her husband,
                ' numbered one lower, is in here, because his entry already included her.
                lstKekulesRelations.Add(1)

                ' Get ancestors recursive
                Dim lngKekulesRelation As Long = 1
                Dim intGeneration As Integer = 0
                ' The two locals stay 1 and 0 because the recursion passes computed values, not
                ' these variables, even though the parameters are ByRef.
                GetParentRecursive(conn, dt, lngProband, lngKekulesRelation, intGeneration, decMaxGenerations)

                ' Get a list of ancestors
                Dim rows() As DataRow = dt.Select("AncestorID > 0 AND Generation <= " & decMaxGenerations.ToString, "Generation, KekulesRelation")

                ' Create ancestors
                If rows.Length > 0 Then

                    For Each row As DataRow In rows
                        Dim lngSpouse As Long = 0

                        ' An even number is a father, and his wife is the row numbered one higher;
                        ' for example 4 is paired with 5, and both go into a single entry.
                        If row("KekulesRelation") Mod 2 = 0 Then
                            ' Man
                            Dim rows2() As DataRow = dt.Select("KekulesRelation = " & (CLng(row("KekulesRelation")) + 1).ToString)
                            ' Only a single match is used. With none, the father is written alone
                            ' and lngSpouse stays 0.
                            If rows2.Length = 1 Then
                                lngSpouse = CLng(rows2(0)("AncestorID"))
                            End If
                            strHTML &= GetAnsedel(conn, CLng(row("AncestorID")), CLng(row("KekulesRelation")), lngSpouse)
                        ElseIf row("KekulesRelation") Mod 2 = 1 And Not lstKekulesRelations.Contains(CLng(row("KekulesRelation") - 1)) Then
                            ' Woman
                            Dim rows2() As DataRow = dt.Select("KekulesRelation = " & (CLng(row("KekulesRelation")) - 1).ToString)
                            If rows2.Length = 1 Then
                                lngSpouse = CLng(rows2(0)("AncestorID"))
                            End If
                            strHTML &= GetAnsedel(conn, CLng(row("AncestorID")), CLng(row("KekulesRelation")), lngSpouse)
                        End If
                        ' Every number is recorded, including mothers that were skipped, so the
                        ' list stays a complete record of what was visited.
                        lstKekulesRelations.Add(CLng(row("KekulesRelation")))
                    Next

                    ' Avoid a blank page on then end
                    Dim idx As Integer = InStrRev(strHTML, "<div")
                    If idx > 0 Then
                        strHTML = Microsoft.VisualBasic.Left(strHTML, idx - 1)
                    End If

                End If

                lstKekulesRelations.Clear()

                ' Finish the body
                strHTML &= "</body>"

                ' Finish html
                strHTML &= "</html>"

                dt.Dispose()
                conn.Close()
            End If

            ' Assigned outside the open-state check, so if the connection did not open the result
            ' is only the doctype line.
            strReturn = strHTML

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CreateBookAncestors")
        End Try

        conn.Dispose()

        Return strReturn

    End Function

    ''' <summary>
    ''' Uses TABLE as a queue. Index 0 is the proband, and while table i is written, every married
    ''' child not yet queued is appended at counter and gets table number counter + 1. The loop ends
    ''' when i catches up with counter, so each queued person gets one table and cross references
    ''' point to existing numbers. Returns an empty string when the connection string is missing,
    ''' the connection did not open, or an exception occurred.
    ''' </summary>
    Private Function CreateBookDescendants(ByVal strConn As String, ByVal lngPersonnr As Long, ByVal strTitle As String) As String
        ' A method, which creates a book with the selected person, his/her spuses and it's children and descendants

        ' Output
        Dim strReturn As String = ""
        Dim strHTML As String = ""

        ' Exit the procedure if connection is missing
        If String.IsNullOrEmpty(strConn) Then
            Return strReturn
        End If

        ' Connection
        Dim conn As New OleDbConnection
        conn.ConnectionString = strConn

        Try
            strHTML = "<!DOCTYPE html>"

            ' Open connection
            conn.Open()
            If conn.State = ConnectionState.Open Then

                ' Create head
                strHTML &= "<html lang=""sv"">"
                strHTML &= "<head>"
                strHTML &= "<title>" & strTitle & "</title>"
                strHTML &= "<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"">"
                strHTML &= GetInlineStyle()
                strHTML &= "</head>"

                strHTML &= "<body>"

                ' The local array shares the structure's name. It starts with one empty element,
                ' index 0, for the proband.
                Dim TABLE(0) As TABLE
                Dim lngNr As Long = 0
                Dim counter As Integer = 0

                ' Get data for the probond
                Dim oCmd As New OleDbCommand
                oCmd.Connection = conn
                ' lngNr and the title are set only when this row exists. The same command object
                ' is reused later for the spouse queries.
                oCmd.CommandText = "SELECT * FROM Individuals WHERE IndividualID = " & lngPersonnr.ToString
                Dim rs As OleDbDataReader = oCmd.ExecuteReader
                If Not rs.IsClosed Then
                    If rs.HasRows Then
                        rs.Read()

                        ' Add data to the array
                        lngNr = CLng(rs!IndividualID)
                        ' The proband is table 1 at index 0. If the person is not found, no title
                        ' is written, lngNr stays 0 and table 1 stays empty.
                        ReDim TABLE(0)

                        ' Add title
                        strHTML &= "<h1>" & strTitle & "</h1>"
                    End If
                    rs.Close()
                End If

                ' Add intro
                If Not String.IsNullOrEmpty(My.Settings.Intro) Then
                    strHTML &= "<p>" & My.Settings.Intro.Replace(vbCrLf, "<br>") & "</p>"
                End If

                ' Add author
                If Not String.IsNullOrEmpty(My.Settings.Author) Then
                    strHTML &= "<p>" & My.Settings.Author.Replace(vbCrLf, "<br>") & "</p>"
                End If

                ' Page break if intro or author
                If strHTML.Contains("<p>") Then
                    strHTML &= "<div class=""pagebreak""></div>"
                End If

                ' Tables are numbered
                Dim i As Integer = 0
                Dim marriage As String = ""

                Do
                    ' Get list of spouses
                    oCmd.CommandText = "SELECT * FROM Families WHERE IndividualID = " & lngNr.ToString & " ORDER BY SortOrder"
                    rs = oCmd.ExecuteReader
                    If Not rs.IsClosed Then
                        If rs.HasRows Then

                            Dim intSpouseCount As Integer = 0

                            Do While rs.Read
                                ' Grows the spouse array by one per family row while keeping the
                                ' earlier entries.
                                ReDim Preserve TABLE(i).Spouse(intSpouseCount)
                                TABLE(i).Spouse(intSpouseCount).FamNr = CInt(rs!FamilyID)
                                TABLE(i).Spouse(intSpouseCount).SpouseNr = GetSpouse(conn, CInt(rs!FamilyID), lngNr)
                                ' intSpouseCount is advanced here, so the child loop below uses intSpouseCount
                                ' - 1 for the spouse just added.
                                intSpouseCount += 1

                                ' Get list of children for each spouse
                                Dim oCmd2 As New OleDbCommand
                                oCmd2.Connection = conn
                                oCmd2.CommandText = "SELECT * FROM Children WHERE FamilyID = " & rs!FamilyID.ToString & " ORDER BY SortOrder"
                                Dim rs2 As OleDbDataReader = oCmd2.ExecuteReader
                                If Not rs2.IsClosed Then
                                    If rs2.HasRows Then
                                        Dim intChildCount As Integer = 0

                                        Do While rs2.Read
                                            ' ReDim Preserve works here on the nested Child array
                                            ' of the spouse just added, growing it by one per
                                            ' child row.
                                            ReDim Preserve TABLE(i).Spouse(intSpouseCount - 1).Child(intChildCount)
                                            TABLE(i).Spouse(intSpouseCount - 1).Child(intChildCount) = CLng(rs2!IndividualID)
                                            intChildCount += 1
                                        Loop
                                    End If
                                    rs2.Close()
                                End If
                                oCmd2.Dispose()

                            Loop
                        End If

                        rs.Close()
                    End If

                    ' Get description
                    Dim strDescription As String = GetDescription(conn, lngNr)

                    ' Write data
                    strHTML &= "<p>"

                    ' Path for images
                    Dim path As String = Application.StartupPath & "\images\"

                    ' Add the table number
                    strHTML &= "<strong>Tabell " & (i + 1).ToString & "</strong><br>"

                    ' The person
                    marriage = GetPersonData(conn, lngNr, False, path)
                    marriage &= "<br>" & vbCrLf

                    ' Keep track of notes and images
                    Dim strSpouseString As String = ""

                    ' Spouses; a person with no family gets an empty list
                    If TABLE(i).Spouse Is Nothing Then ReDim TABLE(i).Spouse(-1)
                    ' With the empty (-1) array UBound is -1, so a person without families gets no
                    ' spouse lines.
                    For j As Integer = LBound(TABLE(i).Spouse) To UBound(TABLE(i).Spouse)
                        ' A known partner gets a name line and the children from this family's
                        ' Child array; a family with no partner goes to the Else branch.
                        If TABLE(i).Spouse(j).SpouseNr > 0 Then

                            ' Profile with notes and images
                            Dim strWork As String = GetDescription(conn, TABLE(i).Spouse(j).SpouseNr)
                            If Len(strWork) > 0 Then
                                ' Spouse notes are collected here and written after the person's
                                ' own notes, not inside the family block.
                                strSpouseString &= "<strong>Noteringar om " & FormatFirstname(GetFirstName(conn, TABLE(i).Spouse(j).SpouseNr)) & ":</strong><br>" & "<p>" & strWork.Replace(vbCrLf, "<br>") & "</p>"
                            End If

                            ' The name and profile of the spouse
                            marriage &= GetPersonData(conn, TABLE(i).Spouse(j).SpouseNr, False, path)
                            marriage &= "<br>" & vbCrLf

                            ' Children
                            If ChildrenWithSpouseExists(conn, lngNr, TABLE(i).Spouse(j).SpouseNr) Then
                                marriage &= "Barn:<br>" & vbCrLf

                                For k As Integer = LBound(TABLE(i).Spouse(j).Child) To UBound(TABLE(i).Spouse(j).Child)

                                    ' Watch if the child already have been listed
                                    Dim ch As Long = DescendantExist(TABLE, TABLE(i).Spouse(j).Child(k))
                                    ' Despite the variable name, this is True for any child with a
                                    ' Families row, and only such children get a table of their
                                    ' own.
                                    Dim bChildHaveChildren As Boolean = IsMarried(conn, TABLE(i).Spouse(j).Child(k))
                                    If ch = 0 Then

                                        ' Save the table numbers for children married successively
                                        If bChildHaveChildren Then
                                            ' Example: while table 1 is written (i 0, counter 0),
                                            ' the first married child sets counter to 1, goes into
                                            ' TABLE(1), and is printed as tabell 2.
                                            counter += 1
                                            ReDim Preserve TABLE(counter)
                                            TABLE(counter).Nr = TABLE(i).Spouse(j).Child(k)
                                        End If
                                    End If

                                    ' Add child
                                    marriage &= "&nbsp;&nbsp;&nbsp;&nbsp;" & GetPersonData(conn, TABLE(i).Spouse(j).Child(k), True, path)
                                    ' There are three cases: a newly queued child gets the new
                                    ' number, an already queued one gets its existing number, and
                                    ' an unmarried child gets no reference.
                                    If bChildHaveChildren And ch = 0 Then
                                        marriage &= ", <strong>tabell " & (counter + 1).ToString & "</strong><br>" & vbCrLf
                                    ElseIf bChildHaveChildren And ch > 0 Then
                                        marriage &= ", <strong>tabell " & ch.ToString & "</strong><br>" & vbCrLf
                                    Else
                                        marriage &= "<br>" & vbCrLf
                                    End If
                                Next
                            End If
                        Else
                            ' Children to individuals without knowing the other parent
                            Dim lst As List(Of Long) = GetChildrenWithOnlyOneKnownParent(conn, lngNr)
                            ' The list holds the children of all such families, so it is written once.
                            If lst.Count > 0 And Not marriage.Contains("Barn med okänd partner:") Then

                                marriage &= "Barn med okänd partner:<br>" & vbCrLf

                                For Each lng As Long In lst

                                    ' Watch if the child already have been listed
                                    Dim ch As Long = DescendantExist(TABLE, lng)
                                    Dim bChildHaveChildren As Boolean = IsMarried(conn, lng)
                                    If ch = 0 Then

                                        ' Save the table numbers for children married successively
                                        If bChildHaveChildren Then
                                            counter += 1
                                            ReDim Preserve TABLE(counter)
                                            TABLE(counter).Nr = lng
                                        End If

                                    End If

                                    ' Add child
                                    marriage &= "&nbsp;&nbsp;&nbsp;&nbsp;" & GetPersonData(conn, lng, True, path)
                                    If bChildHaveChildren And ch = 0 Then
                                        marriage &= ", <strong>tabell " & (counter + 1).ToString & "</strong><br>" & vbCrLf
                                    ElseIf bChildHaveChildren And ch > 0 Then
                                        marriage &= ", <strong>tabell " & ch.ToString & "</strong><br>" & vbCrLf
                                    Else
                                        marriage &= "<br>" & vbCrLf
                                    End If
                                Next

                            End If
                        End If
                    Next

                    ' Write the married couple
                    strHTML &= marriage

                    ' End this couple
                    strHTML &= "</p>"

                    ' Profile
                    If Len(strDescription) > 0 Then
                        strHTML &= "<p><strong>Noteringar om " & FormatFirstname(GetFirstName(conn, lngNr)) & ":</strong></p>"
                        strHTML &= "<p>" & strDescription.Replace(vbCrLf, "<br>") & "</p>"
                    End If

                    ' Write notes of spouses
                    If Len(strSpouseString) > 0 Then
                        strHTML &= strSpouseString
                    End If

                    ' Get images
                    strHTML &= GetImages(conn, lngNr, TABLE(i).Spouse)

                    ' Check if more data
                    If i >= counter Then
                        Exit Do
                    End If

                    ' Page break
                    strHTML &= "<div class=""pagebreak""></div>"

                    i += 1
                    ' The next person is read from the queue. That entry's spouse array is still
                    ' Nothing and is filled at the top of the loop.
                    lngNr = TABLE(i).Nr

                Loop

                ' End the content database section

                strHTML &= "</body>"

                ' Finish html
                strHTML &= "</html>"

                oCmd.Dispose()
                conn.Close()

                ' Set only inside the open-state check, so a connection that did not open yields
                ' an empty string, unlike the ancestor builder.
                strReturn = strHTML
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CreateBookDescendants")
        End Try

        conn.Dispose()

        Return strReturn

    End Function

    ''' <summary>
    ''' Linear search over all queued tables by Nr. Returns the 1-based table number, for example 4
    ''' for a match at index 3, or 0 when the person is absent.
    ''' </summary>
    Private Function DescendantExist(ByVal tTable() As TABLE, ByVal lngPersonnr As Long) As Long
        ' Check if this child already exist (same father or mother in previous families)

        Dim lngReturn As Long = 0
        Dim idx As Integer = Array.FindIndex(tTable, Function(ByVal tbl As TABLE) tbl.Nr = lngPersonnr)
        If idx > -1 Then
            lngReturn = idx + 1
        End If

        Return lngReturn

    End Function

    ''' <summary>
    ''' An asterisk marks the word to display: the result is the text between the space before the
    ''' first asterisk and the asterisk itself. "Karl Johan* Erik" has the asterisk at 11 and a
    ''' space at 5, so Mid from 6 for 5 characters gives "Johan". With no space before the asterisk
    ''' the word starts at 1, and a name without an asterisk comes back unchanged.
    ''' </summary>
    Private Function FormatFirstname(ByVal sName As String) As String
        ' Allways returns "display-name", when the id right to the astrix

        Dim sString As String
        Dim lPos As Integer = InStr(1, sName, "*")

        If lPos > 0 Then
            Dim lStart As Integer = 1
            For i As Integer = lPos To 1 Step -1
                If Mid(sName, i, 1) = " " Then
                    ' Get the start of the clue before the astrix
                    lStart = i + 1
                    Exit For
                End If
            Next
            sString = Mid(sName, lStart, lPos - lStart)
        Else
            ' just return value of sName
            sString = sName
        End If

        Return sString

    End Function

    ''' <summary>
    ''' Looks up the members of the family in which lngPerson is a child, taking Gender M as father
    ''' and F as mother; other or missing values are ignored. Each parent found gets a row numbered
    ''' 2n or 2n+1 in the next generation and is then recursed into, father's line first. The check
    ''' also passes at a generation equal to the limit, so with a limit of 2 rows reach generation
    ''' 3, and the caller filters those out.
    ''' </summary>
    Friend Sub GetParentRecursive(ByVal conn As OleDbConnection, ByVal dt As DataTable, ByVal lngPerson As Long, ByRef lngKekulesRelation As Long, ByRef intGeneration As Integer, ByVal decMaxGenerations As Decimal)
        ' Recursive method, which collects ancestor-data in a datatable

        If intGeneration <= decMaxGenerations AndAlso conn.State = ConnectionState.Open Then

            Dim lngFather As Long = 0
            Dim lngMother As Long = 0

            ' Get parents
            Dim oCmd As New OleDbCommand
            oCmd.Connection = conn
            oCmd.CommandText = "SELECT IndividualID, Gender FROM Individuals WHERE IndividualID IN " & _
                               "(SELECT IndividualID FROM Families WHERE FamilyID = " & _
                               "(SELECT FamilyID FROM Children WHERE IndividualID = " & lngPerson.ToString & "))"
            Dim rs As OleDbDataReader = oCmd.ExecuteReader
            If Not rs.IsClosed Then
                If rs.HasRows Then
                    ' If both members share a gender, the later row wins, since each match
                    ' overwrites the variable.
                    Do While rs.Read
                        ' Check for missing data
                        If Not IsDBNull(rs!IndividualID) AndAlso Not IsDBNull(rs!Gender) Then
                            Select Case rs!Gender.ToString
                                Case "M"
                                    ' Father
                                    lngFather = CLng(rs!IndividualID)
                                Case "F"
                                    ' Mother
                                    lngMother = CLng(rs!IndividualID)
                            End Select
                        End If
                    Loop
                End If
                rs.Close()
            End If
            oCmd.Dispose()

            ' Add father and go down one more level
            If lngFather > 0 Then
                Dim row As DataRow = dt.NewRow
                row.Item("AncestorID") = lngFather
                ' Kekulé arithmetic: the father of person 3 is 6 and the mother is 7.
                row.Item("KekulesRelation") = lngKekulesRelation * 2
                row.Item("Generation") = intGeneration + 1
                dt.Rows.Add(row)
                GetParentRecursive(conn, dt, lngFather, lngKekulesRelation * 2, intGeneration + 1, decMaxGenerations)
            End If

            ' Add mother and go down one more level
            If lngMother > 0 Then
                Dim row As DataRow = dt.NewRow
                row.Item("AncestorID") = lngMother
                row.Item("KekulesRelation") = lngKekulesRelation * 2 + 1
                row.Item("Generation") = intGeneration + 1
                dt.Rows.Add(row)
                GetParentRecursive(conn, dt, lngMother, lngKekulesRelation * 2 + 1, intGeneration + 1, decMaxGenerations)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes one entry that ends with a page-break div, which the ancestor builder relies on when
    ''' trimming the last break. Number 1 gets no heading. Any other number gets a relation heading
    ''' from Kekules2Relation and, when lngSpouse is set, a second block for the spouse headed with
    ''' the next number. Returns an empty string when the connection is not open.
    ''' </summary>
    Private Function GetAnsedel(ByRef conn As OleDbConnection, ByVal lngPerson As Long, ByVal lngKekules As Long, ByVal lngSpouse As Long, Optional ByVal strBookTitle As String = "") As String
        ' A method which returns an ancestor entry

        Dim strHTML As String = ""

        If conn.State = ConnectionState.Open Then

            ' Get data from database
            Dim strName As String = ""
            Dim strBirth As String = ""
            Dim strDeath As String = ""
            Dim strNotes As String = ""
            Dim strOccupation As String = ""
            Dim strTitle As String = ""
            ' The same six variables are reused for the spouse below. GetAnsedelFromDatabase
            ' clears them first, so no value from the first person leaks into the second.
            GetAnsedelFromDatabase(conn, lngPerson, strName, strBirth, strDeath, strNotes, strOccupation, strTitle)

            ' Get spouse or mother/father, which gets his/her own ansedel
            If lngKekules = 1 Then

                ' Add data to the html string
                strHTML &= GetAnsedelHTML(strName, strBirth, strDeath, strNotes, strOccupation, strTitle)

                ' Add images
                strHTML &= GetAnsedelImagesHTML(conn, lngPerson)

            Else
                strHTML = "<p><strong>" & Kekules2Relation(lngKekules) & "</strong></p>"

                ' Add data to the html string
                strHTML &= GetAnsedelHTML(strName, strBirth, strDeath, strNotes, strOccupation, strTitle)

                ' Add images
                strHTML &= GetAnsedelImagesHTML(conn, lngPerson)

                ' Add spouse
                If lngSpouse > 0 Then
                    ' Get data from database
                    GetAnsedelFromDatabase(conn, lngSpouse, strName, strBirth, strDeath, strNotes, strOccupation, strTitle)

                    strHTML &= "<p><strong>" & Kekules2Relation(lngKekules + 1) & "</strong></p>"
                    ' Add data to the html string
                    strHTML &= GetAnsedelHTML(strName, strBirth, strDeath, strNotes, strOccupation, strTitle)

                    ' Add images
                    strHTML &= GetAnsedelImagesHTML(conn, lngSpouse)
                End If

            End If

            strHTML &= "<div class=""pagebreak""></div>"

        End If

        Return strHTML

    End Function

    ''' <summary>
    ''' Every output is reset first, so a missing person or a closed connection yields empty fields.
    ''' The LEFT JOIN adds the Notes description when a note exists; only the first joined row is
    ''' read.
    ''' </summary>
    Private Sub GetAnsedelFromDatabase(ByRef conn As OleDbConnection, ByVal lngPerson As Long, ByRef strName As String, ByRef strBirth As String, ByRef strDeath As String, ByRef strNotes As String, ByRef strOccupation As String, ByRef strTitle As String)
        ' A method which gets data from the database

        strName = ""
        strBirth = ""
        strDeath = ""
        strNotes = ""
        strOccupation = ""
        strTitle = ""

        If conn.State = ConnectionState.Open Then

            ' Get a profile
            Dim oCmd As New OleDbCommand
            oCmd.Connection = conn
            oCmd.CommandText = "SELECT * FROM [Individuals] i LEFT JOIN Notes n ON i.IndividualID = n.IndividualID WHERE i.IndividualID = " & lngPerson.ToString
            Dim rs As OleDbDataReader = oCmd.ExecuteReader
            If Not rs.IsClosed Then
                If rs.HasRows Then
                    rs.Read()

                    ' Get occupation
                    If Not IsDBNull(rs!Occupation) Then
                        strOccupation = rs!Occupation.ToString
                    End If

                    ' Get title
                    If Not IsDBNull(rs!Title) Then
                        strTitle = rs!Title.ToString
                    End If

                    ' Get name
                    If Not IsDBNull(rs!FirstName) Then
                        strName = rs!FirstName.ToString
                        If Not IsDBNull(rs!LastName) Then
                            strName &= " "
                        End If
                    End If
                    If Not IsDBNull(rs!LastName) Then
                        strName &= rs!LastName.ToString
                    End If

                    ' Get birth data
                    Dim strBirthDate As String = ""
                    ' GetDateHTML gives the stored date with any prefix word, or "" for a NULL or
                    ' blank column.
                    GetDateHTML(rs, "BirthDate", strBirthDate)
                    ' The birth text is date and place, date only, or place only. With neither,
                    ' strBirth stays empty and GetAnsedelHTML skips it; death follows the same
                    ' pattern below.
                    If Not String.IsNullOrEmpty(strBirthDate) Then
                        If Not IsDBNull(rs!BirthPlace) Then
                            strBirth = "Född " & strBirthDate & " i " & rs!BirthPlace.ToString
                        Else
                            strBirth = "Född " & strBirthDate
                        End If
                    ElseIf String.IsNullOrEmpty(strBirthDate) And Not IsDBNull(rs!BirthPlace) Then
                        strBirth = "Född i " & rs!BirthPlace.ToString
                    End If

                    ' Get death data
                    Dim strDeathDate As String = ""
                    GetDateHTML(rs, "DeathDate", strDeathDate)
                    If Not String.IsNullOrEmpty(strDeathDate) Then
                        If Not IsDBNull(rs!DeathPlace) Then
                            strDeath = "Avled " & strDeathDate & " i " & rs!DeathPlace.ToString
                        Else
                            strDeath = "Avled " & strDeathDate
                        End If
                    ElseIf String.IsNullOrEmpty(strDeathDate) And Not IsDBNull(rs!DeathPlace) Then
                        strDeath = "Avled i " & rs!DeathPlace.ToString
                    End If

                    ' Get notes
                    If Not IsDBNull(rs!Description) Then
                        strNotes = rs!Description.ToString
                    End If
                End If
                rs.Close()
            End If
            oCmd.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Each non-empty field becomes its own paragraph. The title is shown only when there is no
    ''' occupation.
    ''' </summary>
    Private Function GetAnsedelHTML(ByVal strName As String, ByVal strBirth As String, ByVal strDeath As String, ByVal strNotes As String, ByVal strOccupation As String, ByVal strTitle As String) As String
        ' A method which returns data for one person in an ancestors book

        Dim strHTML As String = ""

        ' Add data
        If Not String.IsNullOrEmpty(strName) Then
            strHTML &= "<p>" & strName & "</p>"
        End If
        If Not String.IsNullOrEmpty(strOccupation) Then
            strHTML &= "<p>Yrke: " & strOccupation & "</p>"
        ElseIf Not String.IsNullOrEmpty(strTitle) Then
            strHTML &= "<p>Titel: " & strTitle & "</p>"
        End If
        If Not String.IsNullOrEmpty(strBirth) Then
            strHTML &= "<p>" & strBirth & "</p>"
        End If
        If Not String.IsNullOrEmpty(strDeath) Then
            strHTML &= "<p>" & strDeath & "</p>"
        End If
        If Not String.IsNullOrEmpty(strNotes) Then
            strHTML &= "<p>" & strNotes.Replace(vbCrLf, "<br>") & "</p>"
        End If

        Return strHTML

    End Function

    ''' <summary>
    ''' Writes one block per image row in SortOrder. The stored file path goes into src unchanged
    ''' and GetImageAltText derives the alt text. Rows with a NULL file are skipped, and a closed
    ''' connection gives "".
    ''' </summary>
    Private Function GetAnsedelImagesHTML(ByRef conn As OleDbConnection, ByVal lngPerson As Long) As String

        Dim strHTML As String = ""

        If conn.State = ConnectionState.Open Then

            ' Get images
            Dim oCmd As New OleDbCommand
            oCmd.Connection = conn
            oCmd.CommandText = "SELECT ImageFile, ImageCaption FROM Images WHERE IndividualID = " & _
                               lngPerson.ToString & " ORDER BY SortOrder"
            Dim rs As OleDbDataReader = oCmd.ExecuteReader
            If Not rs.IsClosed Then
                If rs.HasRows Then
                    Do While rs.Read
                        If Not IsDBNull(rs!ImageFile) Then
                            ' URL of image
                            strHTML &= "<div class=""mb-1"">"
                            strHTML &= "<img src=""" & rs!ImageFile.ToString & """ class=""img mb-1"" alt=""" & GetImageAltText(rs!ImageFile.ToString) & """>"
                            If Not IsDBNull(rs!ImageCaption) Then
                                ' Image caption
                                strHTML &= "<p>" & rs!ImageCaption.ToString & "</p>"
                            End If
                            strHTML &= "</div>"
                        End If
                    Loop
                End If
                rs.Close()
            End If
            oCmd.Dispose()

        End If

        Return strHTML

    End Function

    ''' <summary>
    ''' The inner subquery finds the person's families, and the middle one keeps those with exactly
    ''' one Families row, that is, only this person. The outer query returns their children. The
    ''' list is empty when the connection is closed or nothing matches.
    ''' </summary>
    Private Function GetChildrenWithOnlyOneKnownParent(ByRef conn As OleDbConnection, ByVal lngPersonnr As Long) As List(Of Long)
        ' A method, which returns a list of Individualids of children with no known second parent

        Dim lst As New List(Of Long)

        If conn.State = ConnectionState.Open Then

            ' Get a list of children with no known second parent
            Dim oCmd As New OleDbCommand
            oCmd.Connection = conn
            oCmd.CommandText = "SELECT IndividualID FROM Children WHERE FamilyID IN " & _
                               "(SELECT FamilyID FROM Families WHERE FamilyID IN (SELECT FamilyID FROM Families WHERE IndividualID = " & lngPersonnr.ToString & ") GROUP BY FamilyID HAVING COUNT(FamilyID) = 1)"
            Dim rs As OleDbDataReader = oCmd.ExecuteReader
            If Not rs.IsClosed Then
                If rs.HasRows Then
                    Do While rs.Read
                        If Not IsDBNull(rs(0)) Then
                            lst.Add(CLng(rs(0)))
                        End If
                    Loop
                End If
                rs.Close()
            End If

        End If

        Return lst

    End Function

    ''' <summary>
    ''' Leaves strDate empty when the column is NULL or blank, else the stored date with its prefix
    ''' (Cirka, Före, Efter) written before it in lower case.
    ''' </summary>
    Private Sub GetDateHTML(ByVal rs As OleDbDataReader, ByVal strColumn As String, ByRef strDate As String)
        strDate = ""
        If IsDBNull(rs(strColumn)) OrElse Len(Trim(rs(strColumn).ToString)) = 0 Then Exit Sub
        ' The box is never shown. It is handed to EnumPrefixDate and GetDateAndPrefix, and its
        ' selection afterwards decides the prefix.
        Dim cbo As New ComboBox
        EnumPrefixDate(cbo)
        strDate = GetDateAndPrefix(Trim(rs(strColumn).ToString), cbo)
        ' Index 0 or -1 adds nothing; any higher index puts its lower-cased text and a space
        ' before the date.
        If cbo.SelectedIndex > 0 Then strDate = cbo.SelectedItem.ToString.ToLower & " " & strDate
        ' Disposed here because the box never joins a form's controls.
        cbo.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the first Notes row's Description, or "" for no row, NULL or a closed connection.
    ''' The text keeps its CRLF line breaks, which callers turn into &lt;br&gt;.
    ''' </summary>
    Private Function GetDescription(ByVal conn As OleDbConnection, ByVal lngPersonnr As Long) As String
        ' A function, which returns the description from the notes

        Dim sReturn As String = ""

        If conn.State = ConnectionState.Open Then

            Dim oCmd As New OleDbCommand
            Dim rs As OleDbDataReader
            oCmd.Connection = conn
            oCmd.CommandText = "SELECT Description FROM Notes WHERE IndividualID = " & lngPersonnr.ToString
            rs = oCmd.ExecuteReader
            If Not rs.IsClosed Then
                If rs.HasRows Then
                    rs.Read()
                    If Not IsDBNull(rs(0)) Then
                        sReturn = rs(0).ToString
                    End If
                End If
                rs.Close()
            End If

        End If

        Return sReturn

    End Function

    ''' <summary>
    ''' Returns the raw FirstName including any asterisk marker; callers pass it through
    ''' FormatFirstname.
    ''' </summary>
    Private Function GetFirstName(ByVal conn As OleDbConnection, ByVal lngPersonnr As Long) As String
        ' A function, which returns the firstname of an individual

        Dim sReturn As String = ""

        If conn.State = ConnectionState.Open Then

            Dim oCmd As New OleDbCommand
            Dim rs As OleDbDataReader
            oCmd.Connection = conn
            oCmd.CommandText = "SELECT FirstName FROM Individuals WHERE IndividualID = " & lngPersonnr.ToString
            rs = oCmd.ExecuteReader
            If Not rs.IsClosed Then
                If rs.HasRows Then
                    rs.Read()
                    If Not IsDBNull(rs(0)) Then
                        sReturn = rs(0).ToString
                    End If
                End If
                rs.Close()
            End If

        End If

        Return sReturn

    End Function

    ''' <summary>
    ''' Takes the text between the last backslash and the extension, preferring ".jp", then ".png",
    ''' then the last dot. For "C:\pics\old_house.jpg", idx1 is 7 and idx2 is 17, so Substring(8, 9)
    ''' gives "old_house", returned as "old house". A path with no backslash after index 0, or no
    ''' dot after it, gives "".
    ''' </summary>
    Private Function GetImageAltText(ByVal strSrc As String) As String
        ' Get the filename from the path and filetype
        Dim strValue As String = ""
        If Not String.IsNullOrEmpty(strSrc) Then
            Dim idx1 As Integer = strSrc.LastIndexOf("\")
            Dim idx2 As Integer = strSrc.LastIndexOf(".jp")
            If idx2 = -1 Then
                idx2 = strSrc.LastIndexOf(".png")
            End If
            If idx2 = -1 Then
                idx2 = strSrc.LastIndexOf(".")
            End If
            If idx1 > 0 AndAlso idx2 > 0 AndAlso idx2 > idx1 Then
                strValue = strSrc.Substring(idx1 + 1, (idx2 - idx1) - 1)
            End If
        End If

        ' Change underscore to space
        Return strValue.Replace("_", " ")

    End Function

    ''' <summary>
    ''' Writes the person's images first, then those of each spouse with SpouseNr above 0, in family
    ''' order. Unlike the ancestor images, these carry no alt text. The For Each needs arrSpouses to
    ''' be an array, possibly empty, not Nothing.
    ''' </summary>
    Private Function GetImages(ByVal conn As OleDbConnection, ByVal lngPersonnr As Long, ByVal arrSpouses() As FAMILY) As String
        ' A function which will get an image including a caption

        Dim sReturn As String = ""

        If conn.State = ConnectionState.Open Then

            Dim oCmd As New OleDbCommand
            Dim rs As OleDbDataReader
            oCmd.Connection = conn

            ' Individual
            oCmd.CommandText = "SELECT * FROM Images WHERE IndividualID = " & lngPersonnr.ToString & " ORDER BY SortOrder"
            rs = oCmd.ExecuteReader
            If Not rs.IsClosed Then
                If rs.HasRows Then
                    Do While rs.Read
                        If Not IsDBNull(rs!ImageFile) Then
                            ' URL of image
                            sReturn &= "<div class=""mb-1""><img src=""" & rs!ImageFile.ToString & """ class=""img"">"
                            If Not IsDBNull(rs!ImageCaption) Then
                                ' Image caption
                                sReturn &= "<p>" & rs!ImageCaption.ToString & "</p>"
                            End If
                            sReturn &= "</div>"
                        End If
                    Loop
                End If
                rs.Close()
            End If

            ' Get images for each spouse
            For Each fam As FAMILY In arrSpouses
                If fam.SpouseNr > 0 Then
                    oCmd.CommandText = "SELECT * FROM Images WHERE IndividualID = " & fam.SpouseNr.ToString & " ORDER BY SortOrder"
                    rs = oCmd.ExecuteReader
                    If Not rs.IsClosed Then
                        If rs.HasRows Then
                            Do While rs.Read
                                If Not IsDBNull(rs!ImageFile) Then
                                    ' URL of image
                                    sReturn &= "<div class=""mb-1""><img src=""" & rs!ImageFile.ToString & """ class=""img"">"
                                    If Not IsDBNull(rs!ImageCaption) Then
                                        ' Image caption
                                        sReturn &= "<p>" & rs!ImageCaption.ToString & "</p>"
                                    End If
                                    sReturn &= "</div>"
                                End If
                            Loop
                        End If
                        rs.Close()
                    End If
                End If
            Next

            oCmd.Dispose()

        End If

        Return sReturn

    End Function

    ''' <summary>
    ''' Opens and closes its own connection from the string, so the radio handlers can call it with
    ''' no connection open. An empty connection string returns "".
    ''' </summary>
    Private Function GetName(ByVal strConn As String, ByVal lngPersonnr As Long) As String
        ' A function, which returns the name of an individual

        Dim sReturn As String = ""

        If Len(strConn) > 0 Then
            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn
            conn.Open()
            If conn.State = ConnectionState.Open Then

                Dim oCmd As New OleDbCommand
                oCmd.Connection = conn
                oCmd.CommandText = "SELECT * FROM Individuals WHERE IndividualID = " & lngPersonnr.ToString
                Dim rs As OleDbDataReader = oCmd.ExecuteReader
                If Not rs.IsClosed Then
                    If rs.HasRows Then
                        rs.Read()

                        Dim sFirstname As String = ""
                        Dim sLastname As String = ""

                        If Not IsDBNull(rs!FirstName) Then
                            sFirstname = FormatFirstname(rs!FirstName.ToString)
                        End If
                        ' The space goes before the last name only when a display first name
                        ' exists.
                        If sFirstname.Length > 0 Then
                            If Not IsDBNull(rs!LastName) Then
                                sLastname = " " & rs!LastName.ToString
                            End If
                        ElseIf Not IsDBNull(rs!LastName) Then
                            sLastname = rs!LastName.ToString
                        End If
                        sReturn = sFirstname & sLastname

                    End If
                    rs.Close()
                End If

                oCmd.Dispose()
                conn.Close()
            End If

        End If

        Return sReturn

    End Function

    ''' <summary>
    ''' Builds one line for a person: gender icon, display name, then birth and death clauses with
    ''' the raw stored dates. bChild picks the child or adult icon for M and F; any other gender
    ''' gets no icon. An unknown ID returns "".
    ''' </summary>
    Private Function GetPersonData(ByRef conn As OleDbConnection, ByVal lngPersonnr As Long, Optional ByVal bChild As Boolean = False, Optional ByVal strImagePath As String = "") As String
        ' A function, which returns the name of an individual including birth- and/or deathdate, etc

        GetPersonData = ""

        Dim oCmd As New OleDbCommand
        Dim rs As OleDbDataReader
        oCmd.Connection = conn
        oCmd.CommandText = "SELECT * FROM Individuals WHERE IndividualID = " & lngPersonnr.ToString
        rs = oCmd.ExecuteReader

        Dim sReturn As String = ""

        If Not rs.IsClosed Then
            If rs.HasRows Then
                rs.Read()

                ' Get the gender
                Select Case rs!Gender.ToString
                    Case "M"
                        Select Case bChild
                            Case True
                                ' The icon is inlined as a data URI built from GetImageString's
                                ' result, so the page needs no image files for the gender icons.
                                sReturn = "<img src = ""data:image/png;base64," & GetImageString("Boy16") & """ alt=""Pojke""> "
                            Case False
                                sReturn = "<img src = ""data:image/png;base64," & GetImageString("Man16") & """ alt=""Man""> "
                        End Select

                    Case "F"
                        Select Case bChild
                            Case True
                                sReturn = "<img src = ""data:image/png;base64," & GetImageString("Girl16") & """ alt=""Flicka""> "
                            Case False
                                sReturn = "<img src = ""data:image/png;base64," & GetImageString("Woman16") & """ alt=""Kvinna""> "
                        End Select
                End Select

                ' Get firstname
                If Not IsDBNull(rs!FirstName) Then
                    ' FormatFirstname keeps only the marked word of a first name.
                    sReturn &= FormatFirstname(rs!FirstName.ToString)
                    If Not IsDBNull(rs!LastName) Then
                        sReturn &= " "
                    End If
                End If

                ' Get lastname
                If Not IsDBNull(rs!LastName) Then
                    sReturn &= rs!LastName.ToString
                End If

                ' At this point sReturn already holds the icon for M or F, so NN appears only when
                ' there is neither an icon nor a name.
                If Len(sReturn) = 0 Then
                    ' No name, just show: NN
                    sReturn = "NN"
                End If

                ' Add birth information
                If Not IsDBNull(rs!BirthDate) Or Not IsDBNull(rs!BirthPlace) Then

                    sReturn &= ", född"
                    ' Get birthdate
                    If Not IsDBNull(rs!BirthDate) Then
                        ' The date is written as stored, without the prefix handling used in the
                        ' ancestor book.
                        sReturn &= " " & rs!BirthDate.ToString
                    End If

                    ' Get birthplace
                    If Not IsDBNull(rs!BirthPlace) Then
                        sReturn &= " i " & rs!BirthPlace.ToString
                    End If

                End If

                ' Add death information
                If Not IsDBNull(rs!DeathDate) Or Not IsDBNull(rs!DeathPlace) Then

                    sReturn &= ", avled"
                    ' Get deathdate
                    If Not IsDBNull(rs!DeathDate) Then
                        sReturn &= " " & rs!DeathDate.ToString
                    End If

                    ' Get deathplace
                    If Not IsDBNull(rs!DeathPlace) Then
                        sReturn &= " i " & rs!DeathPlace.ToString
                    End If

                End If

            End If
            rs.Close()
        End If

        GetPersonData = sReturn
        oCmd.Dispose()

    End Function

    ''' <summary>
    ''' Returns the first other member of the family, or 0 when the person is its only member.
    ''' </summary>
    Private Function GetSpouse(ByRef conn As OleDbConnection, ByVal intFamiljenr As Integer, ByVal lngCurNr As Long) As Long
        ' A method which get the Individualid for a spouse

        Dim lngReturn As Long = 0

        Dim oCmd As New OleDbCommand
        Dim rs As OleDbDataReader
        oCmd.Connection = conn
        ' Excluding lngCurNr leaves the partner; in a single-member family no row remains.
        oCmd.CommandText = "SELECT IndividualID FROM Families WHERE FamilyID = " & intFamiljenr.ToString & " AND IndividualID <> " & lngCurNr.ToString
        rs = oCmd.ExecuteReader
        If Not rs.IsClosed Then
            If rs.HasRows Then
                rs.Read()
                lngReturn = CLng(rs(0))
            End If
            rs.Close()
        End If

        oCmd.Dispose()

        Return lngReturn

    End Function

    ''' <summary>
    ''' Splits the text into two-character groups joined by single spaces, for example "fmf" to "fm
    ''' f". RTrim removes the space after the last group.
    ''' </summary>
    Private Sub InsertSpaces(ByRef sText As String)

        Dim i As Short
        Dim sTemp As String

        sTemp = ""
        For i = 1 To Len(sText) Step 2
            sTemp = sTemp & Mid(sText, i, 2) & " "
        Next

        sTemp = RTrim(sTemp)
        sText = sTemp

    End Sub

    ''' <summary>
    ''' True for any Families row, including a family with this person alone. The descendant builder
    ''' uses it to decide whether a child gets a table.
    ''' </summary>
    Private Function IsMarried(ByRef conn As OleDbConnection, ByVal lngPersonnr As Long) As Boolean
        ' A method, which returns True if this person belongs to a family

        Dim bReturn As Boolean = False

        Dim oCmd As New OleDbCommand
        Dim rs As OleDbDataReader
        oCmd.Connection = conn
        oCmd.CommandText = "SELECT * FROM Families WHERE IndividualID = " & lngPersonnr.ToString
        rs = oCmd.ExecuteReader

        If Not rs.IsClosed Then
            bReturn = rs.HasRows

            rs.Close()
        End If

        oCmd.Dispose()

        Return bReturn

    End Function

    ''' <summary>
    ''' Turns a Kekulé number into a chain of relation words. Each step takes the parity of Nr: even
    ''' means a father ("f") and halves it, odd means a mother ("m") and maps it to (Nr - 1) / 2,
    ''' until 1 is reached. For 10 this gives f, 5; m, 2; f, 1, then reversed "fmf", grouped "fm f",
    ''' rewritten "farmors f", corrected "farmors far", and capitalized "Farmors far". Nr 1 gives
    ''' "".
    ''' </summary>
    Friend Function Kekules2Relation(ByVal Nr As Double) As String

        Dim sRelation As String = ""
        Do While Nr > 1
            ' 0 = far, 1 = mor
            If CShort(Microsoft.VisualBasic.Right(Nr, 1)) Mod 2 = 0 Then
                sRelation = sRelation & "f"
                Nr = Nr / 2
            Else
                sRelation = sRelation & "m"
                Nr = (Nr / 2) - 0.5
            End If
        Loop

        ' The letters were gathered from the ancestor toward the proband; reversing them makes the
        ' chain read outward from the proband.
        sRelation = StrReverse(sRelation)
        InsertSpaces(sRelation)
        ' Pairs followed by a space take the possessive form first, and the second pass then names
        ' the final pair. None of the produced words contains ff, fm, mf or mm, so the second pass
        ' cannot alter them.
        sRelation = sRelation.Replace("ff ", "farfars ").Replace("fm ", "farmors ").Replace("mf ", "morfars ").Replace("mm ", "mormors ")
        sRelation = sRelation.Replace("ff", "farfar").Replace("fm", "farmor").Replace("mf", "morfar").Replace("mm", "mormor")

        ' A lone letter, as for Kekulé numbers 2 and 3, becomes far or mor.
        If sRelation = "f" Then
            sRelation = "far"
        ElseIf sRelation = "m" Then
            sRelation = "mor"
        End If

        ' Make correction concerning the last whitespace
        If sRelation.EndsWith(" f") Then
            sRelation = Microsoft.VisualBasic.Left(sRelation, Len(sRelation) - 2) & " far"
        ElseIf sRelation.EndsWith(" m") Then
            sRelation = Microsoft.VisualBasic.Left(sRelation, Len(sRelation) - 2) & " mor"
        End If

        ' Uppercase first letter
        sRelation = UppercaseFirstLetter(sRelation)

        Return sRelation

    End Function

    ''' <summary>
    ''' Null or empty input is returned as is; otherwise only the first character changes.
    ''' </summary>
    Private Function UppercaseFirstLetter(ByVal val As String) As String
        ' Uppercase the first character
        If String.IsNullOrEmpty(val) Then
            Return val
        End If
        Dim array() As Char = val.ToCharArray
        array(0) = Char.ToUpper(array(0))
        Return New String(array)
    End Function

End Class
