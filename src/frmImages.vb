' Shows, pages through and edits the pictures linked to one record of an OleDb Images table, keyed
' by IndividualID. The main form supplies the connection string and the ID. On Load the toolbar is
' built, and LoadImages reads every matching row into arrImages and shows the first one. Next and
' Previous then move intCurrentImage through that array, showing the chosen entry's path and
' caption. The toolbar adds a row through AddImage, updates a caption through SaveImageCaption and
' removes a row through DeleteImage, each on its own connection; a successful add or delete
' reloads the array and returns the view to the first picture.
Imports System.IO
Imports System.Data.OleDb

Public Class frmImages

    ''' <summary>
    ''' One cached row of the Images table: the stored file path, which also serves as the key for
    ''' caption updates and deletes, and the caption, left Nothing when the column is null.
    ''' </summary>
    Public Structure BILDINFO
        Dim strImagePath As String
        Dim strImageCaption As String
    End Structure

    ''' <summary>
    ''' Rebuilt by LoadImages with one element per row, in reader order; it stays Nothing until a
    ''' load finds rows.
    ''' </summary>
    Private arrImages() As BILDINFO
    ''' <summary>
    ''' Index into arrImages of the shown picture; it is -1 until LoadImages shows a first row,
    ''' which sets it to 0.
    ''' </summary>
    Private intCurrentImage As Integer = -1

    ''' <summary>
    ''' Moves one entry forward; Previous is re-enabled first because any step forward leaves at
    ''' least one entry behind.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click

        btnPrevious.Enabled = True

        intCurrentImage += 1
        ' Next is disabled on reaching the last index: with three entries (UBound 2), clicks from
        ' 0 go to 1 with Next still on, then to 2 with Next off.
        btnNext.Enabled = (intCurrentImage <> UBound(arrImages))

        If UBound(arrImages) >= intCurrentImage Then
            ' A missing file keeps the previous picture in the box, but the path and caption below
            ' still switch, so the label names the current entry.
            If File.Exists(arrImages(intCurrentImage).strImagePath) Then
                ' The replaced picture is released, so its file is not kept locked.
                If pb.Image IsNot Nothing Then pb.Image.Dispose()
                pb.Image = Image.FromFile(arrImages(intCurrentImage).strImagePath)
            End If
            lblFile.Text = arrImages(intCurrentImage).strImagePath
            txtImageCaption.Text = arrImages(intCurrentImage).strImageCaption
        End If

    End Sub

    ''' <summary>
    ''' Steps back one entry and disables Previous when the index reaches LBound, which is 0 for
    ''' this array.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click

        btnNext.Enabled = True

        intCurrentImage -= 1
        btnPrevious.Enabled = (intCurrentImage <> LBound(arrImages))

        If UBound(arrImages) >= intCurrentImage Then
            If File.Exists(arrImages(intCurrentImage).strImagePath) Then
                If pb.Image IsNot Nothing Then pb.Image.Dispose()
                pb.Image = Image.FromFile(arrImages(intCurrentImage).strImagePath)
            End If
            lblFile.Text = arrImages(intCurrentImage).strImagePath
            txtImageCaption.Text = arrImages(intCurrentImage).strImageCaption
        End If

    End Sub

    ''' <summary>
    ''' Disposes the form as soon as it starts closing, so a closed instance cannot be shown again.
    ''' </summary>
    Private Sub frmImages_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Both paging buttons start disabled; only LoadImages and the paging handlers enable them,
    ''' once there is an entry to move to.
    ''' </summary>
    Private Sub frmImages_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.Text = "Bilder"

        btnPrevious.Enabled = False
        btnNext.Enabled = False

        lblFile.Text = ""

        ' Hauptmenü-ToolStrip
        With tsImages
            ' Icons come from the main form's 32-pixel image list; each button gets a Name because
            ' tsImages_ItemClicked dispatches on that Name, as the button text is empty.
            .ImageList = frmMain.ils32
            .ImageScalingSize = New Size(32, 32)
            .Items.Add("", frmMain.ils32.Images("Open"))
            .Items.Item(0).Name = "Open"
            .Items.Item(0).ToolTipText = "Lägg till bild"
            .Items.Add("", frmMain.ils32.Images("Save"))
            .Items.Item(1).Name = "Save"
            .Items.Item(1).ToolTipText = "Spara bildtext"
            .Items.Add("", frmMain.ils32.Images("Delete"))
            .Items.Item(2).Name = "Delete"
            .Items.Item(2).ToolTipText = "Ta bort bild"
            .Items.Add("", frmMain.ils32.Images("Exit"))
            .Items.Item(3).Name = "Exit"
            .Items.Item(3).ToolTipText = "Stäng"
        End With

        ' Loads the pictures of the record whose ID the main form holds in lngProband.
        LoadImages(frmMain.strConn, frmMain.lngProband)

    End Sub

    Private Sub frmImages_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' Skipped while minimized, so the minimum size and the layout below apply only to a
        ' visible window.
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub

        If Me.Width < 800 Then Me.Width = 800
        If Me.Height < 600 Then Me.Height = 600

        ' Steuerelemente
        pb.Width = Me.Width - 172
        ' The picture box takes the window minus fixed margins: an 800 by 600 window gives a 628
        ' by 460 box. Changing its size also fires pb_Resize, which moves btnNext.
        pb.Height = Me.Height - 140
        lblFile.Width = pb.Width
        ' The path label sits 6 pixels below the picture box and the caption box 2 pixels below
        ' the label, both as wide as the picture.
        lblFile.Top = pb.Top + pb.Height + 6
        txtImageCaption.Width = lblFile.Width
        txtImageCaption.Top = lblFile.Top + lblFile.Height + 2

    End Sub

    Private Sub pb_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pb.Resize
        ' Keeps the Next button 6 pixels to the right of the picture box whenever the box is
        ' resized.
        btnNext.Left = pb.Left + pb.Width + 6
    End Sub

    Private Sub tsImages_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsImages.ItemClicked
        ' Dispatches on the Name each item was given in frmImages_Load.
        Select Case e.ClickedItem.Name
            Case "Open"
                Dim diaOpen As New OpenFileDialog
                With diaOpen
                    .Filter = "Bilder|*.bmp;*.gif;*.jpg;*.jpeg;*.png"
                    .ShowDialog()
                    ' A cancelled dialog leaves FileName empty, so its length stands in for the
                    ' dialog result.
                    If Len(.FileName) > 0 Then
                        ' The caption may be left blank; AddImage then stores null.
                        Dim strImageText As String = InputBox("Skriv en text till bilden (frivilligt):", "Bildtext")
                        If AddImage(frmMain.strConn, frmMain.lngProband, .FileName, strImageText) Then MsgBox("Bilden länkad.", MsgBoxStyle.Information)
                    End If
                End With
                diaOpen.Dispose()

            Case "Save"
                ' The path shown in lblFile picks the row whose caption is updated.
                SaveImageCaption(frmMain.strConn, frmMain.lngProband, lblFile.Text, txtImageCaption.Text)
                ' The cached caption of the shown picture, if any, is updated too, so paging away
                ' and back shows the saved text.
                If intCurrentImage >= 0 Then arrImages(intCurrentImage).strImageCaption = txtImageCaption.Text

            Case "Delete"
                If MsgBox("Är du säker på att du vill ta bort kopplingen till bilden?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Bild") = MsgBoxResult.Yes Then
                    ' The row is chosen by the path shown in lblFile; only the link row is
                    ' deleted, and the picture file stays on disk.
                    DeleteImage(frmMain.strConn, frmMain.lngProband, lblFile.Text)
                End If

            Case "Exit"
                ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
                Me.Close()
                Me.Dispose()
        End Select
    End Sub

    ' Fügt ein neues Bild hinzu; True when the picture was linked
    Private Function AddImage(ByVal strConn As String, ByVal lngPersonnr As Long, ByVal strImagePath As String, ByVal strImageCaption As String) As Boolean

        ' Returns False, the Boolean default, when there is no connection string, the connection
        ' does not open, or any step throws.
        If Len(strConn) = 0 Then Exit Function
        Dim conn As New OleDbConnection
        conn.ConnectionString = strConn
        Try
            conn.Open()
            If conn.State = ConnectionState.Open Then
                Dim cmd As New OleDbCommand
                cmd.Connection = conn
                ' The next SortOrder is read on the same open connection before the insert, so the
                ' new picture goes after the current last one.
                Dim intNewOrdning As Integer = GetFreeBildOrdning(conn, lngPersonnr)
                ' ID and order are numbers built into the SQL text, while path and caption go
                ' through positional ? parameters; OleDb binds these by position, so the two
                ' AddWithValue calls must stay in this order.
                cmd.CommandText = "INSERT INTO Images (IndividualID, SortOrder, ImageFile, ImageCaption) " & _
                                  "VALUES(" & lngPersonnr & ", " & intNewOrdning & ", ?, ?)"
                cmd.Parameters.AddWithValue("@ImageFile", strImagePath)
                ' An empty caption is stored as null, not as an empty string.
                cmd.Parameters.AddWithValue("@ImageCaption", IIf(Len(strImageCaption) > 0, strImageCaption, DBNull.Value))
                Dim result As Integer = cmd.ExecuteNonQuery()
                cmd.Dispose()
                conn.Close()
                ' Only a single inserted row triggers a reload, which rebuilds arrImages and shows
                ' the first picture again.
                If result = 1 Then LoadImages(strConn, lngPersonnr)
                AddImage = (result = 1)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddImage")
        End Try
        conn.Dispose()

    End Function

    ' Löscht eine Bild-Verbindung
    Private Sub DeleteImage(ByVal strConn As String, ByVal lngPersonnr As Long, ByVal strImagePath As String)

        ' Without a connection string nothing is deleted and the view stays as it is.
        If String.IsNullOrEmpty(strConn) Then Exit Sub

        Dim conn As New OleDbConnection
        conn.ConnectionString = strConn
        Try
            conn.Open()
            If conn.State = ConnectionState.Open Then
                Dim cmd As New OleDbCommand
                cmd.Connection = conn
                Dim intSortierung As Integer

                ' Ordnungs-Nummer ermitteln
                cmd.CommandText = "SELECT SortOrder FROM Images " & _
                                  "WHERE IndividualID = " & lngPersonnr.ToString & " AND ImageFile = ?"
                ' This parameter stays on the command and is reused by the DELETE below, which has
                ' the same single placeholder.
                cmd.Parameters.AddWithValue("@ImageFile", strImagePath)
                Dim reader As OleDbDataReader = cmd.ExecuteReader
                If Not reader.IsClosed Then
                    If reader.HasRows Then
                        reader.Read()
                        ' A null SortOrder, or no matching row, leaves intSortierung at 0.
                        If Not IsDBNull(reader(0)) Then
                            intSortierung = reader(0)
                        End If
                    End If
                    reader.Close()
                End If
                cmd.CommandText = "DELETE FROM Images " & _
                                  "WHERE IndividualID = " & lngPersonnr.ToString & " AND ImageFile = ?"
                ' The renumbering and the reload run only when exactly one row was removed.
                If cmd.ExecuteNonQuery = 1 Then
                    ' Sortierungen verschieben
                    cmd.Parameters.Clear()
                    ' Closes the gap in the order: with orders 1, 2 and 3, deleting the row at 2
                    ' turns 3 into 2. The parameters were cleared just above because this
                    ' statement has no placeholder.
                    cmd.CommandText = "UPDATE Images SET SortOrder = SortOrder - 1 " & _
                                      "WHERE IndividualID = " & lngPersonnr.ToString & " AND SortOrder > " & intSortierung.ToString
                    cmd.ExecuteNonQuery()
                    LoadImages(strConn, lngPersonnr)
                End If
                cmd.Dispose()
                conn.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "DeleteImage")
        End Try
        conn.Dispose()

    End Sub

    ' Ermittelt die nächst freie Bild-Ordnung für eine Person
    Private Function GetFreeBildOrdning(ByVal conn As OleDbConnection, ByVal lngPersonnr As Long) As Integer

        ' Returns 1 for a record with no pictures yet. The connection must already be open; this
        ' function neither opens nor closes it.
        GetFreeBildOrdning = 1
        Dim n As Integer = 0

        Try
            If conn.State = ConnectionState.Open Then
                Dim cmd As New OleDbCommand
                cmd.Connection = conn
                cmd.CommandText = "SELECT SortOrder FROM Images WHERE IndividualID = " & lngPersonnr & " ORDER BY SortOrder"
                Dim reader As OleDbDataReader = cmd.ExecuteReader
                If Not reader.IsClosed Then
                    If reader.HasRows Then
                        ' Rows arrive in ascending SortOrder, so the last non-null value read wins
                        ' and n ends as the highest order plus one; orders 1, 2 and 3 give 4.
                        Do While reader.Read()
                            If Not IsDBNull(reader(0)) Then
                                n = reader(0) + 1
                            End If
                        Loop
                        ' If every row has a null SortOrder, n stays 0 and 0 is returned.
                        GetFreeBildOrdning = n
                    End If
                    reader.Close()
                End If
                cmd.Dispose()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetFreeBildOrdning")
        End Try

    End Function

    ' Lädt die Bilder und zeigt das erste an
    Private Sub LoadImages(ByVal strConn As String, ByVal lngPersonnr As Long)

        ' The display is cleared only when a connection string is given; without one the current
        ' view is kept.
        If String.IsNullOrEmpty(strConn) Then Exit Sub

        ' The old picture is disposed before clearing, which releases the lock Image.FromFile
        ' holds on its file.
        If pb.Image IsNot Nothing Then pb.Image.Dispose()
        pb.Image = Nothing
        lblFile.Text = ""
        txtImageCaption.Text = ""
        btnPrevious.Enabled = False

        Dim conn As New oleDb.OleDbConnection
        conn.ConnectionString = strConn
        Try
            conn.Open()
            If conn.State = ConnectionState.Open Then
                Dim cmd As New OleDbCommand
                cmd.Connection = conn
                cmd.CommandText = "SELECT * FROM Images WHERE IndividualID = " & lngPersonnr.ToString
                Dim reader As OleDbDataReader = cmd.ExecuteReader
                If Not reader.IsClosed Then
                    If reader.HasRows Then
                        ' The main form's Image input button shows its highlighted icon when the
                        ' record has pictures, and its plain icon when it has none.
                        frmMain.tsInput.Items("Image").Image = frmMain.ils16.Images("ImageLight")
                        Dim cnt As Integer = 0
                        arrImages = Nothing
                        Do While reader.Read
                            ' The array grows by one element per row and keeps the earlier
                            ' elements.
                            ReDim Preserve arrImages(cnt)
                            If Not IsDBNull(reader("ImageFile")) Then
                                arrImages(cnt).strImagePath = reader("ImageFile").ToString
                            End If
                            If Not IsDBNull(reader("ImageCaption")) Then
                                arrImages(cnt).strImageCaption = reader("ImageCaption").ToString
                            End If
                            ' Only the first row is displayed, and it becomes the current entry,
                            ' so paging starts from index 0.
                            If cnt = 0 Then
                                If File.Exists(arrImages(cnt).strImagePath) Then
                                    pb.Image = Image.FromFile(arrImages(cnt).strImagePath)
                                End If
                                pb.Refresh()
                                lblFile.Text = arrImages(cnt).strImagePath
                                txtImageCaption.Text = arrImages(cnt).strImageCaption
                                intCurrentImage = 0
                            End If
                            cnt += 1
                        Loop
                        ' Next is enabled only when there is more than one picture.
                        btnNext.Enabled = (UBound(arrImages) > 0)
                    Else
                        frmMain.tsInput.Items("Image").Image = frmMain.ils16.Images("Image")
                    End If
                    reader.Close()
                End If
                cmd.Dispose()
                conn.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "LoadImages")
        End Try
        conn.Dispose()

    End Sub

    ' Bild skalieren
    Private Function ResizeImage(image As Image, size As Size, Optional preserveAspectRatio As Boolean = True) As Image

        Dim newWidth As Integer
        Dim newHeight As Integer
        ' With the aspect ratio kept, one scale factor serves both sides, so the result fits
        ' inside size.
        If preserveAspectRatio Then
            Dim originalWidth As Integer = image.Width
            Dim originalHeight As Integer = image.Height
            Dim percentWidth As Single = CType(size.Width, Single) / CType(originalWidth, Single)
            Dim percentHeight As Single = CType(size.Height, Single) / CType(originalHeight, Single)
            ' The smaller ratio wins: fitting 1000 by 500 into 400 by 400 gives ratios 0.4 and
            ' 0.8, so 0.4 and a 400 by 200 result.
            Dim percent As Single = If(percentHeight < percentWidth, percentHeight, percentWidth)
            newWidth = CType(originalWidth * percent, Integer)
            newHeight = CType(originalHeight * percent, Integer)
        Else
            newWidth = size.Width
            newHeight = size.Height
        End If
        ' The result is a new bitmap for the caller to own; the source image is only drawn from.
        Dim newImage As Image = New Bitmap(newWidth, newHeight)
        Using graphicsHandle As Graphics = Graphics.FromImage(newImage)
            graphicsHandle.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            graphicsHandle.DrawImage(image, 0, 0, newWidth, newHeight)
        End Using

        Return newImage

    End Function

    ' Bildtext speichern
    Private Sub SaveImageCaption(ByVal strConn As String, ByVal lngPersonnr As Long, ByVal strFile As String, ByVal strImageCaption As String)

        If String.IsNullOrEmpty(strConn) Then Exit Sub

        Dim conn As New OleDbConnection
        conn.ConnectionString = strConn
        Try
            conn.Open()
            If conn.State = ConnectionState.Open Then
                Dim cmd As New OleDbCommand
                cmd.Connection = conn
                ' The caption and path bind by position to the two placeholders, so the
                ' AddWithValue calls below follow the same order.
                cmd.CommandText = "UPDATE Images SET ImageCaption = ?" & _
                                  " WHERE IndividualID = " & lngPersonnr.ToString & " AND ImageFile = ?"
                ' A Nothing caption or path is sent as an empty string; unlike AddImage, an empty
                ' caption is saved here as empty text, not as null.
                cmd.Parameters.AddWithValue("@ImageCaption", If(strImageCaption, ""))
                cmd.Parameters.AddWithValue("@ImageFile", If(strFile, ""))
                cmd.ExecuteNonQuery()
                cmd.Dispose()
                conn.Close()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SaveImageCaption")
        End Try
        conn.Dispose()

    End Sub

End Class
