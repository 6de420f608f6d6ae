' Looks up a chosen person in an OLE DB genealogy database and fills this form with that person,
' the parents and the grandparents. GetProband is the entry point: it records the person in the
' navigation history, stores the choice as the startup person, opens one connection and passes it
' to helpers that need an already open connection and never open or close it themselves. GetImage,
' GetSpouse and GetSpouseByFamilyNumber instead open and dispose their own connection from a
' connection string. State shared across calls is the person id fields, the labels and toolbar
' icons, and arrHistory with intCurrentHistoryIndex. Errors go to a message box titled with the
' method name, or are swallowed by the Has and Is checks, and the caller then gets the default
' result.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblFarfar As System.Windows.Forms.Label
    Friend WithEvents lblFarmor As System.Windows.Forms.Label
    Friend WithEvents lblMorfar As System.Windows.Forms.Label
    Friend WithEvents lblMormor As System.Windows.Forms.Label
    Friend WithEvents lblFar As System.Windows.Forms.Label
    Friend WithEvents lblMor As System.Windows.Forms.Label
    Friend WithEvents lblProband As System.Windows.Forms.Label
    ''' <summary>
    ''' Target of GetImage, which swaps in the person's first image and hides the box when no such
    ''' image row exists.
    ''' </summary>
    Friend WithEvents picTemp As System.Windows.Forms.PictureBox
    Friend WithEvents ils16 As System.Windows.Forms.ImageList
    Friend WithEvents cboSiblings As System.Windows.Forms.ComboBox
    Friend WithEvents pnlSiblings As System.Windows.Forms.Panel

    ''' <summary>
    ''' Ids of the four grandparents shown. GetProband sets them to 0 before each lookup and then
    ''' passes them to GetParentsInfo with the matching labels, so a missing grandparent leaves 0
    ''' rather than the previous person's id.
    ''' </summary>
    Public lngFarfar As Long
    Public lngMorfar As Long
    Public lngFarmor As Long
    Public lngMormor As Long

#Region "Helper Procedures"

    ''' <summary>
    ''' Opens its own connection and does nothing when the connection string is empty. Only the
    ''' image with SortOrder 1 is loaded, from the file path stored in ImageFile.
    ''' </summary>
    Private Sub GetImage(strConn As String, lngPersonnr As Long)
        ' Positionen för det första bilden
        If Len(strConn) = 0 Then Exit Sub
        Dim cn As New Data.OleDb.OleDbConnection
        cn.ConnectionString = strConn
        Try
            cn.Open()
            If cn.State = ConnectionState.Open Then
                Dim cmd As New Data.OleDb.OleDbCommand With {
                    .Connection = cn,
                    .CommandText = "SELECT ImageFile FROM Images WHERE [IndividualID] = " & lngPersonnr.ToString & " AND SortOrder = 1"
                }
                Dim dtr As Data.OleDb.OleDbDataReader = cmd.ExecuteReader
                If Not dtr.IsClosed Then
                    If dtr.HasRows Then
                        dtr.Read()
                        ' A row whose ImageFile is null changes nothing, so the box keeps its
                        ' earlier image and visibility.
                        If Not IsDBNull(dtr("ImageFile")) Then
                            Dim img As Image = Image.FromFile(dtr("ImageFile").ToString)
                            ' The image shown before is released, so its file is not kept open.
                            If picTemp.Image IsNot Nothing Then picTemp.Image.Dispose()
                            picTemp.Image = img
                            picTemp.Visible = True
                        End If
                    Else
                        ' No image row for the person hides the box.
                        picTemp.Visible = False
                    End If
                    dtr.Close()
                End If
                cmd.Dispose()
                cn.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, NameOf(GetImage))
        End Try
        ' Runs after the Try, so the connection is released after an error as well.
        cn.Dispose()
    End Sub

    ''' <summary>
    ''' Needs an open connection, which it leaves open. Results come back through the ByRef
    ''' arguments. A null column leaves that argument as the caller set it, so the caller must start
    ''' each one with a default such as "".
    ''' </summary>
    Private Sub GetInfo(ByRef conn As Data.OleDb.OleDbConnection, ByVal lngPersonnr As Long, ByRef strFirstName As String, ByRef strLastName As String, ByRef strBirthDate As String, ByRef strBirthPlace As String, ByRef strDeathDate As String, ByRef strDeathPlace As String, ByRef bolHasText As Boolean)
        Try
            If conn.State = ConnectionState.Open Then
                Dim cmd As New Data.OleDb.OleDbCommand With {
                    .Connection = conn,
                    .CommandText = "SELECT FirstName, LastName, BirthDate, BirthPlace, DeathDate, DeathPlace, l.Description FROM Individuals p LEFT JOIN Notes l ON p.IndividualID = l.IndividualID WHERE p.IndividualID = " & lngPersonnr.ToString
                }
                Dim dtr As Data.OleDb.OleDbDataReader = cmd.ExecuteReader
                If Not dtr.IsClosed Then
                    ' When the person has no row, every output argument keeps its incoming value,
                    ' bolHasText included.
                    If dtr.HasRows Then
                        dtr.Read()
                        If Not IsDBNull(dtr("FirstName")) Then strFirstName = dtr("FirstName").ToString
                        If Not IsDBNull(dtr("LastName")) Then strLastName = dtr("LastName").ToString
                        If Not IsDBNull(dtr("BirthDate")) Then strBirthDate = dtr("BirthDate").ToString
                        If Not IsDBNull(dtr("BirthPlace")) Then strBirthPlace = dtr("BirthPlace").ToString
                        If Not IsDBNull(dtr("DeathDate")) Then strDeathDate = dtr("DeathDate").ToString
                        If Not IsDBNull(dtr("DeathPlace")) Then strDeathPlace = dtr("DeathPlace").ToString
                        ' The LEFT JOIN yields a null Description when the person has no Notes
                        ' row. Both that case and an empty note count as no text. With several
                        ' notes only the first row read decides.
                        If Not IsDBNull(dtr("Description")) Then
                            If Len(dtr("Description")) = 0 Then
                                bolHasText = False
                            Else
                                bolHasText = True
                            End If
                        Else
                            bolHasText = False
                        End If
                    End If
                    dtr.Close()
                End If
                cmd.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, NameOf(GetInfo))
        End Try
    End Sub

    ''' <summary>
    ''' Builds the marriage suffix for a family from its Marriages row and returns "" for no row, a
    ''' closed connection or an error. Dates are lower-cased and places are kept as stored.
    ''' </summary>
    Private Function GetMarriage(ByRef conn As Data.OleDb.OleDbConnection, ByVal intFamiljenr As Integer) As String
        Dim strMarriage As String = ""
        Try
            If conn.State = ConnectionState.Open Then
                Dim cmd As New Data.OleDb.OleDbCommand With {
                    .Connection = conn,
                    .CommandText = "SELECT MarriageDate, MarriagePlace, DivorceDate FROM Marriages WHERE FamilyID = " & intFamiljenr.ToString
                }
                Dim dtr As Data.OleDb.OleDbDataReader = cmd.ExecuteReader
                If Not dtr.IsClosed Then
                    If dtr.HasRows Then
                        dtr.Read()
                        If Not IsDBNull(dtr("MarriageDate")) Then
                            strMarriage = dtr("MarriageDate").ToString.ToLower
                        End If
                        If Not IsDBNull(dtr("MarriagePlace")) Then
                            strMarriage &= " i " & dtr("MarriagePlace").ToString
                        End If
                        ' The divorce date is added only when a marriage date or place exists, so
                        ' a lone divorce date gives "".
                        If Len(strMarriage) > 0 Then
                            strMarriage = " - Vigda " & strMarriage
                            If Not IsDBNull(dtr("DivorceDate")) Then
                                strMarriage &= " - skilda " & dtr("DivorceDate").ToString.ToLower
                            End If
                        End If
                        ' Covers a missing date. Place "Uppsala" alone gives " i Uppsala", then "
                        ' - Vigda  i Uppsala" with two spaces, and this reduces it to " - Vigda i
                        ' Uppsala".
                        strMarriage = strMarriage.Replace("  ", " ")
                    End If
                    dtr.Close()
                End If
                cmd.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, NameOf(GetMarriage))
        End Try
        Return strMarriage
    End Function

    ''' <summary>
    ''' Does nothing but toggle the cursor when the form has no connection string. Passing False for
    ''' bolGetSetHistory leaves arrHistory and the history index untouched.
    ''' </summary>
    Public Sub GetProband(lngPersonnr As Long, Optional bolGetSetHistory As Boolean = True)
        ' Ta huvudingången och visa föräldrar och makor
        Cursor = Cursors.WaitCursor
        If Len(strConn) > 0 Then
            ' The id is stored, added to history, saved to My.Settings and written through
            ' SetStartUp and Settings.xml before any lookup, so this happens even if the database
            ' query later fails.
            lngProband = lngPersonnr ' Minns senaste Proband
            If bolGetSetHistory Then GetSetHistory(lngProband, arrHistory, 0) ' Men kom ihåg alla personer jag har varit vidare
            My.Settings.Proband = lngProband ' Spara värdet för vid uppstart
            SetStartUp(strConn, lngProband)
            WriteXML(My.Application.Info.DirectoryPath & "\Settings.xml")
            Dim Förnamn As String = ""
            Dim Efternamn As String = ""
            Dim BirthDate As String = ""
            Dim BirthPlace As String = ""
            Dim DeathDate As String = ""
            Dim DeathPlace As String = ""
            ' Every label and id is cleared first, so a person without a parent or grandparent
            ' never shows the previous person's relatives.
            lblProband.Text = ""
            lblFar.Text = "" : lngFar = 0
            lblMor.Text = "" : lngMor = 0
            lblFarfar.Text = "" : lngFarfar = 0
            lblFarmor.Text = "" : lngFarmor = 0
            lblMorfar.Text = "" : lngMorfar = 0
            lblMormor.Text = "" : lngMormor = 0
            Dim bolHasText As Boolean
            ' This single connection is shared by every lookup below and closed here once they
            ' finish.
            Dim cnTemp As New Data.OleDb.OleDbConnection
            cnTemp.ConnectionString = strConn
            Try
                cnTemp.Open()
                ' The order matters: the grandparent calls read lngFar and lngMor, which the first
                ' call has just filled.
                If cnTemp.State = ConnectionState.Open Then
                    ' Gå från barnet till att hitta föräldrarna
                    GetParentsInfo(cnTemp, lngPersonnr, lblFar, lblMor, lngFar, lngMor)
                    ' Gå från far till att hitta föräldrarna
                    GetParentsInfo(cnTemp, lngFar, lblFarfar, lblFarmor, lngFarfar, lngFarmor)
                    ' Gå från mor till att hitta föräldrarna
                    GetParentsInfo(cnTemp, lngMor, lblMorfar, lblMormor, lngMorfar, lngMormor)
                    ' bolHasText starts False and GetInfo sets it only when a row exists, so an
                    ' unknown id shows the plain Notepad icon.
                    GetInfo(cnTemp, lngPersonnr, Förnamn, Efternamn, BirthDate, BirthPlace, DeathDate, DeathPlace, bolHasText)
                    ' Each toolbar button shows its "Light" icon when the person has that kind of
                    ' data, and the plain icon otherwise.
                    If bolHasText Then
                        tsInput.Items("Edit").Image = ils16.Images.Item("NotepadLight")
                    Else
                        tsInput.Items("Edit").Image = ils16.Images.Item("Notepad")
                    End If
                    If HasImage(cnTemp, lngPersonnr) Then
                        tsInput.Items("Image").Image = ils16.Images.Item("ImageLight")
                    Else
                        tsInput.Items("Image").Image = ils16.Images.Item("Image")
                    End If
                    ' AndAlso means IsSoldier runs only when the Soldiers table exists, so
                    ' databases without it just show the plain icon.
                    If TableExistsConn(cnTemp, "Soldiers") AndAlso IsSoldier(cnTemp, lngPersonnr) Then
                        tsInput.Items("Soldier").Image = ils16.Images.Item("SoldierLight")
                    Else
                        tsInput.Items("Soldier").Image = ils16.Images.Item("Soldier")
                    End If
                    ' LTrim drops the leading space when the first name is empty. The birth line
                    ' is built from whichever of date and place exist. For example, date "3 Maj
                    ' 1850" with no place gives a second line "* 3 maj 1850".
                    lblProband.Text = LTrim(Förnamn & " " & Efternamn)
                    ' With neither birth date nor place a bare line break is still added, while a
                    ' missing death date and place add nothing.
                    If Len(BirthDate) = 0 And Len(BirthPlace) = 0 Then
                        lblProband.Text &= vbCrLf
                    ElseIf Len(BirthDate) > 0 And Len(BirthPlace) = 0 Then
                        lblProband.Text &= vbCrLf & "* " & BirthDate.ToLower
                    ElseIf Len(BirthDate) = 0 And Len(BirthPlace) > 0 Then
                        lblProband.Text &= vbCrLf & "* " & BirthPlace
                    ElseIf Len(BirthDate) > 0 And Len(BirthPlace) > 0 Then
                        lblProband.Text &= vbCrLf & "* " & BirthDate.ToLower & " " & BirthPlace
                    End If
                    ' Same pattern as the birth line, marked with Chr(134) and using lower-cased
                    ' dates.
                    If Len(DeathDate) > 0 And Len(DeathPlace) = 0 Then
                        lblProband.Text &= vbCrLf & Chr(134) & " " & DeathDate.ToLower
                    ElseIf Len(DeathDate) = 0 And Len(DeathPlace) > 0 Then
                        lblProband.Text &= vbCrLf & Chr(134) & " " & DeathPlace
                    ElseIf Len(DeathDate) > 0 And Len(DeathPlace) > 0 Then
                        lblProband.Text &= vbCrLf & Chr(134) & " " & DeathDate.ToLower & " " & DeathPlace
                    End If
                    ssMain.Items(1).Text = LTrim(Förnamn & " " & Efternamn)
                    ' The sibling panel appears only when siblings exist and the ShowSiblings
                    ' setting is on, and the combo box is filled only in that case.
                    pnlSiblings.Visible = (HasSiblings(cnTemp, lngProband) AndAlso My.Settings.ShowSiblings)
                    If pnlSiblings.Visible Then EnumSiblings(cnTemp, cboSiblings, lngProband)
                    ListFamilies(cnTemp, lngPersonnr, lvwFamily)
                    cnTemp.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, NameOf(GetProband))
            End Try
            ' Dispose and CheckFields come after the Try, so they run even when a lookup failed.
            cnTemp.Dispose()
            CheckFields()
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' intAction -1 steps back and returns that id, 1 steps forward, and 0 records lngProband and
    ''' returns 0. Every action ends by updating the Back and Forward buttons.
    ''' </summary>
    Private Function GetSetHistory(lngProband As Long, ByRef arr As Long(), intAction As Integer) As Long
        Dim lngTemp As Long = 0
        Select Case intAction
            Case -1 ' Historik bakåt
                ' The index is moved before it is read. At the first entry there is nothing
                ' earlier, so the index stays and 0 is returned.
                If intCurrentHistoryIndex > 0 Then
                    intCurrentHistoryIndex -= 1
                    lngTemp = arr(intCurrentHistoryIndex)
                End If
            Case 0 ' Lägg till historik
                ' Adds nothing when the person is already the current entry, so reopening the same
                ' person adds no duplicate.
                If arr Is Nothing Or (intCurrentHistoryIndex > -1 AndAlso lngProband <> arr(intCurrentHistoryIndex)) Then
                    intCurrentHistoryIndex += 1
                    ' Appending after stepping back drops every later entry. With {5, 8, 12} at
                    ' index 0, opening 20 sets the index to 1, ReDim keeps {5, 8}, and the result
                    ' is {5, 20}.
                    ReDim Preserve arr(intCurrentHistoryIndex)
                    arr(intCurrentHistoryIndex) = lngProband
                End If
            Case 1 ' Historik framlänges
                ' The index is not range-checked here, so step forward only while Forward is enabled.
                intCurrentHistoryIndex += 1
                lngTemp = arr(intCurrentHistoryIndex)
        End Select
        ' With a zero-based array, Back is enabled from index 1 and Forward is enabled while
        ' entries exist past the index.
        tsInput.Items("Back").Enabled = (intCurrentHistoryIndex > LBound(arr))
        tsInput.Items("Forward").Enabled = (intCurrentHistoryIndex < UBound(arr))
        Return lngTemp
    End Function

    ''' <summary>
    ''' Opens its own connection and returns the first other member of any family the person belongs
    ''' to, or 0 when none is found. The query has no ORDER BY, so when there are several families
    ''' the database decides which spouse comes first.
    ''' </summary>
    Private Function GetSpouse(strConn As String, lngProband As Long) As Long
        Dim lngSpouse As Long = 0
        If Not String.IsNullOrEmpty(strConn) Then
            Dim cn As New Data.OleDb.OleDbConnection
            cn.ConnectionString = strConn
            Try
                cn.Open()
                If cn.State = ConnectionState.Open Then
                    Dim cmd As New Data.OleDb.OleDbCommand With {
                        .Connection = cn,
                        .CommandText = "SELECT IndividualID FROM Families WHERE FamilyID IN (SELECT FamilyID FROM Families WHERE IndividualID = " & lngProband.ToString & ") AND IndividualID <> " & lngProband.ToString
                    }
                    Dim dtr As Data.OleDb.OleDbDataReader = cmd.ExecuteReader()
                    If Not dtr.IsClosed Then
                        If dtr.HasRows Then
                            dtr.Read()
                            ' Only the first row is read, so any later spouses are ignored.
                            lngSpouse = CLng(dtr(0))
                        End If
                        dtr.Close()
                    End If
                    cmd.Dispose()
                    cn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, NameOf(GetSpouse))
            End Try
            cn.Dispose()
        End If
        Return lngSpouse
    End Function

    ''' <summary>
    ''' Like GetSpouse but limited to one family. Returns the first other member of that family, or
    ''' 0.
    ''' </summary>
    Private Function GetSpouseByFamilyNumber(strConn As String, lngProband As Long, intFamilyID As Integer) As Long
        Dim lngSpouse As Long = 0
        If Not String.IsNullOrEmpty(strConn) Then
            Dim cn As New Data.OleDb.OleDbConnection
            cn.ConnectionString = strConn
            Try
                cn.Open()
                If cn.State = ConnectionState.Open Then
                    Dim cmd As New Data.OleDb.OleDbCommand With {
                        .Connection = cn,
                        .CommandText = "SELECT IndividualID FROM Families WHERE FamilyID = " & intFamilyID.ToString & " AND IndividualID <> " & lngProband.ToString
                    }
                    Dim dtr As Data.OleDb.OleDbDataReader = cmd.ExecuteReader()
                    If Not dtr.IsClosed Then
                        If dtr.HasRows Then
                            dtr.Read()
                            lngSpouse = CLng(dtr(0))
                        End If
                        dtr.Close()
                    End If
                    cmd.Dispose()
                    cn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, NameOf(GetSpouseByFamilyNumber))
            End Try
            cn.Dispose()
        End If
        Return lngSpouse
    End Function

    ''' <summary>
    ''' Needs an open connection and returns the other member of the family as a PERSON. Null
    ''' columns leave that field at the new PERSON's default.
    ''' </summary>
    Private Function GetSpouseData(conn As Data.OleDb.OleDbConnection, lngPersonnr As Long, intFamiljenr As Integer) As PERSON
        Dim Temp As New PERSON
        Try
            If conn.State = ConnectionState.Open Then
                Dim cmd As New Data.OleDb.OleDbCommand With {
                    .Connection = conn,
                    .CommandText = "SELECT * FROM Individuals p, Families f WHERE p.IndividualID = f.IndividualID AND f.FamilyID = " & intFamiljenr & " AND f.IndividualID <> " & lngPersonnr
                }
                Dim dtr As Data.OleDb.OleDbDataReader = cmd.ExecuteReader
                If Not dtr.IsClosed Then
                    If dtr.HasRows Then
                        dtr.Read()
                        ' Both joined tables carry IndividualID, so the id is read by its
                        ' table-qualified column name.
                        Temp.Personnr = dtr("p.IndividualID").ToString
                        If Not IsDBNull(dtr("FirstName")) Then Temp.Förnamn = dtr("FirstName").ToString
                        If Not IsDBNull(dtr("LastName")) Then Temp.Efternamn = dtr("LastName").ToString
                        If Not IsDBNull(dtr("Gender")) Then Temp.Gender = dtr("Gender").ToString
                        If Not IsDBNull(dtr("BirthDate")) Then Temp.BirthDate = dtr("BirthDate").ToString
                        If Not IsDBNull(dtr("BirthPlace")) Then Temp.BirthPlace = dtr("BirthPlace").ToString
                        If Not IsDBNull(dtr("DeathDate")) Then Temp.DeathDate = dtr("DeathDate").ToString
                        If Not IsDBNull(dtr("DeathPlace")) Then Temp.DeathPlace = dtr("DeathPlace").ToString
                    Else
                        ' No other member gives a PERSON whose first name is the UnknownParent
                        ' setting and whose other fields keep their defaults.
                        Temp.Förnamn = My.Settings.UnknownParent
                    End If
                    dtr.Close()
                End If
                cmd.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, NameOf(GetSpouseData))
        End Try
        Return Temp
    End Function

    ''' <summary>
    ''' Checks for any image row of the person, whatever its SortOrder, unlike GetImage, which reads
    ''' only SortOrder 1. Errors are swallowed and give False.
    ''' </summary>
    Private Function HasImage(ByRef conn As Data.OleDb.OleDbConnection, lngProband As Long) As Boolean
        Dim bolHasImage As Boolean = False
        Try
            If conn.State = ConnectionState.Open Then
                Dim cmd As New Data.OleDb.OleDbCommand With {
                    .Connection = conn,
                    .CommandText = "SELECT IndividualID FROM Images WHERE IndividualID = " & lngProband.ToString
                }
                Dim dtr As Data.OleDb.OleDbDataReader = cmd.ExecuteReader
                If Not dtr.IsClosed Then
                    bolHasImage = dtr.HasRows
                    dtr.Close()
                End If
                cmd.Dispose()
            End If
        Catch ex As Exception
        End Try
        Return bolHasImage
    End Function

    ''' <summary>
    ''' The innermost subquery finds the family the person is a child of. Its members, the parents,
    ''' lead to every family either parent belongs to, and the children of those families other than
    ''' the person count. Half-siblings through either parent therefore count.
    ''' </summary>
    Private Function HasSiblings(ByRef conn As Data.OleDb.OleDbConnection, lngProband As Long) As Boolean
        Dim bolHasSiblings As Boolean = False
        Try
            If conn.State = ConnectionState.Open Then
                Dim cmd As New Data.OleDb.OleDbCommand With {
                    .Connection = conn,
                    .CommandText = "SELECT * FROM Children WHERE FamilyID IN " &
                                        "(SELECT FamilyID FROM Families WHERE IndividualID IN (SELECT IndividualID FROM Families WHERE FamilyID = " & _
                                        "(SELECT FamilyID FROM [Children] WHERE IndividualID = " & lngProband.ToString & "))) AND IndividualID <> " & _
                                    lngProband.ToString
                }
                Dim dtr As Data.OleDb.OleDbDataReader = cmd.ExecuteReader
                If Not dtr.IsClosed Then
                    ' Only whether a row exists matters here. Errors are swallowed and give False.
                    bolHasSiblings = dtr.HasRows
                    dtr.Close()
                End If
                cmd.Dispose()
            End If
        Catch ex As Exception
        End Try
        Return bolHasSiblings
    End Function

    Private Function IsSoldier(ByRef conn As Data.OleDb.OleDbConnection, lngProband As Long) As Boolean
        Dim bolIsSoldier As Boolean = False
        Try
            If conn.State = ConnectionState.Open Then
                ' Callers should first make sure the Soldiers table exists, as GetProband does. A
                ' query error here just gives False.
                Dim cmd As New Data.OleDb.OleDbCommand("SELECT IndividualID FROM [Soldiers] WHERE IndividualID = " & lngProband, conn)
                Dim dtr As Data.OleDb.OleDbDataReader = cmd.ExecuteReader
                If Not dtr.IsClosed Then
                    bolIsSoldier = dtr.HasRows
                    dtr.Close()
                End If
                cmd.Dispose()
            End If
        Catch ex As Exception
        End Try
        Return bolIsSoldier
    End Function

    ''' <summary>
    ''' True when the child's SortOrder equals the highest SortOrder in the family's Children rows.
    ''' For orders 1, 2 and 3, the child with 3 gets True.
    ''' </summary>
    Private Function IsSortOrderChildrenMax(conn As Data.OleDb.OleDbConnection, intFamiljenr As Integer, lngPersonnr As Long) As Boolean
        Dim bolTemp As Boolean = False
        Try
            If conn.State = ConnectionState.Open Then
                Dim cmd As New Data.OleDb.OleDbCommand
                cmd.Connection = conn
                ' Switch gives 1 on a match and 0 otherwise. The two one-row subqueries are
                ' cross-joined, so a person who is not a child of this family yields no row and
                ' False.
                cmd.CommandText = "SELECT Switch(a.SortOrder = b.MaxSortOrder, 1, True, 0) FROM " &
                          "(SELECT SortOrder FROM [Children] WHERE FamilyID = " & intFamiljenr & " AND IndividualID = " & lngPersonnr & ") a, " &
                          "(SELECT MAX(SortOrder) AS MaxSortOrder FROM [Children] WHERE FamilyID = " & intFamiljenr & ") b"
                Dim dtr As Data.OleDb.OleDbDataReader = cmd.ExecuteReader
                If Not dtr.IsClosed Then
                    If dtr.HasRows Then
                        dtr.Read()
                        If Not IsDBNull(dtr(0)) Then
                            ' Several children sharing the top SortOrder all count as last.
                            If dtr(0) = 1 Then
                                bolTemp = True
                            End If
                        End If
                    End If
                    dtr.Close()
                End If
                cmd.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, NameOf(IsSortOrderChildrenMax))
        End Try
        Return bolTemp
    End Function

    ''' <summary>
    ''' Mirror of IsSortOrderChildrenMax against the lowest SortOrder. For orders 1, 2 and 3, the
    ''' child with 1 gets True.
    ''' </summary>
    Private Function IsSortOrderChildrenMin(conn As Data.OleDb.OleDbConnection, intFamiljenr As Integer, lngPersonnr As Long) As Boolean
        Dim bolTemp As Boolean = False
        Try
            If conn.State = ConnectionState.Open Then
                Dim cmd As New Data.OleDb.OleDbCommand
                cmd.Connection = conn
                cmd.CommandText = "SELECT Switch(a.SortOrder = b.MinSortOrder, 1, True, 0) FROM " &
                      "(SELECT SortOrder FROM [Children] WHERE FamilyID = " & intFamiljenr & " AND IndividualID = " & lngPersonnr & ") a, " &
                      "(SELECT MIN(SortOrder) AS MinSortOrder FROM [Children] WHERE FamilyID = " & intFamiljenr & ") b"
                Dim dtr As Data.OleDb.OleDbDataReader = cmd.ExecuteReader
                If Not dtr.IsClosed Then
                    If dtr.HasRows Then
                        dtr.Read()
                        If Not IsDBNull(dtr(0)) Then
                            If dtr(0) = 1 Then
                                bolTemp = True
                            End If
                        End If
                    End If
                    dtr.Close()
                End If
                cmd.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, NameOf(IsSortOrderChildrenMin))
        End Try
        Return bolTemp
    End Function

    ''' <summary>
    ''' Unlike the Children checks, the maximum here is taken over all of the person's families, so
    ''' it tells whether this family is the person's last. For families 10 (SortOrder 1) and 14
    ''' (SortOrder 2), family 14 gives True.
    ''' </summary>
    Private Function IsSortOrderFamiliesMax(conn As Data.OleDb.OleDbConnection, intFamiljenr As Integer, lngPersonnr As Long) As Boolean
        Dim bolTemp As Boolean = False
        Try
            If conn.State = ConnectionState.Open Then
                Dim cmd As New Data.OleDb.OleDbCommand
                cmd.Connection = conn
                ' A person without a Families row for this FamilyID yields no row and False.
                cmd.CommandText = "SELECT Switch(a.SortOrder = b.MaxSortOrder, 1, True, 0) FROM " &
                      "(SELECT SortOrder FROM [Families] WHERE FamilyID = " & intFamiljenr.ToString & " AND IndividualID = " & lngPersonnr.ToString & ") a, " &
                      "(SELECT MAX(SortOrder) AS MaxSortOrder FROM [Families] WHERE IndividualID = " & lngPersonnr.ToString & ") b"
                Dim dtr As Data.OleDb.OleDbDataReader = cmd.ExecuteReader
                If Not dtr.IsClosed Then
                    If dtr.HasRows Then
                        dtr.Read()
                        If Not IsDBNull(dtr(0)) Then
                            If dtr(0) = 1 Then
                                bolTemp = True
                            End If
                        End If
                    End If
                    dtr.Close()
                End If
                cmd.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, NameOf(IsSortOrderFamiliesMax))
        End Try
        Return bolTemp
    End Function

#End Region

    ''' <summary>
    ''' Index into arrHistory of the person shown; GetSetHistory keeps it and the Back and Forward
    ''' buttons in step. -1 while the history is empty.
    ''' </summary>
    Private intCurrentHistoryIndex As Integer = -1

End Class
