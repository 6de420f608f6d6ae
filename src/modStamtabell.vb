' Builds an HTML page of a person's descendants as numbered tables, reading the Individuals,
' Families, Children and Notes tables over one OleDb connection. CreateStamtabell uses its TABLE
' array as a work queue. Each pass loads one person's families, spouses and child IDs, then writes
' that person's block. It then appends every child who belongs to a family as a new entry, so
' tables are numbered and written in breadth-first order. The private helpers each run one query
' on the connection they are given and keep no state between calls. The finished page is either
' saved under the stamtabell folder beside the application or returned as a string.
Option Explicit On
Option Infer Off

Imports System.Data.OleDb
Imports System.IO

Module modStamtabell
    ''' <summary>
    ''' One family of the person being processed: the family ID, the other member's individual ID (0
    ''' when the family has no other member, as GetSpouse returns) and the children's IDs in
    ''' SortOrder.
    ''' </summary>
    Private Structure FAMILY
        Dim SpouseNr As Long
        Dim FamNr As Integer
        Dim Child() As Long
    End Structure

    ''' <summary>
    ''' One numbered table holds the person it describes and that person's families; its index plus
    ''' one is the table number used in the heading anchor and in links to it. The entry at index 0
    ''' keeps Nr at 0 because the proband's ID is carried in curNr instead.
    ''' </summary>
    Private Structure TABLE
        Dim Nr As Long
        Dim Spouse() As FAMILY
    End Structure

    Public bCancel As Boolean
    Public bCreateFile As Boolean
    Public bolIncludeText As Boolean

    ''' <summary>
    ''' Returns the saved file path when bolSaveToFile is True and the HTML text otherwise. After
    ''' any exception it shows a message box and returns an empty string. Inside this function the
    ''' bolIncludeText parameter hides the public field of the same name.
    ''' </summary>
    Public Function CreateStamtabell(ByVal strConn As String, ByVal lngPersonnr As Long, ByVal bolSaveToFile As Boolean, ByVal bolIncludeText As Boolean, Optional ByVal intMaxGenerations As Integer = 0) As String
        Dim conn As OleDbConnection

        Dim sReturn As String = ""

        conn = New OleDbConnection()
        conn.ConnectionString = strConn

        Try
            conn.Open()
            If conn.State = ConnectionState.Open Then
                Dim strBuffer As String
                Dim strPersonalFile As String
                Dim tables() As TABLE
                Dim curNr As Long
                Dim strProband As String

                ' The page is named after the proband's ID, so ID 42 gives stamtabell\42.html
                ' under the startup folder.
                strPersonalFile = Application.StartupPath & "\stamtabell\" & lngPersonnr.ToString & ".html"
                If bolSaveToFile Then
                    If Not Directory.Exists(Application.StartupPath & "\stamtabell") Then Directory.CreateDirectory(Application.StartupPath & "\stamtabell")
                    If File.Exists(strPersonalFile) Then File.Delete(strPersonalFile)
                End If

                tables = Nothing
                strProband = ""
                strProband = GetName(conn, lngPersonnr)

                strBuffer = "<!DOCTYPE html>"
                strBuffer = strBuffer & "<html>"
                strBuffer = strBuffer & "<head>"
                strBuffer = strBuffer & "<title>Ättlingar till " & strProband & "</title>"
                strBuffer = strBuffer & "<meta http-equiv=" & Chr(34) & "Content-Type" & Chr(34) & " content=" & Chr(34) & "text/html; charset=utf-8" & Chr(34) & ">"

                strBuffer = strBuffer & GetInlineStyle()

                strBuffer = strBuffer & "</head>"
                strBuffer = strBuffer & "<body>"

                Dim cmd As OleDbCommand

                cmd = New OleDbCommand()
                cmd.Connection = conn

                ' Only when this lookup finds the proband is tables sized to one entry and the
                ' heading written.
                cmd.CommandText = "SELECT * FROM Individuals WHERE IndividualID = " & lngPersonnr.ToString
                Dim datareader As OleDbDataReader = cmd.ExecuteReader

                If Not datareader.IsClosed Then
                    If datareader.HasRows Then

                        datareader.Read()

                        ' curNr names the person whose table is being built; it starts as the
                        ' proband and is later taken from tables(iTable).Nr.
                        curNr = CLng(datareader("IndividualID"))

                        ReDim tables(0)
                        strBuffer = strBuffer & "<h1>Ättlingar till " & strProband & "</h1>"
                    End If
                    datareader.Close()
                End If

                Dim iTable As Integer
                Dim sData As String
                Dim iMaxTable As Integer

                iTable = 0
                sData = ""
                ' Each pass handles the entry at iTable. iMaxTable starts at the default 0 and is
                ' the index of the last queued entry. The loop therefore ends after the pass for
                ' the last queued person, provided that pass queued nobody new.
                Do
                    ' Families holds one row per member per family, so this yields one row for
                    ' each family curNr belongs to.
                    cmd.CommandText = "SELECT * FROM Families WHERE IndividualID = " & curNr.ToString & " ORDER BY SortOrder"
                    datareader = cmd.ExecuteReader
                    If Not datareader.IsClosed Then
                        If datareader.HasRows Then

                            Dim f As Integer
                            Dim c As Integer

                            f = 0
                            Do While datareader.Read()

                                ' Spouse grows by one slot per family row; f counts families read
                                ' so far, so after the increment below the current family sits at
                                ' f - 1.
                                ReDim Preserve tables(iTable).Spouse(f)

                                tables(iTable).Spouse(f).FamNr = CInt(datareader("FamilyID"))
                                tables(iTable).Spouse(f).SpouseNr = GetSpouse(conn, CInt(datareader("FamilyID")), curNr)

                                f = f + 1

                                Dim cmd2 As OleDbCommand = New OleDbCommand
                                cmd2.Connection = conn

                                ' A second command is used because the outer reader is still open
                                ' over the Families rows.
                                cmd2.CommandText = "SELECT * FROM Children WHERE FamilyID = " & datareader("FamilyID") & " ORDER BY SortOrder"
                                Dim datareader2 As OleDbDataReader = cmd2.ExecuteReader

                                If Not datareader2.IsClosed Then
                                    If datareader2.HasRows Then

                                        c = 0

                                        Do While datareader2.Read()
                                            ' Child grows one slot per Children row in SortOrder;
                                            ' a family with no children leaves Child as Nothing.
                                            ReDim Preserve tables(iTable).Spouse(f - 1).Child(c)
                                            tables(iTable).Spouse(f - 1).Child(c) = CLng(datareader2("IndividualID"))

                                            c = c + 1

                                        Loop

                                    End If
                                    datareader2.Close()
                                End If
                                cmd2.Dispose()

                            Loop
                        End If
                        datareader.Close()
                    End If

                    strBuffer = strBuffer & "<p>"

                    ' IsMarried is true for any Families row, so a person alone in a family still
                    ' gets a heading. The anchor id is t plus the table number, for example t3 for
                    ' index 2, and it is the target of the links written for married children.
                    If IsMarried(conn, curNr) Then
                        strBuffer = strBuffer & "<a id=" & Chr(34) & "t" & (iTable + 1).ToString & Chr(34) & "></a><strong>TABELL " & (iTable + 1).ToString & "</strong><br>"

                        sData = GetPersonData(conn, curNr)
                        sData = sData & "<br>" & vbCrLf

                        Dim iSp As Integer

                        ' Only families with a second member are written: first the spouse line,
                        ' then the children of the family the two share.
                        For iSp = LBound(tables(iTable).Spouse) To UBound(tables(iTable).Spouse)
                            If tables(iTable).Spouse(iSp).SpouseNr > 0 Then
                                sData = sData & GetPersonData(conn, tables(iTable).Spouse(iSp).SpouseNr)
                                sData = sData & "<br>" & vbCrLf

                                ' ChildrenExists checks the shared family in the database and
                                ' guards the For Each below, which needs Child to be filled.
                                If ChildrenExists(conn, curNr, tables(iTable).Spouse(iSp).SpouseNr) Then
                                    sData = sData & "Barn:" & "<br>" & vbCrLf

                                    Dim iChild As Long

                                    ' Each child who belongs to any family is queued at the next
                                    ' free index. Example: with the proband at index 0 and married
                                    ' children A and B, A goes to 1 and B to 2. They are linked as
                                    ' tabell 2 and tabell 3, and A's married children then get
                                    ' index 3 onward.
                                    For Each iChild In tables(iTable).Spouse(iSp).Child
                                        Dim bM As Boolean
                                        bM = IsMarried(conn, iChild)
                                        If bM Then
                                            iMaxTable = iMaxTable + 1
                                            ReDim Preserve tables(iMaxTable)

                                            tables(iMaxTable).Nr = iChild
                                        End If

                                        sData = sData & "&nbsp;&nbsp;&nbsp;&nbsp;" & GetPersonData(conn, iChild, True)

                                        If bM Then
                                            sData = sData & ", <a href=" & Chr(34) & "#t" & (iMaxTable + 1) & Chr(34) & ">tabell " & (iMaxTable + 1) & "</a>" & "<br>" & vbCrLf
                                        Else
                                            sData = sData & "<br>" & vbCrLf
                                        End If

                                    Next iChild

                                End If

                            End If

                        Next iSp

                    End If

                    strBuffer = strBuffer & sData
                    strBuffer = strBuffer & "</p>"

                    ' The note keeps its line breaks by turning CRLF pairs into br tags; an empty
                    ' or missing note adds nothing.
                    If bolIncludeText Then
                        Dim strText As String
                        strText = GetDescription(conn, curNr)
                        If Len(strText) > 0 Then
                            strBuffer = strBuffer & "<p>" & strText.Replace(vbCrLf, "<br>") & "</p>"
                        End If
                    End If

                    If iTable >= iMaxTable Then
                        Exit Do
                    Else
                        iTable = iTable + 1
                        curNr = tables(iTable).Nr
                    End If
                Loop

                strBuffer = strBuffer & "</body>"
                strBuffer = strBuffer & "</html>"

                cmd.Dispose()
                conn.Close()

                ' When saving, the path is returned instead of the HTML; StreamWriter writes UTF-8
                ' by default, matching the charset declared in the head.
                If bolSaveToFile Then
                    sReturn = strPersonalFile
                    Dim writer As System.IO.StreamWriter

                    writer = New System.IO.StreamWriter(strPersonalFile, False)
                    writer.WriteLine(strBuffer)
                    writer.Close()

                Else
                    sReturn = strBuffer
                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CreateStamtabell")
            sReturn = ""
        End Try
        ' Because this line follows the Try block, the connection is disposed on both the success
        ' and the exception path.
        conn.Dispose()

        Return sReturn

    End Function

    ''' <summary>
    ''' Returns the given name marked with an asterisk by scanning back from the asterisk to the
    ''' preceding space; without an asterisk the name comes back unchanged. Example: in Ann Eva* Lis
    ''' the asterisk is at 8 and the space at 4, so Mid from 5 for 3 characters gives Eva. With the
    ''' asterisk first, the length is 0 and the result is empty.
    ''' </summary>
    Friend Function FormatFirstname(ByVal sName As String) As String
        Dim intPos As Integer
        Dim i As Integer

        intPos = InStr(1, sName, "*")
        If intPos > 0 Then
            Dim intFirst As Integer

            intFirst = 1
            For i = intPos To 1 Step -1
                If Mid(sName, i, 1) = " " Then
                    intFirst = i + 1
                    Exit For
                End If
            Next i

            FormatFirstname = Mid(sName, intFirst, intPos - intFirst)
        Else
            FormatFirstname = sName
        End If
    End Function

    ''' <summary>
    ''' Finds the FamilyID the two persons share by joining their Families rows, then reports
    ''' whether that family has any Children row. On a query error it shows a message box and
    ''' returns False.
    ''' </summary>
    Private Function ChildrenExists(ByRef conn As OleDbConnection, ByVal lngPersonnr As Long, ByVal lngSpouse As Long) As Boolean
        Dim bReturn As Boolean

        bReturn = False

        Dim cmd As OleDbCommand

        cmd = New OleDbCommand()
        cmd.Connection = conn
        cmd.CommandText = "SELECT * FROM Children WHERE FamilyID = (SELECT a.FamilyID FROM " &
            "(SELECT * FROM Families WHERE IndividualID = " & lngPersonnr.ToString & ") a, " &
            "(SELECT * FROM Families WHERE IndividualID = " & lngSpouse.ToString & ") b " &
            "WHERE a.FamilyID = b.FamilyID)"
        Try
            Dim datareader As OleDbDataReader = cmd.ExecuteReader

            If Not datareader.IsClosed Then
                bReturn = datareader.HasRows
                datareader.Close()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ChildrenExists")
        End Try
        cmd.Dispose()

        Return bReturn
    End Function

    ''' <summary>
    ''' Gives the first Notes row's Description for the person. It returns an empty string when the
    ''' connection is not open, no note exists or the value is null.
    ''' </summary>
    Private Function GetDescription(ByVal conn As OleDbConnection, ByVal lngPersonnr As Long) As String
        Dim sReturn As String

        sReturn = ""

        If conn.State = ConnectionState.Open Then
            Dim cmd As OleDbCommand

            cmd = New OleDbCommand
            cmd.Connection = conn
            cmd.CommandText = "SELECT Description FROM Notes WHERE IndividualID = " & lngPersonnr

            Dim datareader As OleDbDataReader = cmd.ExecuteReader

            If Not datareader.IsClosed Then
                If datareader.HasRows Then

                    datareader.Read()

                    If Not IsDBNull(datareader(0)) Then
                        sReturn = datareader.Item(0).ToString
                    End If

                End If
                datareader.Close()
            End If

        End If

        Return sReturn
    End Function

    ''' <summary>
    ''' Joins the formatted first name and the last name with a space. When the first name is empty,
    ''' the last name is used alone with no leading space. An unknown ID or a closed connection
    ''' gives an empty string.
    ''' </summary>
    Private Function GetName(ByVal conn As OleDbConnection, ByVal lngPersonnr As Long) As String
        Dim sReturn As String

        sReturn = ""

        If conn.State = ConnectionState.Open Then
            Dim cmd As OleDbCommand
            Dim datareader As OleDbDataReader

            cmd = New OleDbCommand
            cmd.Connection = conn
            cmd.CommandText = "SELECT * FROM Individuals WHERE IndividualID = " & lngPersonnr.ToString

            datareader = cmd.ExecuteReader

            If Not datareader.IsClosed Then
                If datareader.HasRows Then

                    datareader.Read()

                    Dim strFirstname As String = ""
                    Dim strLastname As String = ""

                    If Not IsDBNull(datareader.Item("FirstName")) Then
                        strFirstname = FormatFirstname(datareader.Item("FirstName").ToString)
                    End If

                    If strFirstname.Length > 0 Then
                        If Not IsDBNull(datareader.Item("LastName")) Then
                            strLastname = " " & datareader.Item("LastName").ToString
                        End If
                    Else

                        If Not IsDBNull(datareader.Item("LastName")) Then
                            strLastname = datareader.Item("LastName").ToString
                        End If
                    End If

                    sReturn = strFirstname & strLastname

                End If
                datareader.Close()
            End If

        End If

        Return sReturn
    End Function

    ''' <summary>
    ''' Returns one HTML line for a person: a gender icon, the name, then birth and death clauses,
    ''' each only when data exists. An unknown ID gives an empty string.
    ''' </summary>
    Private Function GetPersonData(ByRef conn As OleDbConnection, ByVal lngPersonnr As Long, Optional ByVal bChild As Boolean = False) As String
        Dim cmd As OleDbCommand

        cmd = New OleDbCommand
        cmd.Connection = conn

        cmd.CommandText = "SELECT * FROM Individuals WHERE IndividualID = " & lngPersonnr.ToString

        Dim datareader As OleDbDataReader = cmd.ExecuteReader

        Dim strReturn As String

        strReturn = ""

        If Not datareader.IsClosed Then
            If datareader.HasRows Then

                datareader.Read()

                ' Gender M or F picks an inline base64 PNG from GetImageString, choosing the adult
                ' or child variant by bChild; any other value writes no icon.
                Select Case datareader.Item("Gender").ToString
                    Case "M"
                        Select Case bChild
                            Case True
                                strReturn = "<img src = " & Chr(34) & "data:image/png;base64," & GetImageString("Boy16") & Chr(34) & " alt=" & Chr(34) & "Pojke" & Chr(34) & "> "
                            Case False
                                strReturn = "<img src = " & Chr(34) & "data:image/png;base64," & GetImageString("Man16") & Chr(34) & " alt=" & Chr(34) & "Man" & Chr(34) & "> "
                        End Select
                    Case "F"
                        Select Case bChild
                            Case True
                                strReturn = "<img src = " & Chr(34) & "data:image/png;base64," & GetImageString("Girl16") & Chr(34) & " alt=" & Chr(34) & "Flicka" & Chr(34) & "> "
                            Case False
                                strReturn = "<img src = " & Chr(34) & "data:image/png;base64," & GetImageString("Woman16") & Chr(34) & " alt=" & Chr(34) & "Kvinna" & Chr(34) & "> "
                        End Select
                End Select

                ' The separating space is added only when both first and last name are present.
                If Not IsDBNull(datareader.Item("FirstName")) Then
                    strReturn = strReturn & FormatFirstname(datareader.Item("FirstName").ToString)

                    If Not IsDBNull(datareader.Item("LastName")) Then
                        strReturn = strReturn & " "
                    End If

                End If

                If Not IsDBNull(datareader.Item("LastName")) Then
                    strReturn = strReturn & datareader.Item("LastName").ToString
                End If
                ' The icon is already in strReturn, so NN appears only when no icon was written
                ' and both names are missing.
                If Len(strReturn) = 0 Then
                    strReturn = "NN"
                End If

                ' The birth clause appears when either date or place exists, and each part only if
                ' present; the death clause below follows the same rule.
                If Not IsDBNull(datareader.Item("BirthDate")) Or
                 Not IsDBNull(datareader.Item("BirthPlace")) Then
                    strReturn = strReturn & ", född"

                    If Not IsDBNull(datareader.Item("BirthDate")) Then
                        strReturn = strReturn & " " & datareader.Item("BirthDate").ToString
                    End If

                    If Not IsDBNull(datareader.Item("BirthPlace")) Then
                        strReturn = strReturn & " i " & datareader.Item("BirthPlace").ToString
                    End If
                End If

                If Not IsDBNull(datareader.Item("DeathDate")) Or ' has DeathDate -or-
                 Not IsDBNull(datareader.Item("DeathPlace")) Then ' has deathplace
                    strReturn = strReturn & ", avled"

                    If Not IsDBNull(datareader.Item("DeathDate")) Then
                        strReturn = strReturn & " " & datareader.Item("DeathDate").ToString
                    End If

                    If Not IsDBNull(datareader.Item("DeathPlace")) Then
                        strReturn = strReturn & " i " & datareader.Item("DeathPlace").ToString
                    End If
                End If

            End If
            datareader.Close()
        End If

        cmd.Dispose()

        Return strReturn
    End Function

    ''' <summary>
    ''' Returns the first other member of the family, or 0 when the person is alone in it; callers
    ''' treat 0 as no spouse.
    ''' </summary>
    Private Function GetSpouse(ByRef conn As OleDbConnection, iFamiljenr As Integer, ByVal lngCurNr As Long) As Long
        Dim lngReturn As Long

        lngReturn = 0

        Dim cmd As OleDbCommand

        cmd = New OleDbCommand
        cmd.Connection = conn

        cmd.CommandText = "SELECT IndividualID FROM Families WHERE FamilyID = " & iFamiljenr.ToString & " AND IndividualID <> " & lngCurNr.ToString

        Dim datareader As OleDbDataReader = cmd.ExecuteReader

        If Not datareader.IsClosed Then
            If datareader.HasRows Then

                datareader.Read()

                lngReturn = CLng(datareader.Item(0))

            End If
            datareader.Close()
        End If

        cmd.Dispose()

        Return lngReturn

    End Function

    ''' <summary>
    ''' True when the person has at least one Families row, whether or not that family has another
    ''' member.
    ''' </summary>
    Private Function IsMarried(ByRef conn As OleDbConnection, ByVal lngPersonnr As Long) As Boolean
        Dim bResult As Boolean

        bResult = False

        Dim cmd As OleDbCommand

        cmd = New OleDbCommand()
        cmd.Connection = conn

        cmd.CommandText = "SELECT * FROM Families WHERE IndividualID = " & lngPersonnr.ToString
        Dim datareader As OleDbDataReader = cmd.ExecuteReader

        If Not datareader.IsClosed Then
            bResult = datareader.HasRows

            datareader.Close()
        End If

        cmd.Dispose()

        Return bResult

    End Function

End Module
