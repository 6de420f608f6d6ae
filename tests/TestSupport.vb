Imports Mono.Data.Sqlite
Imports System.Reflection

' The program reads and writes dates with Swedish regional settings (month names, IsDate).
<Assembly: SetCulture("sv-SE")>

''' <summary>
''' Shared test helpers: a fresh database made by the program's own CreateDatabase, plain SQL on it
''' through SQLite for seeding and checking rows, and the main window started as the program does.
''' </summary>
Friend Module TestSupport
    Friend ReadOnly Property Settings As Global.Genealogen.My.MySettings
        Get
            Return Global.Genealogen.My.MySettings.Default
        End Get
    End Property

    ''' <summary>Makes a new database with CreateDatabase and makes it the program's current one.</summary>
    Friend Function NewDatabase() As String
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "gen_" & Guid.NewGuid().ToString("N") & ".mdb")
        modDatabase.CreateDatabase(strFile, 5)
        Settings.Database = strFile
        Settings.Proband = 0
        Return strFile
    End Function

    Friend Function ConnStr(strFile As String) As String
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strFile
    End Function

    ''' <summary>Runs SQL on the database file; values go in as positional parameters.</summary>
    Friend Function Exec(strFile As String, strSql As String, ParamArray values() As Object) As Integer
        Using cn As New SqliteConnection("Data Source=" & strFile), cmd As SqliteCommand = cn.CreateCommand()
            cn.Open()
            cmd.CommandText = strSql
            For Each v In values
                cmd.Parameters.Add(New SqliteParameter With {.Value = v})
            Next
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Friend Function Scalar(strFile As String, strSql As String, ParamArray values() As Object) As Object
        Using cn As New SqliteConnection("Data Source=" & strFile), cmd As SqliteCommand = cn.CreateCommand()
            cn.Open()
            cmd.CommandText = strSql
            For Each v In values
                cmd.Parameters.Add(New SqliteParameter With {.Value = v})
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Friend Sub AddPerson(strFile As String, lngID As Long, strFirst As String, strLast As String, strGender As String, Optional strBirth As String = Nothing)
        Exec(strFile, "INSERT INTO Individuals (IndividualID, FirstName, LastName, Gender, BirthDate) VALUES (?, ?, ?, ?, ?)", lngID, strFirst, strLast, strGender, If(strBirth, CObj(DBNull.Value)))
    End Sub

    ''' <summary>Adds a family of the given parents (0 = none) with the given children.</summary>
    Friend Sub AddFamily(strFile As String, intFamily As Integer, lngFather As Long, lngMother As Long, ParamArray children() As Long)
        Dim intOrder As Integer = 1
        For Each lngParent In {lngFather, lngMother}
            If lngParent > 0 Then Exec(strFile, "INSERT INTO Families (IndividualID, SortOrder, FamilyID) VALUES (?, ?, ?)", lngParent, intOrder, intFamily)
        Next
        For i = 0 To children.Length - 1
            Exec(strFile, "INSERT INTO Children (FamilyID, SortOrder, IndividualID) VALUES (?, ?, ?)", intFamily, i + 1, children(i))
        Next
    End Sub

    Friend Sub SetStartPerson(strFile As String, lngID As Long)
        Exec(strFile, "INSERT INTO Settings (Setting, SettingValue) VALUES ('StartUp', ?)", lngID.ToString)
    End Sub

    ''' <summary>
    ''' Shows the program's main form, the default instance that MyApplication starts, so that its
    ''' Load reads Settings.xml and the database as at a real start.
    ''' </summary>
    Friend Function StartMainWindow() As frmMain
        Dim frm As frmMain = Global.Genealogen.My.MyProject.Forms.frmMain
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>
    ''' Starts the main window on strFile, at lngStart (0 = no start person), through Settings.xml as a
    ''' real start reads the last database.
    ''' </summary>
    Friend Function StartMainWindow(strFile As String, lngStart As Long) As frmMain
        If lngStart > 0 Then SetStartPerson(strFile, lngStart)
        modXML.WriteXML(Global.Genealogen.My.MyProject.Application.Info.DirectoryPath & "\Settings.xml")
        Settings.Database = ""
        Return StartMainWindow()
    End Function

    ''' <summary>Calls a form's own private method, as its handler does.</summary>
    Friend Function Run(obj As Object, strName As String, ParamArray args() As Object) As Object
        Return obj.GetType().GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(obj, args)
    End Function

    Friend Sub CloseMainWindow()
        Global.Genealogen.My.MyProject.Forms.frmMain.Close()
        Global.Genealogen.My.MyProject.Forms.frmMain = Nothing
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks a toolbar item the way the mouse does, so the strip's ItemClicked runs (only for an enabled item).</summary>
    Friend Sub ClickItem(ts As ToolStrip, strName As String)
        Dim r As Rectangle = ts.Items(strName).Bounds
        For Each strEvent In {"OnMouseMove", "OnMouseDown", "OnMouseUp"}
            Dim btn As MouseButtons = If(strEvent = "OnMouseMove", MouseButtons.None, MouseButtons.Left)
            GetType(ToolStrip).GetMethod(strEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ts, {New MouseEventArgs(btn, 1, r.Left + r.Width \ 2, r.Top + r.Height \ 2, 0)})
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>Runs act, answering each question (a text ending in "?") and each file dialog with the given button and any other message with OK; returns the messages' texts.</summary>
    Friend Function Answering(answer As DialogResult, act As Action) As List(Of String)
        Dim lstTexts As New List(Of String)
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                     If f.GetType().Name = "MessageBoxForm" AndAlso f.DialogResult = DialogResult.None Then
                                         Dim strText As String = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                                         lstTexts.Add(strText)
                                         f.DialogResult = If(strText.EndsWith("?"), answer, DialogResult.OK)
                                     ElseIf f.GetType().Name = "DialogForm" AndAlso f.Visible Then
                                         f.DialogResult = answer
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Try
            act()
        Finally
            tmr.Dispose()
        End Try
        Return lstTexts
    End Function
End Module
