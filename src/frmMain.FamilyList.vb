' Fills a family list for one person and writes its display order back to the database, alongside
' helpers for the update check, counting individuals, fitting the tree picture and switching
' views. ListFamilies reads the person's Families rows in SortOrder and adds one group per family,
' headed by the spouse. ListChildren then appends that family's children to the same group.
' SortByListview and SortByListviewConn walk the groups and items in display order, turn their
' positions into new SortOrder values, and then call GetProband to reload. Group Tags (FamilyID)
' and item Tags (IndividualID) link the display to the UPDATE queries, so the listing must set
' them before sorting runs.
Imports System.IO
Imports System.Net
Imports System.Data.OleDb
Imports Genealogen.modGeneral
Imports System.ComponentModel

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Disposed in Dispose only when disposing is True; it stays Nothing unless something assigns
    ''' it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Shown instead of wb by SwitchTree and fitted inside wb's bounds by ResizePicture.
    ''' </summary>
    Friend WithEvents picTree As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Placed over picTree by ResizePicture and given lblProband's text when SwitchTree shows the
    ''' picture.
    ''' </summary>
    Friend WithEvents lblPicProband As System.Windows.Forms.Label

#Region "Function"

    ''' <summary>
    ''' Returns True only when this person's row for the given family has the smallest SortOrder
    ''' among all the person's Families rows. If two rows tie at the minimum, both count. The query
    ''' cross-joins the family row with a one-row subquery holding the minimum. A missing family row
    ''' yields no rows, and a closed connection or any error also leaves False. Example: the person
    ''' has SortOrder 2 and 3, and the family holds 2, so the query gives 1 and the result is True.
    ''' </summary>
    Private Function IsSortOrderFamiliesMin(conn As OleDbConnection, intFamiljenr As Integer, lngPersonnr As Long) As Boolean
        IsSortOrderFamiliesMin = False
        Try
            If conn.State = ConnectionState.Open Then
                Dim rdr As OleDbDataReader
                Dim cmd As New OleDbCommand
                cmd.Connection = conn
                ' Switch returns the value paired with the first true condition, so the trailing
                ' "True, 0" is the fallback when the two SortOrder values differ or the family's
                ' SortOrder is NULL.
                cmd.CommandText = "SELECT Switch(a.SortOrder = b.MinSortOrder, 1, True, 0) " &
                                    "FROM (SELECT SortOrder FROM [Families] WHERE FamilyID = " & intFamiljenr.ToString & " AND IndividualID = " & lngPersonnr.ToString & ") a, " &
                                    "(SELECT MIN(SortOrder) AS MinSortOrder FROM [Families] WHERE IndividualID = " & lngPersonnr.ToString & ") b"
                With cmd
                    rdr = .ExecuteReader
                    If Not rdr.IsClosed Then
                        If rdr.HasRows Then
                            rdr.Read()
                            If Not IsDBNull(rdr(0)) Then
                                If rdr(0) = 1 Then IsSortOrderFamiliesMin = True
                            End If
                        End If
                        rdr.Close()
                    End If
                    .Dispose()
                End With
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "IsSortOrderFamiliesMin")
        End Try
    End Function

    ''' <summary>
    ''' Downloads version.txt from the configured update server and compares it with
    ''' Application.ProductVersion part by part. The result starts as True and becomes False only
    ''' when the first differing part is numerically higher on the server. A request that throws
    ''' leaves True. So does a non-OK status, or versions with a different number of dot-separated
    ''' parts, which are never compared.
    ''' </summary>
    Private Function IsVersionUpToDate() As Boolean
        IsVersionUpToDate = True
        Try
            Dim req As HttpWebRequest = HttpWebRequest.Create(My.Settings.UpdateServer & "version.txt")
            req.UserAgent = Application.ProductName & " Update"
            req.Method = WebRequestMethods.Http.Get

            Dim rsp As HttpWebResponse = req.GetResponse
            If rsp.StatusCode = HttpStatusCode.OK Then
                Dim sr As New StreamReader(rsp.GetResponseStream)
                Dim strVersion As String = sr.ReadToEnd
                sr.Dispose()

                Dim arrServerVersion As String() = strVersion.Split(Convert.ToChar("."))
                Dim arrAppVersion As String() = Application.ProductVersion.Split(Convert.ToChar("."))

                If arrServerVersion.Length = arrAppVersion.Length Then
                    For i = 0 To arrServerVersion.Length - 1
                        If Val(arrServerVersion(i)) > Val(arrAppVersion(i)) Then
                            IsVersionUpToDate = False
                            Exit For
                        ElseIf Val(arrServerVersion(i)) < Val(arrAppVersion(i)) Then
                            Exit For
                        End If
                    Next
                End If
            End If

            ' The leftover copy with an .old suffix is removed only when nothing above threw,
            ' because an exception jumps straight to the empty Catch.
            If File.Exists(Application.ExecutablePath & ".old") Then
                File.Delete(Application.ExecutablePath & ".old")
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Appends one item per child of the family to lvw, ordered by Children.SortOrder and placed in
    ''' lvwGroup. Each item's Tag holds the child's IndividualID as a string, and its text is the
    ''' trimmed first and last name. Four subitems follow for birth date, birth place, death date
    ''' and death place, with "" for nulls so the columns stay aligned. Query errors show a message
    ''' box, and the command is disposed either way.
    ''' </summary>
    Private Sub ListChildren(ByRef conn As OleDbConnection, ByRef lvw As ListView, ByRef lvwGroup As ListViewGroup, intFamiljenr As Integer)
        ' Any state other than Closed.
        If conn.State > ConnectionState.Closed Then
            Dim cmd As New OleDbCommand
            cmd.Connection = conn
            ' SELECT * over the join returns IndividualID from both tables, which is why the
            ' reader reads them by their table-qualified names. Switch maps Gender to the image
            ' key Son or Daughter, or NULL for any other value; with NULL no image key is set.
            cmd.CommandText = "SELECT *, Switch(Gender = 'M', 'Son', Gender = 'F', 'Daughter', True, NULL) AS Icon " &
                              "FROM Individuals p, Children b " &
                              "WHERE p.IndividualID = b.IndividualID " &
                              "AND b.FamilyID = " & intFamiljenr.ToString &
                              " ORDER BY b.SortOrder"
            Try
                Dim rdr As OleDbDataReader = cmd.ExecuteReader

                If Not rdr.IsClosed Then
                    If rdr.HasRows Then
                        Do While rdr.Read
                            Dim lvLi As New ListViewItem
                            Dim strTmp As String = ""

                            lvLi.Tag = rdr("p.IndividualID").ToString
                            ' IsLineage runs against the same connection while this reader is
                            ' still open; matching children are shown in bold based on
                            ' My.Settings.Font.
                            If IsLineage(conn, rdr("b.IndividualID")) Then lvLi.Font = New Font(My.Settings.Font, FontStyle.Bold)
                            If Not IsDBNull(rdr("FirstName")) Then strTmp = rdr("FirstName").ToString
                            If Not IsDBNull(rdr("LastName")) Then strTmp = Trim(strTmp & " " & rdr("LastName").ToString)
                            If My.Settings.FamilyIcons Then
                                If Not IsDBNull(rdr("Icon")) Then lvLi.ImageKey = rdr("Icon").ToString
                            Else
                                ' Without icons the text starts with four spaces and the name is
                                ' appended after them; with icons the text starts empty.
                                lvLi.Text = "    "
                            End If

                            lvLi.Text &= strTmp
                            If Not IsDBNull(rdr("BirthDate")) Then
                                ' Dates are lowercased as text, as ListFamilies also does for the
                                ' spouse row.
                                lvLi.SubItems.Add(rdr("BirthDate").ToString.ToLower)
                            Else
                                lvLi.SubItems.Add("")
                            End If
                            If Not IsDBNull(rdr("BirthPlace")) Then
                                lvLi.SubItems.Add(rdr("BirthPlace").ToString)
                            Else
                                lvLi.SubItems.Add("")
                            End If
                            If Not IsDBNull(rdr("DeathDate")) Then
                                lvLi.SubItems.Add(rdr("DeathDate").ToString.ToLower)
                            Else
                                lvLi.SubItems.Add("")
                            End If
                            If Not IsDBNull(rdr("DeathPlace")) Then
                                lvLi.SubItems.Add(rdr("DeathPlace").ToString)
                            Else
                                lvLi.SubItems.Add("")
                            End If
                            ' The group is expected to be in the list's Groups already; the items
                            ' keep the query's SortOrder sequence inside it.
                            lvLi.Group = lvwGroup
                            lvw.Items.Add(lvLi)
                        Loop
                    End If
                    rdr.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ListChildren")
            End Try
            cmd.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list for one person. For each Families row in SortOrder it adds a group headed
    ''' "Familj n" plus the GetMarriage text and tagged with the FamilyID, then a spouse item
    ''' followed by that family's children. The counter n starts at 1 in query order, so it matches
    ''' the position SortByListview later writes back. With no Families rows, a single "Barn" group
    ''' is built instead.
    ''' </summary>
    Private Sub ListFamilies(ByRef conn As OleDbConnection, lngPersonnr As Long, ByRef lvw As ListView)
        ' Clearing first means a closed connection or an early error leaves an empty list rather
        ' than the previous person's rows.
        lvw.Items.Clear()
        lvw.Groups.Clear()

        Try
            If conn.State = ConnectionState.Open Then
                Dim cmd As New OleDbCommand
                cmd.Connection = conn
                cmd.CommandText = "SELECT * FROM Families f, Individuals p WHERE f.IndividualID = p.IndividualID AND f.IndividualID = " & lngPersonnr.ToString &
                                    " ORDER BY f.SortOrder"
                Dim rdr As OleDbDataReader = cmd.ExecuteReader
                Dim intCount As Integer

                If Not rdr.IsClosed Then
                    If rdr.HasRows Then
                        intCount = 1
                        Do While rdr.Read
                            ' Both helpers query conn while rdr is still open on it.
                            Dim strMarriage As String = GetMarriage(conn, rdr("FamilyID"))
                            Dim udtSpouseData As PERSON = GetSpouseData(conn, rdr("p.IndividualID"), rdr("FamilyID"))
                            Dim lviNew As New ListViewGroup
                            lviNew.Header = "Familj " & intCount & strMarriage
                            lviNew.Tag = rdr("FamilyID")
                            lvw.Groups.Add(lviNew)
                            intCount += 1

                            Dim lvwFamLi As New ListViewItem
                            Dim strTmp As String = ""
                            ' The spouse's number goes in the Tag so SortByListview can recognise
                            ' this item by string comparison with GetSpouseByFamilyNumber and keep
                            ' it out of the children's order.
                            lvwFamLi.Tag = udtSpouseData.Personnr
                            ' Gender picks both the icon (Father, Mother, or Question for anything
                            ' else) and the back colour. With icons off only the colour applies,
                            ' and an unknown gender keeps the default colour.
                            If My.Settings.FamilyIcons Then
                                If udtSpouseData.Gender = "M" Then
                                    lvwFamLi.ImageKey = "Father"
                                ElseIf udtSpouseData.Gender = "F" Then
                                    lvwFamLi.ImageKey = "Mother"
                                Else
                                    lvwFamLi.ImageKey = "Question"
                                End If
                            End If
                            If udtSpouseData.Gender = "M" Then
                                lvwFamLi.BackColor = My.Settings.BackgroundColorHusband
                            ElseIf udtSpouseData.Gender = "F" Then
                                lvwFamLi.BackColor = My.Settings.BackgroundColorWife
                            End If

                            strTmp = udtSpouseData.Förnamn & " " & udtSpouseData.Efternamn
                            lvwFamLi.Text = strTmp.Trim

                            ' Dates are checked for Nothing before ToLower, while the place fields
                            ' are added as they are.
                            If Not udtSpouseData.BirthDate Is Nothing Then
                                lvwFamLi.SubItems.Add(udtSpouseData.BirthDate.ToLower)
                            Else
                                lvwFamLi.SubItems.Add("")
                            End If
                            lvwFamLi.SubItems.Add(udtSpouseData.BirthPlace)

                            If Not udtSpouseData.DeathDate Is Nothing Then
                                lvwFamLi.SubItems.Add(udtSpouseData.DeathDate.ToLower)
                            Else
                                lvwFamLi.SubItems.Add("")
                            End If
                            lvwFamLi.SubItems.Add(udtSpouseData.DeathPlace)

                            lvwFamLi.Group = lviNew
                            lvw.Items.Add(lvwFamLi)

                            ' Children for this FamilyID are added after the spouse item with
                            ' lviNew as their group, so the spouse comes first in each family
                            ' group.
                            ListChildren(conn, lvwFamily, lviNew, rdr("FamilyID"))
                        Loop
                    Else
                        ' Fallback with no Families rows: one "Barn" group without a Tag is
                        ' created, and the command is reused to look up children linked to a
                        ' family whose Families row names this person.
                        Dim lviNew As New ListViewGroup
                        lviNew.Header = "Barn"
                        lvw.Groups.Add(lviNew)

                        cmd.CommandText = "SELECT * FROM Individuals p, Children b " &
                                           "WHERE p.IndividualID IN(SELECT IndividualID FROM Children WHERE FamilyID = (SELECT FamilyID FROM Families WHERE IndividualID = " &
                                            lngPersonnr.ToString & ")) AND p.IndividualID = b.IndividualID"
                        ' The first reader must be closed before the command runs again on the
                        ' same connection.
                        If Not rdr.IsClosed Then rdr.Close()
                        rdr = cmd.ExecuteReader

                        If Not rdr.IsClosed Then
                            If rdr.HasRows Then
                                rdr.Read()
                                ' Only the first row's FamilyID is used; ListChildren then reads
                                ' that family's children again in SortOrder.
                                ListChildren(conn, lvwFamily, lviNew, rdr("FamilyID"))
                            End If
                            rdr.Close()
                        End If
                    End If
                    rdr.Close()
                End If

                cmd.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ListFamilies")
        End Try
    End Sub

    ''' <summary>
    ''' Opens its own connection from strConn, returns the row count of Individuals and closes it
    ''' again. An empty string returns 0 without connecting; any error shows a message box and
    ''' returns 0. The connection is disposed in both cases, because the Catch does not rethrow.
    ''' </summary>
    Private Function PersonCount(strConn As String) As Integer
        PersonCount = 0
        If Len(strConn) > 0 Then
            Dim conn As New OleDbConnection
            conn.ConnectionString = strConn

            Try
                conn.Open()
                If conn.State = ConnectionState.Open Then
                    Dim rdr As OleDbDataReader
                    Dim cmd As New OleDbCommand With {.Connection = conn, .CommandText = "SELECT COUNT(IndividualID) FROM Individuals"}
                    With cmd
                        rdr = .ExecuteReader
                        If Not rdr.IsClosed Then
                            If rdr.HasRows Then
                                rdr.Read()
                                ' COUNT returns exactly one row, so this branch is taken whenever
                                ' the query succeeds.
                                PersonCount = rdr(0)
                            End If
                            rdr.Close()
                        End If
                        .Dispose()
                    End With
                    conn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "PersonCount")
            End Try

            conn.Dispose()
        End If
    End Function

#End Region

    ''' <summary>
    ''' Fits pic inside wb's bounds, anchored at wb's top-left, keeping the image's aspect ratio. It
    ''' then centres lblPicProband across the picture width and puts it three quarters of the
    ''' picture height down. Example: an 800×400 image (aspect 2) in a 600×600 area gives 600/600 =
    ''' 1, which is not &gt; 2, so height becomes 600/2 = 300 and the picture is 600×300. Without an
    ''' image nothing moves.
    ''' </summary>
    Private Sub ResizePicture(pic As PictureBox)
        If Not pic.Image Is Nothing Then
            pic.Left = wb.Left
            pic.Top = wb.Top
            pic.Width = wb.Width
            pic.Height = wb.Height
            Dim aspect As Double = pic.Image.Width / pic.Image.Height

            If pic.Width / pic.Height > aspect Then
                ' Picture is wider than it should be. Limit its width.
                pic.Width = CInt(aspect * pic.Height)
            Else
                ' Picture is taller than it should be. Limit its height.
                pic.Height = CInt(pic.Width / aspect)
            End If

            lblPicProband.Left = pic.Width / 2 - lblPicProband.Width / 2
            lblPicProband.Top = pic.Height * 3 / 4
        End If
    End Sub

    ''' <summary>
    ''' Writes the order shown in lvw back to the database. The n-th group sets SortOrder n on the
    ''' proband's Families row for that group's FamilyID. Within a group, every item except the
    ''' spouse gets Children SortOrder 1, 2, 3 in display order. Example: groups [F12, F7] give F12
    ''' order 1 and F7 order 2; in F12, items spouse 55, child 60, child 61 give 60 order 1 and 61
    ''' order 2. Groups whose spouse lookup returns 0 or less queue no children.
    ''' </summary>
    Public Sub SortByListview(strConn As String, lvw As ListView, Optional bolShowMessage As Boolean = False)
        ' And evaluates both sides; nothing happens unless the list has at least one group and one
        ' item.
        If lvw.Groups.Count > 0 And lvw.Items.Count > 0 Then
            ' Each queued row sits in its own one-row DataTable; the lists only act as ordered
            ' buffers so all values are collected before the connection opens.
            Dim tblFamily As New List(Of DataTable)
            Dim tblChild As New List(Of DataTable)

            Dim intCount As Integer
            For Each lviCateg As ListViewGroup In lvw.Groups
                Dim dt As New DataTable

                dt.Columns.Add("IndividualID")
                dt.Columns.Add("SortOrder")
                dt.Columns.Add("FamilyID")
                intCount += 1

                Dim dr As DataRow = dt.NewRow
                dr("IndividualID") = lngProband
                dr("SortOrder") = intCount
                dr("FamilyID") = lviCateg.Tag
                dt.Rows.Add(dr)
                tblFamily.Add(dt)

                Dim lngMakePartnerNr As Long = GetSpouseByFamilyNumber(strConn, lngProband, lviCateg.Tag)
                Dim intTmpChildCounter As Integer = 0

                For Each lvi As ListViewItem In lviCateg.Items
                    If lngMakePartnerNr > 0 Then
                        'Se till att vi inte konverterar partnern till ett barn
                        If Not lngMakePartnerNr.ToString = lvi.Tag.ToString Then
                            'Bygg upp barnlistan
                            intTmpChildCounter += 1
                            Dim dt2 As New DataTable

                            dt2.Columns.Add("FamilyID")
                            dt2.Columns.Add("SortOrder")
                            dt2.Columns.Add("IndividualID")
                            Dim dr2 As DataRow = dt2.NewRow
                            dr2("FamilyID") = lviCateg.Tag
                            dr2("SortOrder") = intTmpChildCounter
                            dr2("IndividualID") = lvi.Tag
                            dt2.Rows.Add(dr2)
                            tblChild.Add(dt2)
                        End If
                    End If
                Next
            Next
            ' Every group adds exactly one table to tblFamily, so this holds whenever the loop
            ' above completes.
            If lvw.Groups.Count = tblFamily.Count Then
                'Uppdatera databasen

                Dim conn As New OleDbConnection
                conn.ConnectionString = strConn

                Try
                    conn.Open()
                    If conn.State = ConnectionState.Open Then
                        Dim cmd As New OleDbCommand
                        cmd.Connection = conn

                        For Each dt As DataTable In tblFamily
                            For Each dr As DataRow In dt.Rows
                                ' One UPDATE per queued row, all through the same command. A row
                                ' that matches nothing changes nothing and raises no error, and an
                                ' error stops the remaining updates.
                                cmd.CommandText = "UPDATE Families SET SortOrder = " & dr("SortOrder").ToString & " WHERE FamilyID = " & dr("FamilyID").ToString & " AND IndividualID = " & dr("IndividualID").ToString
                                cmd.ExecuteNonQuery()
                            Next
                        Next
                        For Each dt As DataTable In tblChild
                            For Each dr As DataRow In dt.Rows
                                cmd.CommandText = "UPDATE Children SET SortOrder = " & dr("SortOrder").ToString & " WHERE FamilyID = " & dr("FamilyID").ToString & " AND IndividualID = " & dr("IndividualID").ToString
                                cmd.ExecuteNonQuery()
                            Next
                        Next
                        cmd.Dispose()
                        conn.Close()
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SortByListview")
                End Try
                conn.Dispose()
            End If

            ' Reloads the proband whether or not the updates succeeded, so the list is rebuilt
            ' from whatever the database now holds.
            GetProband(lngProband, True)
        End If
    End Sub

    ''' <summary>
    ''' Same ordering rules as SortByListview, but the updates run on a connection the caller
    ''' already opened, and it is left open. If conn is not Open nothing is written, yet GetProband
    ''' still reloads. Errors are reported under the SortByListview title.
    ''' </summary>
    Private Sub SortByListviewConn(conn As OleDbConnection, lvw As ListView, Optional bolShowMessage As Boolean = False)
        If lvw.Groups.Count > 0 And lvw.Items.Count > 0 Then
            Dim tblFamily As New List(Of DataTable)
            Dim tblChild As New List(Of DataTable)

            Dim intCount As Integer
            For Each lviCateg As ListViewGroup In lvw.Groups
                Dim dt As New DataTable

                dt.Columns.Add("IndividualID")
                dt.Columns.Add("SortOrder")
                dt.Columns.Add("FamilyID")
                intCount += 1

                Dim dr As DataRow = dt.NewRow
                dr("IndividualID") = lngProband
                dr("SortOrder") = intCount
                dr("FamilyID") = lviCateg.Tag
                dt.Rows.Add(dr)
                tblFamily.Add(dt)

                Dim lngMakePartnerNr As Long = GetSpouseByFamilyNumber(strConn, lngProband, lviCateg.Tag)
                Dim intTmpChildCounter As Integer = 0

                For Each lvi As ListViewItem In lviCateg.Items
                    If lngMakePartnerNr > 0 Then
                        'Se till att vi inte konverterar partnern till ett barn
                        If Not lngMakePartnerNr.ToString = lvi.Tag.ToString Then
                            'Bygg upp barnlistan
                            intTmpChildCounter += 1
                            Dim dt2 As New DataTable

                            dt2.Columns.Add("FamilyID")
                            dt2.Columns.Add("SortOrder")
                            dt2.Columns.Add("IndividualID")
                            Dim dr2 As DataRow = dt2.NewRow
                            dr2("FamilyID") = lviCateg.Tag
                            dr2("SortOrder") = intTmpChildCounter
                            dr2("IndividualID") = lvi.Tag
                            dt2.Rows.Add(dr2)
                            tblChild.Add(dt2)
                        End If
                    End If
                Next
            Next
            ' Always true after the loop, since each group added one table to tblFamily.
            If lvw.Groups.Count = tblFamily.Count Then
                'Uppdatera databasen
                Try
                    If conn.State = ConnectionState.Open Then
                        Dim cmd As New OleDbCommand
                        cmd.Connection = conn

                        For Each dt As DataTable In tblFamily
                            For Each dr As DataRow In dt.Rows
                                cmd.CommandText = "UPDATE Families SET SortOrder = " & dr("SortOrder").ToString & " WHERE FamilyID = " & dr("FamilyID").ToString & " AND IndividualID = " & dr("IndividualID").ToString
                                cmd.ExecuteNonQuery()
                            Next
                        Next
                        For Each dt As DataTable In tblChild
                            For Each dr As DataRow In dt.Rows
                                cmd.CommandText = "UPDATE Children SET SortOrder = " & dr("SortOrder").ToString & " WHERE FamilyID = " & dr("FamilyID").ToString & " AND IndividualID = " & dr("IndividualID").ToString
                                cmd.ExecuteNonQuery()
                            Next
                        Next
                        cmd.Dispose()
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SortByListview")
                End Try
            End If

            ' Runs even when nothing was written, matching SortByListview.
            GetProband(lngProband, True)
        End If
    End Sub

    ''' <summary>
    ''' Shows either wb or the picture with its label, never both together. The label is brought to
    ''' the front so it stays above picTree, and it copies lblProband's text only when the picture
    ''' is the one shown.
    ''' </summary>
    Private Sub SwitchTree(bolWebBrowserVisible As Boolean)
        wb.Visible = bolWebBrowserVisible
        picTree.Visible = Not bolWebBrowserVisible
        lblPicProband.Visible = Not bolWebBrowserVisible
        lblPicProband.BringToFront()
        If Not bolWebBrowserVisible Then lblPicProband.Text = lblProband.Text
    End Sub

    Private Sub lvwFamily_MouseMove(sender As Object, e As MouseEventArgs) Handles lvwFamily.MouseMove
    End Sub

    Private Sub lvwFamily_DragEnter(sender As Object, e As DragEventArgs) Handles lvwFamily.DragEnter
    End Sub

    Private Sub lvwFamily_DragDrop(sender As Object, e As DragEventArgs) Handles lvwFamily.DragDrop
    End Sub

    ''' <summary>
    ''' Disposes components only on explicit disposal; the Finally ensures the base form is disposed
    ''' even if that call throws.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
