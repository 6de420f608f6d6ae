' Builds an HTML descendant tree as nested ul and li lists, descending through the Children of
' every family each person belongs to. CreateStamtavlaInit opens the connection and calls
' CreateStamtavla, which calls itself once per child. All calls append to the module field
' strBuffer and share the depth counter intGeneration, so only one tree can be built at a time.
' The outermost call writes the page header and footer, then either saves the page under the
' stamtavla folder or returns it. Nested calls only add list items and return an empty string.
Option Explicit On
Option Infer Off

Imports System.Data.OleDb
Imports System.IO

Module modStamtavla
    Public bCancel As Boolean
    Public intMaxGen As Integer = 0
    Public bolSaveToFile As Boolean

    ''' <summary>
    ''' Holds the whole page while it is built; the outermost call assigns it afresh, so text from
    ''' an earlier run does not carry over.
    ''' </summary>
    Private strBuffer As String = ""
    ''' <summary>
    ''' Depth of the running call, 1 for the proband; each call increments it on entry and
    ''' decrements it before returning, so it ends at its starting value.
    ''' </summary>
    Private intGeneration As Integer = 0

    ''' <summary>
    ''' Inside this function the intMaxGen and bolSaveToFile parameters hide the module fields of
    ''' the same names. A False bolRecursiveCall marks the outermost call, which writes the header,
    ''' the proband's list item and the closing tags.
    ''' </summary>
    Private Function CreateStamtavla(ByVal conn As OleDbConnection,
                                     ByVal lngProband As Long,
                                     bolRecursiveCall As Boolean,
                                     intMaxGen As Integer,
                                     bolCreatelinks As Boolean,
                                     bolSaveToFile As Boolean) As String
        Dim sReturn As String

        If Not bolRecursiveCall Then

            Dim strProband As String

            strProband = GetName(conn, lngProband)
            strBuffer = "<!DOCTYPE html>" & vbCrLf
            strBuffer = strBuffer & "<html lang=" & Chr(34) & "sv" & Chr(34) & ">" & vbCrLf
            strBuffer = strBuffer & "<head>" & vbCrLf

            strBuffer = strBuffer & "<title>Stamtavla för " & strProband & "</title>" & vbCrLf
            strBuffer = strBuffer & "<meta charset=" & Chr(34) & "utf-8" & Chr(34) & ">" & vbCrLf

            strBuffer = strBuffer & GetInlineStyle()

            strBuffer = strBuffer & "</head>" & vbCrLf

            strBuffer = strBuffer & "<body>" & vbCrLf

            strBuffer = strBuffer & "<h1>Stamtavla för " & strProband & "</h1>" & vbCrLf

            strBuffer = strBuffer & "<div class=" & Chr(34) & "tree" & Chr(34) & ">" & vbCrLf
            strBuffer = strBuffer & "<ul>" & vbCrLf
            strBuffer = strBuffer & "<li>" & vbCrLf

            ' With bolCreatelinks each name links to #, which points at the page itself.
            If bolCreatelinks Then
                strBuffer = strBuffer & "<a href=" & Chr(34) & "#" & Chr(34) & ">" & strProband & "</a>" & vbCrLf
            Else
                strBuffer = strBuffer & strProband & vbCrLf
            End If

        End If

        intGeneration = intGeneration + 1

        ' Example: with intMaxGen 3, the proband's call at depth 1 lists children and the
        ' children's calls at 2 list grandchildren. The grandchildren's calls at 3 stop, so two
        ' generations are shown; 0 or 1 shows the proband alone.
        If intGeneration < intMaxGen Then
            Try
                If conn.State = ConnectionState.Open Then

                    Dim cmd As OleDbCommand

                    cmd = New OleDbCommand
                    cmd.Connection = conn

                    ' Selects the children of every family the person belongs to, so children of
                    ' several families share one list ordered by birth date, then SortOrder.
                    cmd.CommandText = "SELECT * FROM Individuals p, Children b WHERE p.IndividualID = b.IndividualID AND b.FamilyID " &
                        "IN (SELECT FamilyID FROM Families WHERE IndividualID = " & lngProband.ToString & ") " &
                        "ORDER BY p.BirthDate, b.SortOrder"
                    ' Errors are caught without a message. The page keeps whatever was appended
                    ' before the error, and a failing nested call lets its caller go on with the
                    ' next sibling.
                    Try
                        Dim datareader As OleDbDataReader = cmd.ExecuteReader

                        If Not datareader.IsClosed Then
                            ' A person without children gets no nested ul, so leaves of the tree
                            ' are plain li entries.
                            If datareader.HasRows Then

                                strBuffer = strBuffer & "<ul>" & vbCrLf
                                Do While datareader.Read()

                                    strBuffer = strBuffer & "<li>" & vbCrLf

                                    Dim strFirstname As String = ""
                                    Dim strLastname As String = ""

                                    If Not IsDBNull(datareader.Item("FirstName")) Then
                                        strFirstname = FormatFirstname(CStr(datareader.Item("FirstName")))
                                    End If

                                    ' A space separates the names only when the formatted first
                                    ' name is not empty.
                                    If strFirstname.Length > 0 Then
                                        If Not IsDBNull(datareader.Item("LastName")) Then
                                            strLastname = " " & datareader.Item("LastName")
                                        End If
                                    Else

                                        If Not IsDBNull(datareader.Item("LastName")) Then
                                            strLastname = CStr(datareader.Item("LastName"))
                                        End If
                                    End If

                                    If bolCreatelinks Then
                                        strBuffer = strBuffer & "<a href=" & Chr(34) & "#" & Chr(34) & ">" & strFirstname & strLastname & "</a>" & vbCrLf
                                    Else
                                        strBuffer = strBuffer & strFirstname & strLastname & vbCrLf
                                    End If

                                    ' This call appends the child's descendants inside the child's
                                    ' li before it is closed; its empty return value is ignored.
                                    CreateStamtavla(conn, CLng(datareader.Item("p.IndividualID")), True, intMaxGen, bolCreatelinks, bolSaveToFile)
                                    strBuffer = strBuffer & "</li>" & vbCrLf

                                Loop
                                strBuffer = strBuffer & "</ul>" & vbCrLf

                            End If
                            datareader.Close()
                        End If

                    Catch ex As Exception
                    End Try
                    cmd.Dispose()

                End If

            Catch ex As Exception
            End Try

        End If

        intGeneration = intGeneration - 1
        If Not bolRecursiveCall Then
            strBuffer = strBuffer & "</li>" & vbCrLf
            strBuffer = strBuffer & "</ul>" & vbCrLf
            strBuffer = strBuffer & "</div>" & vbCrLf

            strBuffer = strBuffer & "</body>" & vbCrLf
            strBuffer = strBuffer & "</html>" & vbCrLf

            ' The file is named after the proband's ID, and an existing one is deleted first; the
            ' path is returned instead of the HTML.
            If bolSaveToFile Then

                Dim writer As System.IO.StreamWriter
                Dim strFile As String

                strFile = Application.StartupPath & "\stamtavla\" & lngProband.ToString & ".html"
                If Not Directory.Exists(Application.StartupPath & "\stamtavla") Then Directory.CreateDirectory(Application.StartupPath & "\stamtavla")
                If File.Exists(strFile) Then File.Delete(strFile)

                writer = New System.IO.StreamWriter(strFile, False)
                writer.WriteLine(strBuffer)
                writer.Close()
                writer.Dispose()

                sReturn = strFile
            Else
                sReturn = strBuffer
            End If
        Else
            sReturn = ""
        End If

        Return sReturn
    End Function

    ''' <summary>
    ''' Opens one connection for the whole run and returns CreateStamtavla's result. An empty
    ''' connection string, a failed open or any other exception gives an empty string with no
    ''' message. bolRecursiveCall is passed through unchanged, and only False yields a complete
    ''' page.
    ''' </summary>
    Public Function CreateStamtavlaInit(ByVal strConn As String,
                                    ByVal lngProband As Long,
                                    bolRecursiveCall As Boolean,
                                    intMaxGen As Integer,
                                    bolCreatelinks As Boolean,
                                    bolSaveToFile As Boolean) As String
        Dim sReturn As String = ""
        Dim conn As OleDbConnection

        If Len(strConn) > 0 Then
            conn = New OleDbConnection()
            conn.ConnectionString = strConn

            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    sReturn = CreateStamtavla(conn, lngProband, bolRecursiveCall, intMaxGen, bolCreatelinks, bolSaveToFile)
                    conn.Close()
                End If

            Catch ex As Exception
            End Try
            conn.Dispose()

        End If

        Return sReturn

    End Function

    ''' <summary>
    ''' Returns the word just before the asterisk, or the whole name when there is none, as in
    ''' modStamtabell.
    ''' </summary>
    Private Function FormatFirstname(ByVal sName As String) As String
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
    ''' Returns first and last name joined by a space, either one alone, or an empty string for an
    ''' unknown ID or a closed connection.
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
                        strFirstname = FormatFirstname(CStr(datareader.Item("FirstName")))
                    End If

                    If strFirstname.Length > 0 Then
                        If Not IsDBNull(datareader.Item("LastName")) Then
                            strLastname = " " & datareader.Item("LastName")
                        End If
                    Else

                        If Not IsDBNull(datareader.Item("LastName")) Then
                            strLastname = CStr(datareader.Item("LastName"))
                        End If
                    End If

                    sReturn = strFirstname & strLastname

                End If
                datareader.Close()
            End If
            cmd.Dispose()

        End If

        Return sReturn
    End Function
End Module
