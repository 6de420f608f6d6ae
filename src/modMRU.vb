''' <summary>
''' Keeps a list of up to four recently used file paths in the MRU setting and mirrors it into four
''' menu items and a separator on frmMain. UpdateMRU puts a new path at the front of the list and
''' then refreshes the menu, and GetMRU refreshes the menu from the saved list only when the setting
''' holds a collection. Paths already in the list stay where they are.
''' </summary>
Module modMRU
    Public Sub GetMRU()

        If My.Settings.MRU IsNot Nothing Then
            ListMRU()
        End If

    End Sub
    ''' <summary>
    ''' A linear scan that stops at the first equal entry; it is only called after UpdateMRU has
    ''' checked that MRU is not Nothing.
    ''' </summary>
    Private Function ItemExist(ByVal strFile As String) As Boolean
        ItemExist = False
        For i = 0 To My.Settings.MRU.Count - 1
            If My.Settings.MRU(i) = strFile Then
                ItemExist = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' All four items are hidden first so that slots left from an earlier, longer list disappear;
    ''' entry i fills item i+1, and entries past the fourth fall into Case Else and are not shown.
    ''' </summary>
    Private Sub ListMRU()
        frmMain.mnuSeparator.Visible = True

        frmMain.mnuMRU1.Visible = False
        frmMain.mnuMRU2.Visible = False
        frmMain.mnuMRU3.Visible = False
        frmMain.mnuMRU4.Visible = False

        For i = 0 To My.Settings.MRU.Count - 1

            Select Case i
                Case 0
                    frmMain.mnuMRU1.Visible = True
                    frmMain.mnuMRU1.Text = My.Settings.MRU(i)
                Case 1
                    frmMain.mnuMRU2.Visible = True
                    frmMain.mnuMRU2.Text = My.Settings.MRU(i)
                Case 2
                    frmMain.mnuMRU3.Visible = True
                    frmMain.mnuMRU3.Text = My.Settings.MRU(i)
                Case 3
                    frmMain.mnuMRU4.Visible = True
                    frmMain.mnuMRU4.Text = My.Settings.MRU(i)
                Case Else

            End Select
        Next

    End Sub
    ''' <summary>
    ''' A path that is already listed is not moved; only new paths are added, always at index 0.
    ''' </summary>
    Public Sub UpdateMRU(ByVal strFile As String)

        If My.Settings.MRU Is Nothing Then
            My.Settings.MRU = New System.Collections.Specialized.StringCollection
            My.Settings.MRU.Add(strFile)
        Else
            If Not ItemExist(strFile) Then
                ' With four entries each one moves down a slot from the end, dropping the oldest:
                ' [A, B, C, D] plus E gives [E, A, B, C].
                If My.Settings.MRU.Count = 4 Then
                    For i = My.Settings.MRU.Count - 1 To 0 Step -1
                        If i = 0 Then
                            My.Settings.MRU(i) = strFile
                        Else
                            My.Settings.MRU(i) = My.Settings.MRU(i - 1)
                        End If

                    Next
                Else
                    ' The newest file goes first, as when the list is full.
                    My.Settings.MRU.Insert(0, strFile)
                End If
            End If
        End If
        ' The menu is refreshed on every call, including when the path was already in the list.
        ListMRU()
    End Sub
End Module
