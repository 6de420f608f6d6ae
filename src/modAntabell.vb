''' <summary>
''' Builds the antabell (a table of a person's ancestors), its ansedlar (one ancestor sheet per
''' person) and the antavla (a pedigree chart). The ancestors are collected by the ancestor book's
''' Kekulé recursion (frmPrint.GetParentRecursive) and named by frmPrint.Kekules2Relation. The
''' proband is number 1 in generation 1, the father of number n is 2n and the mother 2n + 1, so
''' generation g holds the numbers 2^(g - 1) to 2^g - 1. With intMaxGen 3 the table goes to the
''' grandparents, as a stamtavla with intMaxGen 3 goes to the grandchildren.
''' </summary>
Module modAntabell
    Public bStradonitz As Boolean
    Public bCreateAnsedlar As Boolean
    Public bCreateAntavlor As Boolean
    Public bNotis As Boolean
    ''' <summary>
    ''' Generations in the antavlor written beside the ansedlar. Starts at the antavla dialog's own
    ''' default.
    ''' </summary>
    Public intAntalGenerationer As Integer = 5
    Public bolColor As Boolean

    ''' <summary>
    ''' Returns the path of the antabell file when bolSaveToFile is set, otherwise the HTML itself.
    ''' With bolSaveToFile each person also gets an ansedel in ansedlar\, and with bolCreateAntavlor
    ''' an antavla of intAntavlaGen generations in antavla\. bolNotis adds each child's Notis rows of
    ''' the kind in My.Settings.NotisRad to the ansedlar. An error is shown and gives "".
    ''' </summary>
    Public Function CreateAntabell(ByVal strConn As String, ByVal lngProband As Long, ByVal intMaxGen As Integer, ByVal bolStradonitz As Boolean, ByVal bolSaveToFile As Boolean, Optional ByVal bolCreateAntavlor As Boolean = False, Optional ByVal intAntavlaGen As Integer = 0, Optional ByVal bolNotis As Boolean = False) As String
        Dim sReturn As String = ""

        If Len(strConn) = 0 Then Return sReturn

        Dim conn As New OleDb.OleDbConnection
        conn.ConnectionString = strConn

        Try
            conn.Open()
            If conn.State = ConnectionState.Open Then
                Dim strProband As String = GetAnName(GetPerson(conn, lngProband))
                Dim dt As DataTable = GetAncestors(conn, lngProband, intMaxGen)
                Dim rows() As DataRow = dt.Select("Generation <= " & (intMaxGen - 1).ToString, "Generation, KekulesRelation")
                Dim strBuffer As String
                Dim intGeneration As Integer = -1

                strBuffer = "<!DOCTYPE html>" & vbCrLf
                strBuffer &= "<html lang=""sv"">" & vbCrLf
                strBuffer &= "<head>" & vbCrLf
                strBuffer &= "<title>Antabell för " & strProband & "</title>" & vbCrLf
                strBuffer &= "<meta charset=""utf-8"">" & vbCrLf
                strBuffer &= GetInlineStyle()
                strBuffer &= "</head>" & vbCrLf
                strBuffer &= "<body>" & vbCrLf
                strBuffer &= "<h1>Antabell för " & strProband & "</h1>" & vbCrLf
                strBuffer &= "<table>" & vbCrLf
                strBuffer &= "<tr><th>" & IIf(bolStradonitz, "Nr", "Släktskap").ToString & "</th><th>Namn</th><th>Född</th><th>Avled</th></tr>" & vbCrLf

                For Each row As DataRow In rows
                    Dim lngPerson As Long = CLng(row("AncestorID"))
                    Dim rowPerson As DataRow = GetPerson(conn, lngPerson)
                    Dim strName As String = GetAnName(rowPerson)

                    ' The rows come sorted by generation, so a heading starts each new one.
                    If CInt(row("Generation")) <> intGeneration Then
                        intGeneration = CInt(row("Generation"))
                        strBuffer &= "<tr><th colspan=""4"">Generation " & (intGeneration + 1).ToString & "</th></tr>" & vbCrLf
                    End If

                    If bolSaveToFile Then strName = "<a href=""../ansedlar/" & lngPerson.ToString & ".html"">" & strName & "</a>"

                    strBuffer &= "<tr><td>" & GetAnLabel(CLng(row("KekulesRelation")), bolStradonitz) & "</td><td>" & strName & "</td><td>" &
                        GetAnEvent(rowPerson, "BirthDate", "BirthPlace") & "</td><td>" & GetAnEvent(rowPerson, "DeathDate", "DeathPlace") & "</td></tr>" & vbCrLf
                Next

                strBuffer &= "</table>" & vbCrLf
                strBuffer &= "</body>" & vbCrLf
                strBuffer &= "</html>" & vbCrLf

                If bolSaveToFile Then
                    ' A person met twice (the same ancestor on two lines) gets one ansedel and one
                    ' antavla, written for the lowest number.
                    Dim lstWritten As New List(Of Long)

                    For Each row As DataRow In rows
                        If Not lstWritten.Contains(CLng(row("AncestorID"))) Then
                            lstWritten.Add(CLng(row("AncestorID")))
                            WriteAnsedel(conn, dt, lngProband, CLng(row("AncestorID")), CLng(row("KekulesRelation")), intMaxGen, bolStradonitz, bolCreateAntavlor, bolNotis)
                            If bolCreateAntavlor Then BuildAntavla(conn, CLng(row("AncestorID")), intAntavlaGen, bolColor, True)
                        End If
                    Next

                    sReturn = Application.StartupPath & "\antabell\" & lngProband.ToString & ".html"
                    WriteHTML(sReturn, strBuffer)
                Else
                    sReturn = strBuffer
                End If

                dt.Dispose()
                conn.Close()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CreateAntabell")
            sReturn = ""
        End Try
        conn.Dispose()

        Return sReturn
    End Function

    ''' <summary>
    ''' Returns the path of the antavla file when bolSaveToFile is set, otherwise the HTML itself.
    ''' An error is shown and gives "".
    ''' </summary>
    Public Function CreateAntavla(ByVal strConn As String, ByVal lngProband As Long, ByVal intMaxGen As Integer, ByVal bolColor As Boolean, Optional ByVal bolSaveToFile As Boolean = False) As String
        Dim sReturn As String = ""

        If Len(strConn) = 0 Then Return sReturn

        Dim conn As New OleDb.OleDbConnection
        conn.ConnectionString = strConn

        Try
            conn.Open()
            If conn.State = ConnectionState.Open Then
                sReturn = BuildAntavla(conn, lngProband, intMaxGen, bolColor, bolSaveToFile)
                conn.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CreateAntavla")
        End Try
        conn.Dispose()

        Return sReturn
    End Function

    ''' <summary>
    ''' The chart is a table with one column per generation, the proband at the left. It has 2^(intMaxGen
    ''' - 1) rows, and a cell of generation g spans 2^(intMaxGen - g) of them, so each person stands
    ''' beside his or her two parents; the father's line is on top. In colour, men are blue, women
    ''' red, the proband green and unknown persons gray.
    ''' </summary>
    Private Function BuildAntavla(ByVal conn As OleDb.OleDbConnection, ByVal lngProband As Long, ByVal intMaxGen As Integer, ByVal bolColor As Boolean, ByVal bolSaveToFile As Boolean) As String
        Dim sReturn As String
        Dim strProband As String = GetAnName(GetPerson(conn, lngProband))
        Dim dt As DataTable = GetAncestors(conn, lngProband, intMaxGen)
        Dim strBuffer As String
        Dim intRows As Integer = CInt(2 ^ (intMaxGen - 1))

        strBuffer = "<!DOCTYPE html>" & vbCrLf
        strBuffer &= "<html lang=""sv"">" & vbCrLf
        strBuffer &= "<head>" & vbCrLf
        strBuffer &= "<title>Antavla för " & strProband & "</title>" & vbCrLf
        strBuffer &= "<meta charset=""utf-8"">" & vbCrLf
        strBuffer &= GetInlineStyle()
        strBuffer &= "</head>" & vbCrLf
        strBuffer &= "<body>" & vbCrLf
        strBuffer &= "<h1>Antavla för " & strProband & "</h1>" & vbCrLf
        strBuffer &= "<table>" & vbCrLf

        For r As Integer = 0 To intRows - 1
            strBuffer &= "<tr>"
            For g As Integer = 1 To intMaxGen
                Dim intSpan As Integer = CInt(2 ^ (intMaxGen - g))

                If r Mod intSpan = 0 Then
                    Dim lngNr As Long = CLng(2 ^ (g - 1)) + r \ intSpan
                    Dim rows() As DataRow = dt.Select("KekulesRelation = " & lngNr.ToString & " AND Generation <= " & (intMaxGen - 1).ToString)
                    Dim strClass As String = ""

                    If bolColor Then
                        If rows.Length = 0 Then
                            strClass = " class=""bg-gray"""
                        ElseIf lngNr = 1 Then
                            strClass = " class=""bg-green"""
                        ElseIf lngNr Mod 2 = 0 Then
                            strClass = " class=""bg-blue"""
                        Else
                            strClass = " class=""bg-red"""
                        End If
                    End If

                    strBuffer &= "<td rowspan=""" & intSpan.ToString & """" & strClass & ">"
                    If rows.Length > 0 Then
                        Dim rowPerson As DataRow = GetPerson(conn, CLng(rows(0)("AncestorID")))
                        Dim strBirth As String = GetAnEvent(rowPerson, "BirthDate", "BirthPlace")
                        Dim strDeath As String = GetAnEvent(rowPerson, "DeathDate", "DeathPlace")

                        strBuffer &= "<small>" & lngNr.ToString & "</small><br><strong>" & GetAnName(rowPerson) & "</strong>"
                        If Len(strBirth) > 0 Then strBuffer &= "<br>* " & strBirth
                        If Len(strDeath) > 0 Then strBuffer &= "<br>&#8224; " & strDeath
                    End If
                    strBuffer &= "</td>"
                End If
            Next g
            strBuffer &= "</tr>" & vbCrLf
        Next r

        strBuffer &= "</table>" & vbCrLf
        strBuffer &= "</body>" & vbCrLf
        strBuffer &= "</html>" & vbCrLf

        dt.Dispose()

        If bolSaveToFile Then
            ' Named after the person, like the stamtavla, so a later run replaces it.
            sReturn = Application.StartupPath & "\antavla\" & lngProband.ToString & ".html"
            WriteHTML(sReturn, strBuffer)
        Else
            sReturn = strBuffer
        End If

        Return sReturn
    End Function

    ''' <summary>
    ''' Rows of AncestorID, KekulesRelation and Generation as the ancestor book collects them, with
    ''' the proband added as number 1 in Generation 0. Generation counts from the proband's parents,
    ''' so the shown generation is Generation + 1; the recursion fetches one generation more than
    ''' intMaxGen, which the callers leave out.
    ''' </summary>
    Private Function GetAncestors(ByVal conn As OleDb.OleDbConnection, ByVal lngProband As Long, ByVal intMaxGen As Integer) As DataTable
        Dim dt As New DataTable
        Dim row As DataRow
        Dim lngKekulesRelation As Long = 1
        Dim intGeneration As Integer = 0

        dt.Columns.Add("AncestorID", GetType(Long))
        dt.Columns.Add("KekulesRelation", GetType(Long))
        dt.Columns.Add("Generation", GetType(Integer))

        row = dt.NewRow
        row("AncestorID") = lngProband
        row("KekulesRelation") = 1
        row("Generation") = 0
        dt.Rows.Add(row)

        frmPrint.GetParentRecursive(conn, dt, lngProband, lngKekulesRelation, intGeneration, intMaxGen - 1)

        Return dt
    End Function

    ''' <summary>
    ''' The number itself with Stradonitz numbering, otherwise the relation ("Farmor", "Morfars
    ''' far"); the proband is "Proband".
    ''' </summary>
    Private Function GetAnLabel(ByVal lngNr As Long, ByVal bolStradonitz As Boolean) As String
        If bolStradonitz Then
            Return lngNr.ToString
        ElseIf lngNr = 1 Then
            Return "Proband"
        Else
            Return frmPrint.Kekules2Relation(lngNr)
        End If
    End Function

    ''' <summary>
    ''' "date i place", the date alone or "i place", as the stamtabell writes them; "" when neither
    ''' is stored or the person is missing.
    ''' </summary>
    Private Function GetAnEvent(ByVal rowPerson As DataRow, ByVal strDateColumn As String, ByVal strPlaceColumn As String) As String
        Dim sReturn As String = ""

        If rowPerson Is Nothing Then Return sReturn

        If Not IsDBNull(rowPerson(strDateColumn)) Then sReturn = rowPerson(strDateColumn).ToString
        If Not IsDBNull(rowPerson(strPlaceColumn)) Then sReturn = Trim(sReturn & " i " & rowPerson(strPlaceColumn).ToString)

        Return sReturn
    End Function

    ''' <summary>
    ''' Starred given name plus last name as in the stamtabell, or "NN" when the person has neither
    ''' or is missing.
    ''' </summary>
    Private Function GetAnName(ByVal rowPerson As DataRow) As String
        Dim sReturn As String = ""

        If Not rowPerson Is Nothing Then
            If Not IsDBNull(rowPerson("FirstName")) Then sReturn = modStamtabell.FormatFirstname(rowPerson("FirstName").ToString)
            If Not IsDBNull(rowPerson("LastName")) Then sReturn = Trim(sReturn & " " & rowPerson("LastName").ToString)
        End If
        If Len(sReturn) = 0 Then sReturn = "NN"

        Return sReturn
    End Function

    ''' <summary>
    ''' The person's Individuals row, or Nothing when there is none.
    ''' </summary>
    Private Function GetPerson(ByVal conn As OleDb.OleDbConnection, ByVal lngPersonnr As Long) As DataRow
        Dim dt As New DataTable
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM Individuals WHERE IndividualID = ?", conn)
        cmd.Parameters.AddWithValue("@IndividualID", lngPersonnr)
        Dim da As New OleDb.OleDbDataAdapter(cmd)

        da.Fill(dt)
        da.Dispose()
        cmd.Dispose()

        If dt.Rows.Count > 0 Then Return dt.Rows(0)
        Return Nothing
    End Function

    ''' <summary>
    ''' One line for a person as the stamtabell writes it: name, then ", född" and ", avled" parts
    ''' when known.
    ''' </summary>
    Private Function GetPersonLine(ByVal rowPerson As DataRow) As String
        Dim sReturn As String = GetAnName(rowPerson)
        Dim strEvent As String

        strEvent = GetAnEvent(rowPerson, "BirthDate", "BirthPlace")
        If Len(strEvent) > 0 Then sReturn &= ", född " & strEvent
        strEvent = GetAnEvent(rowPerson, "DeathDate", "DeathPlace")
        If Len(strEvent) > 0 Then sReturn &= ", avled " & strEvent

        Return sReturn
    End Function

    ''' <summary>
    ''' Writes ansedlar\IndividualID.html: the number or relation, the person with occupation or
    ''' title and note, the parents (linked when their ansedel is written too), and each family in
    ''' SortOrder with the partner and the children. With bolNotis each child gets its Notis rows
    ''' that start with My.Settings.NotisRad and a colon.
    ''' </summary>
    Private Sub WriteAnsedel(ByVal conn As OleDb.OleDbConnection, ByVal dt As DataTable, ByVal lngProband As Long, ByVal lngPerson As Long, ByVal lngNr As Long, ByVal intMaxGen As Integer, ByVal bolStradonitz As Boolean, ByVal bolCreateAntavlor As Boolean, ByVal bolNotis As Boolean)
        Dim rowPerson As DataRow = GetPerson(conn, lngPerson)
        Dim strName As String = GetAnName(rowPerson)
        Dim strBuffer As String
        Dim cmd As New OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader

        cmd.Connection = conn

        strBuffer = "<!DOCTYPE html>" & vbCrLf
        strBuffer &= "<html lang=""sv"">" & vbCrLf
        strBuffer &= "<head>" & vbCrLf
        strBuffer &= "<title>Ansedel för " & strName & "</title>" & vbCrLf
        strBuffer &= "<meta charset=""utf-8"">" & vbCrLf
        strBuffer &= GetInlineStyle()
        strBuffer &= "</head>" & vbCrLf
        strBuffer &= "<body>" & vbCrLf
        strBuffer &= "<h1>Ansedel för " & strName & "</h1>" & vbCrLf
        strBuffer &= "<p><strong>" & IIf(bolStradonitz, "Nr ", "").ToString & GetAnLabel(lngNr, bolStradonitz) & "</strong></p>" & vbCrLf
        strBuffer &= "<p>" & GetPersonLine(rowPerson) & "</p>" & vbCrLf

        If Not rowPerson Is Nothing Then
            If Not IsDBNull(rowPerson("Occupation")) Then
                strBuffer &= "<p>Yrke: " & rowPerson("Occupation").ToString & "</p>" & vbCrLf
            ElseIf Not IsDBNull(rowPerson("Title")) Then
                strBuffer &= "<p>Titel: " & rowPerson("Title").ToString & "</p>" & vbCrLf
            End If
        End If

        cmd.CommandText = "SELECT Description FROM Notes WHERE IndividualID = ?"
        cmd.Parameters.AddWithValue("@IndividualID", lngPerson)
        rs = cmd.ExecuteReader
        If rs.Read() Then
            If Not IsDBNull(rs(0)) Then strBuffer &= "<p>" & rs(0).ToString.Replace(vbCrLf, "<br>") & "</p>" & vbCrLf
        End If
        rs.Close()

        ' The parents are number 2n and 2n + 1. The recursion fetched one generation past the
        ' table, so parents beyond it are named without a link.
        strBuffer &= "<p>"
        For Each lngParent As Long In {lngNr * 2, lngNr * 2 + 1}
            Dim rows() As DataRow = dt.Select("KekulesRelation = " & lngParent.ToString)

            strBuffer &= IIf(lngParent Mod 2 = 0, "Far: ", "Mor: ").ToString
            If rows.Length = 0 Then
                strBuffer &= "okänd"
            ElseIf CInt(rows(0)("Generation")) <= intMaxGen - 1 Then
                strBuffer &= "<a href=""" & rows(0)("AncestorID").ToString & ".html"">" & GetPersonLine(GetPerson(conn, CLng(rows(0)("AncestorID")))) & "</a>"
            Else
                strBuffer &= GetPersonLine(GetPerson(conn, CLng(rows(0)("AncestorID"))))
            End If
            strBuffer &= "<br>" & vbCrLf
        Next
        strBuffer &= "</p>" & vbCrLf

        ' Families and their children, each in SortOrder.
        Dim dtFamilies As New DataTable
        cmd.CommandText = "SELECT FamilyID FROM Families WHERE IndividualID = ? ORDER BY SortOrder"
        Dim da As New OleDb.OleDbDataAdapter(cmd)
        da.Fill(dtFamilies)
        da.Dispose()

        For Each rowFamily As DataRow In dtFamilies.Rows
            strBuffer &= "<p>Familj med "
            cmd.Parameters.Clear()
            cmd.CommandText = "SELECT IndividualID FROM Families WHERE FamilyID = ? AND IndividualID <> ?"
            cmd.Parameters.AddWithValue("@FamilyID", rowFamily("FamilyID"))
            cmd.Parameters.AddWithValue("@IndividualID", lngPerson)
            rs = cmd.ExecuteReader
            If rs.Read() Then
                strBuffer &= GetPersonLine(GetPerson(conn, CLng(rs(0))))
            Else
                strBuffer &= "okänd partner"
            End If
            rs.Close()
            strBuffer &= "<br>" & vbCrLf

            Dim dtChildren As New DataTable
            cmd.Parameters.Clear()
            cmd.CommandText = "SELECT IndividualID FROM Children WHERE FamilyID = ? ORDER BY SortOrder"
            cmd.Parameters.AddWithValue("@FamilyID", rowFamily("FamilyID"))
            da = New OleDb.OleDbDataAdapter(cmd)
            da.Fill(dtChildren)
            da.Dispose()

            If dtChildren.Rows.Count > 0 Then strBuffer &= "Barn:<br>" & vbCrLf
            For Each rowChild As DataRow In dtChildren.Rows
                strBuffer &= "&nbsp;&nbsp;&nbsp;&nbsp;" & GetPersonLine(GetPerson(conn, CLng(rowChild("IndividualID"))))

                If bolNotis Then
                    cmd.Parameters.Clear()
                    cmd.CommandText = "SELECT Notis FROM Notis WHERE IndividualID = ? AND Notis LIKE ? ORDER BY SortOrder"
                    cmd.Parameters.AddWithValue("@IndividualID", rowChild("IndividualID"))
                    cmd.Parameters.AddWithValue("@Notis", My.Settings.NotisRad & ":%")
                    rs = cmd.ExecuteReader
                    Do While rs.Read()
                        If Not IsDBNull(rs(0)) Then strBuffer &= ", " & rs(0).ToString
                    Loop
                    rs.Close()
                End If
                strBuffer &= "<br>" & vbCrLf
            Next
            dtChildren.Dispose()
            strBuffer &= "</p>" & vbCrLf
        Next
        dtFamilies.Dispose()
        cmd.Dispose()

        strBuffer &= "<p><a href=""../antabell/" & lngProband.ToString & ".html"">Antabell</a>"
        If bolCreateAntavlor Then strBuffer &= " | <a href=""../antavla/" & lngPerson.ToString & ".html"">Antavla</a>"
        strBuffer &= "</p>" & vbCrLf
        strBuffer &= "</body>" & vbCrLf
        strBuffer &= "</html>" & vbCrLf

        WriteHTML(Application.StartupPath & "\ansedlar\" & lngPerson.ToString & ".html", strBuffer)
    End Sub

    ''' <summary>
    ''' Creates the folder when missing and replaces any earlier file, as the stamtavla does.
    ''' </summary>
    Private Sub WriteHTML(ByVal strFile As String, ByVal strBuffer As String)
        Dim strFolder As String = Left(strFile, InStrRev(strFile, "\") - 1)
        Dim writer As IO.StreamWriter

        If Not IO.Directory.Exists(strFolder) Then IO.Directory.CreateDirectory(strFolder)
        If IO.File.Exists(strFile) Then IO.File.Delete(strFile)

        writer = New IO.StreamWriter(strFile, False)
        writer.WriteLine(strBuffer)
        writer.Close()
        writer.Dispose()
    End Sub

End Module
