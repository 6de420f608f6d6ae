' Imports genealogy data into Jet (.mdb) databases in one of two ways: it converts an older
' database chosen in lblDatabase in place to the current schema, or it reads a GEDCOM file into a
' new or the currently open database. The browse buttons and radio buttons set the labels and
' options, and each change runs CheckFields, which decides whether btnStart is enabled.
' btnStart_Click hands a database to ConvertDatabase, which runs a fixed chain of schema and data
' steps. Each step opens its own OleDb connection on the same connection string and reports its
' own error in a message box, but an error does not stop the chain. The order of the steps
' matters, because each step addresses tables and columns by the names that earlier steps leave
' behind.
Imports Genealogen.modGeneral
Imports Genealogen.modGedcom
Imports Genealogen.modDatabase
Imports System.IO
Imports System.Threading
Imports System.Data.OleDb

''' <summary>
''' The form keeps no fields of its own. The chosen paths live in lblDatabase.Text and lblFile.Text,
''' and CheckFields and btnStart_Click test whether those labels are empty.
''' </summary>
Public Class frmImport

#Region "Constructors and Destructors"

    ''' <summary>
    ''' Lets the user pick the database to convert. It accepts both .ddb and .mdb files, and
    ''' ConvertDatabase opens either one through the same Jet provider string.
    ''' </summary>
    Private Sub btnBrowseAnarkiv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseAnarkiv.Click
        Dim dlg As OpenFileDialog = New OpenFileDialog

        dlg.Multiselect = False
        dlg.Title = "Konvertera Anarkiv databas"
        dlg.Filter = "Anarkiv databas|*.ddb;*.mdb"
        dlg.ShowDialog()
        ' A cancelled dialog leaves FileName empty, so the label keeps its previous path. Setting
        ' the label raises lblDatabase_TextChanged, which runs CheckFields.
        If Len(dlg.FileName) > 0 Then lblDatabase.Text = dlg.FileName
        dlg = Nothing
    End Sub

    ''' <summary>
    ''' Lets the user pick the GEDCOM file. Storing it in lblFile triggers CheckFields through
    ''' lblFile_TextChanged.
    ''' </summary>
    Private Sub btnBrowseGedcom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseGedcom.Click
        Dim dlg As OpenFileDialog = New OpenFileDialog

        dlg.Multiselect = False
        dlg.Title = "Importera GEDCOM-fil"
        dlg.Filter = "GEDCOM-fil|*.ged"
        dlg.ShowDialog()
        If Len(dlg.FileName) > 0 Then lblFile.Text = dlg.FileName
        dlg = Nothing
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Close before Dispose: under Mono a modal dialog disposed before Close leaves its owner disabled.
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the chosen import on the UI thread. DoEvents calls keep the status label repainting,
    ''' but the form stays busy until the work returns.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        'Appearance.
        Cursor = Cursors.WaitCursor
        ' The button stays disabled after a finished run. Only the "No" branch below re-enables it
        ' directly; otherwise the next label or radio change re-enables it through CheckFields.
        btnStart.Enabled = False
        Application.DoEvents()
        'Convert old database.
        If rbImportAnarkiv.Checked Then
            ' An empty path skips the conversion silently, and the cursor is still reset at the
            ' end.
            If Len(lblDatabase.Text) > 0 Then
                'Convert database.
                ConvertDatabase(lblDatabase.Text)
                'Set parameters.
                frmMain.ssMain.Items(0).Text = lblDatabase.Text
                ' This runs after ConvertDatabase has stored the converted path in
                ' My.Settings.Database. The main form then reloads its tree from the converted
                ' file.
                frmMain.strConn = GetConnectionString(True)
                'Get proband and load tree.
                frmMain.GetProband(GetStartUp(frmMain.strConn), True)
            End If
            'Read Gedcom file.
        ElseIf rbImportGedcom.Checked Then
            If Len(lblFile.Text) > 0 Then
                Dim strFile As String = ""
                'New database.
                If rbImportToNewDatabase.Checked Then
                    ' The new database is named after the GEDCOM file and placed in the startup
                    ' folder. For example, "C:\data\family.ged" becomes StartupPath &
                    ' "\family.mdb".
                    strFile = Application.StartupPath & "\" & Path.GetFileNameWithoutExtension(lblFile.Text) & ".mdb"
                    If File.Exists(strFile) Then
                        ' Answering Yes deletes the old file so that CreateDatabase can build a
                        ' fresh one under the same name.
                        If MsgBox(strFile & " finns redan. Vill du skriva över databasen?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "btnStart_Click") = MsgBoxResult.Yes Then
                            File.Delete(strFile)
                        Else
                            ' No keeps the existing database; nothing is imported.
                            Cursor = Cursors.Default : btnStart.Enabled = True
                            Exit Sub
                        End If
                    End If
                    ' The file is created empty before ImportGedcom fills it, so the import always
                    ' writes to an existing database.
                    CreateDatabase(strFile, 5, True)
                    'Open database.
                ElseIf rbImportToOpenDatabase.Checked Then
                    ' Imports into whichever database My.Settings.Database names. ConvertDatabase
                    ' also writes that setting.
                    strFile = My.Settings.Database
                End If
                'Start import.
                ImportGedcom(lblFile.Text, strFile)
            End If
        End If

        ' Restores the cursor on every path that reaches the end, whether or not anything was
        ' imported.
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Starts with empty paths and status, so btnStart begins disabled until CheckFields sees a
    ''' path.
    ''' </summary>
    Private Sub frmImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Importera"
        lblDatabase.Text = ""
        lblFile.Text = ""
        lblStatus.Text = ""
        ' When bolAnarkiv is False, the conversion option and its browse button and label are
        ' hidden. Only the GEDCOM import can then be chosen.
        rbImportAnarkiv.Visible = bolAnarkiv
        btnBrowseAnarkiv.Visible = bolAnarkiv
        lblDatabase.Visible = bolAnarkiv
    End Sub

    Private Sub frmImport_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Enforces a minimum size of 518 by 370 pixels by snapping back any smaller resize.
        If Me.Width < 518 Then Me.Width = 518
        If Me.Height < 370 Then Me.Height = 370
    End Sub

    ''' <summary>
    ''' Any change to the database path re-evaluates which buttons are usable.
    ''' </summary>
    Private Sub lblDatabase_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDatabase.TextChanged
        CheckFields()
    End Sub

    ''' <summary>
    ''' Any change to the GEDCOM path re-evaluates which buttons are usable.
    ''' </summary>
    Private Sub lblFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblFile.TextChanged
        CheckFields()
    End Sub

    Private Sub rbImportAnarkiv_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbImportAnarkiv.CheckedChanged
        ' Switching to conversion clears the GEDCOM path but keeps lblDatabase, so a previously
        ' chosen database still enables btnStart.
        lblFile.Text = ""
        CheckFields()
    End Sub

    Private Sub rbImportGedcom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbImportGedcom.CheckedChanged
        lblFile.Text = ""
        ' The GEDCOM target options in pnlGedcom are shown only while GEDCOM import is selected.
        pnlGedcom.Visible = rbImportGedcom.Checked
        CheckFields()
    End Sub

    Private Sub rbImportToNewDatabase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbImportToNewDatabase.CheckedChanged
        CheckFields()
    End Sub

    Private Sub rbImportToOpenDatabase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbImportToOpenDatabase.CheckedChanged
        CheckFields()
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Adds the Occupation and Title columns to Personer and the divorce and engagement columns to
    ''' Vigslar. These run before the tables are renamed, so the Swedish names are used. If any
    ''' ALTER fails, for example because the column already exists, the statements after it are
    ''' skipped. The message box reports the error and the conversion continues.
    ''' </summary>
    Private Sub AddColumns(ByVal strConn As String)
        If Len(strConn) > 0 Then
            Dim cnn As New OleDbConnection
            cnn.ConnectionString = strConn
            Try
                cnn.Open()
                If cnn.State = ConnectionState.Open Then
                    Dim cmdCom As New OleDbCommand
                    cmdCom.Connection = cnn
                    cmdCom.CommandText = "ALTER TABLE Personer ADD COLUMN Occupation nvarchar(100) WITH Compression"
                    cmdCom.ExecuteNonQuery()
                    cmdCom.CommandText = "ALTER TABLE Personer ADD COLUMN Title nvarchar(100) WITH Compression"
                    cmdCom.ExecuteNonQuery()
                    ' Only DivorceDate is checked beforehand. It is skipped if present so that the
                    ' two engagement columns after it can still be added.
                    If Not ColumnExist(strConn, "Vigslar", "DivorceDate") Then
                        cmdCom.CommandText = "ALTER TABLE Vigslar ADD COLUMN DivorceDate nvarchar(25) WITH Compression"
                        cmdCom.ExecuteNonQuery()
                    End If
                    cmdCom.CommandText = "ALTER TABLE Vigslar ADD COLUMN EngagementDate nvarchar(20) WITH Compression"
                    cmdCom.ExecuteNonQuery()
                    cmdCom.CommandText = "ALTER TABLE Vigslar ADD COLUMN EngagementPlace nvarchar(200) WITH Compression"
                    cmdCom.ExecuteNonQuery()
                    cmdCom.Dispose()
                    cnn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddColumns")
            End Try
            cnn.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Creates a primary-key index named PrimaryKey on one column. For ("Individuals",
    ''' "IndividualID") it runs CREATE INDEX [PrimaryKey] ON Individuals ([IndividualID]) WITH
    ''' Primary. It fails, with a message, if the table already has a primary key or the column
    ''' holds duplicate values.
    ''' </summary>
    Private Sub AddPrimaryKey(ByVal strConn As String, ByVal strTable As String, ByVal strColumn As String)
        If Len(strConn) > 0 Then
            Dim cnn As New OleDbConnection
            cnn.ConnectionString = strConn
            Try
                cnn.Open()
                If cnn.State = ConnectionState.Open Then
                    Dim cmdCom As New OleDbCommand
                    cmdCom.Connection = cnn
                    cmdCom.CommandText = "CREATE INDEX [PrimaryKey] ON " & strTable & " ([" & strColumn & "]) WITH Primary"
                    cmdCom.ExecuteNonQuery()
                    cmdCom.Dispose()
                    cnn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "AddPrimaryKey")
            End Try
            cnn.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Rewrites every row of Individuals whose Gender equals strOldSymbol to strNewSymbol. It needs
    ''' the table to be named Individuals already, so it runs only after Personer has been renamed.
    ''' </summary>
    Private Sub ChangeGenderSymbol(ByVal strConn As String, ByVal strOldSymbol As String, ByVal strNewSymbol As String)
        If Len(strConn) > 0 Then
            Dim cnn As New OleDbConnection
            cnn.ConnectionString = strConn
            Try
                cnn.Open()
                If cnn.State = ConnectionState.Open Then
                    Dim cmdCom As New OleDbCommand
                    cmdCom.Connection = cnn
                    cmdCom.CommandText = "UPDATE Individuals SET Gender = '" & strNewSymbol & "' WHERE Gender = '" & strOldSymbol & "'"
                    cmdCom.ExecuteNonQuery()
                    cmdCom.Dispose()
                    cnn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ChangeGenderSymbol")
            End Try
            cnn.Dispose()
        End If
    End Sub

    Private Sub CheckFields()
        btnBrowseAnarkiv.Enabled = rbImportAnarkiv.Checked
        btnBrowseGedcom.Enabled = rbImportGedcom.Checked
        ' Enables Start when any path is set and the mode is complete. For example, with GEDCOM
        ' selected, a file chosen, and neither target option checked, the button stays disabled.
        ' With conversion selected, a database path alone is enough.
        btnStart.Enabled = (Len(lblFile.Text) > 0 Or Len(lblDatabase.Text) > 0) And (rbImportAnarkiv.Checked Or (rbImportGedcom.Checked And (rbImportToNewDatabase.Checked Or rbImportToOpenDatabase.Checked)))
    End Sub

    ''' <summary>
    ''' Empties the Settings table but carries the start proband over. It reads the value with
    ''' GetStartUp before the DELETE and writes it back afterwards. A value of 0 or less is not
    ''' written back, so Settings is left empty in that case.
    ''' </summary>
    Private Sub ClearSettings(ByVal strConn As String)
        If Len(strConn) > 0 Then
            'Get settings.
            Dim lProband As Integer = CInt(GetStartUp(strConn))
            'Empty settings.
            Dim cnn As New OleDbConnection
            cnn.ConnectionString = strConn
            Try
                cnn.Open()
                If cnn.State = ConnectionState.Open Then
                    Dim cmdCom As New OleDbCommand
                    cmdCom.Connection = cnn
                    ' This runs after Inställningar has been renamed to Settings, or after
                    ' Settings has been created.
                    cmdCom.CommandText = "DELETE FROM [Settings]"
                    cmdCom.ExecuteNonQuery()
                    cmdCom.Dispose()
                    cnn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ClearTable")
            End Try
            cnn.Dispose()
            'Set start proband.
            If lProband > 0 Then SetStartUp(strConn, lProband)
        End If
    End Sub

    ''' <summary>
    ''' Compacts the database into a sibling file, then replaces the original with it. GC.Collect
    ''' runs first, before the engine opens the file.
    ''' </summary>
    Private Sub CompressDatabase(ByVal strDatabase As String)
        GC.Collect()
        Dim InstJet As New JRO.JetEngine
        Dim strProv As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strDatabase
        ' The compacted copy gets the full original path plus ".new.mdb". For example,
        ' "C:\db\tree.mdb" is written to "C:\db\tree.mdb.new.mdb".
        Dim strNew As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strDatabase & ".new.mdb"
        Try
            InstJet.CompactDatabase(strProv, strNew)
            Application.DoEvents()
            ' The original is deleted only after the compacted copy exists. If compaction throws,
            ' the uncompacted original stays in place.
            If System.IO.File.Exists(strDatabase & ".new.mdb") Then
                'Delete database.
                File.Delete(strDatabase)
                Application.DoEvents()
                'Rename database.
                My.Computer.FileSystem.RenameFile(strDatabase & ".new.mdb", My.Computer.FileSystem.GetName(strDatabase))
                Application.DoEvents()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CompressDatabase")
        End Try
    End Sub

    ''' <summary>
    ''' Converts the selected database in place through a fixed sequence of steps, updating
    ''' lblStatus before each one. No step stops the sequence when an earlier step fails; each step
    ''' only shows its own message.
    ''' </summary>
    Private Sub ConvertDatabase(ByVal strInputFile As String)
        ' All steps share this connection string and open separate connections. Every helper
        ' treats an empty string as "do nothing".
        Dim strConn As String = "Provider= Microsoft.Jet.OLEDB.4.0;Data source=" & strInputFile
        'Add columns.
        lblStatus.Text = "Lägger till kolumner..."
        Application.DoEvents()
        AddColumns(strConn)
        'Modify columns.
        lblStatus.Text = "Modifierar kolumner..."
        Application.DoEvents()
        ' The place columns are widened to 200 characters before MergeLocations writes address and
        ' parish combined into them.
        ModifyColumns(strConn)
        'Merge locations to single column.
        If MergeLocations(strConn) Then
            'Delete columns.
            lblStatus.Text = "Optimerar kolumner..."
            Application.DoEvents()
            ' This runs only when MergeLocations succeeded. Otherwise Adress and DödAdress are
            ' kept, so the data that was not merged is not lost.
            DeleteColumns(strConn)
            'Rename columns.
            RenameColumns(strConn)
        End If
        'Add new tables.
        lblStatus.Text = "Lägger till tabeller..."
        Application.DoEvents()
        Thread.Sleep(1000)
        ' Each missing auxiliary table is created. Tables that already exist are left untouched,
        ' so a second run does not fail here.
        Dim strNewTables As String() = {"Residences", "Sources", "Tags", "TagsIndividuals"}
        For Each strTable As String In strNewTables
            If Not TableExists(strConn, strTable) Then
                CreateTable(strConn, strTable)
            End If
        Next
        'Get occupations.
        lblStatus.Text = "Hämtar yrken..."
        Application.DoEvents()
        Thread.Sleep(500)
        ' Occupations and titles are pulled out of Notis before ConvertNotes copies the remaining
        ' notes and drops Notis. Running them afterwards would find no table.
        GetOccupations(strConn)
        'Get titles.
        lblStatus.Text = "Hämtar titlar..."
        Application.DoEvents()
        Thread.Sleep(500)
        GetTitles(strConn)
        'Convert notes to single column.
        lblStatus.Text = "Konverterar notiser..."
        Application.DoEvents()
        Thread.Sleep(500)
        ' This runs while the notes table is still named Löptext with its Personnr key. The
        ' RenameColumn after it renames Personnr to IndividualID, and only then is Löptext renamed
        ' to Notes.
        ConvertNotes(strConn)
        'Rename columns.
        RenameColumn(strConn, "Löptext", "Personnr", "IndividualID")
        'Rename tables.
        lblStatus.Text = "Döper om tabeller..."
        Application.DoEvents()
        Thread.Sleep(500)
        ' The pattern for each table is to rename it when it exists and create an empty one under
        ' the new name when it does not, so the later steps find a full table set.
        If TableExists(strConn, "Antavla") Then
            RenameTable(strConn, "Antavla", "Lineage")
        Else
            CreateTable(strConn, "Lineage")
        End If
        ' Barn is renamed without a check. If it is missing, RenameTable shows an error and no
        ' Children table is created, so ModifyDataTypes and CreateIndexes report errors on
        ' Children later.
        RenameTable(strConn, "Barn", "Children")
        If TableExists(strConn, "Bilder") Then
            RenameTable(strConn, "Bilder", "Images")
        Else
            CreateTable(strConn, "Images")
        End If
        If TableExists(strConn, "Familjer") Then
            RenameTable(strConn, "Familjer", "Families")
        Else
            CreateTable(strConn, "Families")
        End If
        If TableExists(strConn, "Hemman") Then
            RenameTable(strConn, "Hemman", "Homesteads")
        End If
        If TableExists(strConn, "Inställningar") Then
            RenameTable(strConn, "Inställningar", "Settings")
        Else
            CreateTable(strConn, "Settings")
        End If
        If TableExists(strConn, "Löptext") Then
            RenameTable(strConn, "Löptext", "Notes")
        Else
            CreateTable(strConn, "Notes")
        End If
        If TableExists(strConn, "Personer") Then
            RenameTable(strConn, "Personer", "Individuals")
        End If
        ' This must follow the Personer-to-Individuals rename, because ChangeGenderSymbol updates
        ' Individuals.
        ChangeGenderSymbol(strConn, "Q", "F")
        If TableExists(strConn, "Soldater") Then
            RenameTable(strConn, "Soldater", "Soldiers")
        End If
        If TableExists(strConn, "Vigslar") Then
            RenameTable(strConn, "Vigslar", "Marriages")
        Else
            CreateTable(strConn, "Marriages")
        End If
        If TableExists(strConn, "Vigtext") Then
            RenameTable(strConn, "Vigtext", "MarriageNotes")
        Else
            CreateTable(strConn, "MarriageNotes")
        End If
        'Delete tables.
        lblStatus.Text = "Raderar tabeller..."
        Application.DoEvents()
        Thread.Sleep(500)
        ' Only the listed tables that are empty are dropped. A non-empty Memo, for instance,
        ' survives and is later retyped by ModifyDataTypes.
        DeleteAnarkivTables(strConn)
        'Add new primary keys.
        lblStatus.Text = "Lägger till index..."
        Application.DoEvents()
        Thread.Sleep(500)
        ' The table copy made by RenameTable carries rows, not keys, so Individuals gets its
        ' primary key again here.
        AddPrimaryKey(strConn, "Individuals", "IndividualID")
        'Clear settings table.
        lblStatus.Text = "Importerar inställningar..."
        Application.DoEvents()
        Thread.Sleep(500)
        ClearSettings(strConn)
        'Reorganize sources.
        lblStatus.Text = "Konverterar källor..."
        Application.DoEvents()
        Thread.Sleep(500)
        ReorganizeSources(strConn)
        'Modify data types.
        lblStatus.Text = "Modifierar datatyper..."
        Application.DoEvents()
        Thread.Sleep(500)
        ModifyDataTypes(strConn)
        'Create indexes.
        lblStatus.Text = "Skapar index..."
        Application.DoEvents()
        Thread.Sleep(500)
        CreateIndexes(strConn)
        'Compress database.
        lblStatus.Text = "Komprimerar databas..."
        Application.DoEvents()
        Thread.Sleep(500)
        ' Compaction uses the file path, not the connection string, and it comes after every
        ' connection in the sequence has been disposed.
        CompressDatabase(strInputFile)
        Application.DoEvents()
        'Set settings.
        My.Settings.Database = strInputFile
        ' The converted file becomes the current database and is saved to Settings.xml and the MRU
        ' list, so btnStart_Click can reload it through frmMain.
        WriteXML(My.Application.Info.DirectoryPath & "\Settings.xml")
        'Update Mru list.
        UpdateMRU(strInputFile)
        'Update status.
        lblStatus.Text = "Klar"
    End Sub

    ''' <summary>
    ''' Moves every row of Notis into the running-text table Löptext, keyed by person. Rows whose
    ''' person already has text are appended after a blank line, and the others are inserted. Notis
    ''' is dropped afterwards, so this must run after GetOccupations and GetTitles. Any failure
    ''' leaves Notis in place and shows the message.
    ''' </summary>
    Private Sub ConvertNotes(ByVal strConn As String)
        If Len(strConn) > 0 Then
            Dim cnn As New OleDbConnection
            cnn.ConnectionString = strConn
            Try
                cnn.Open()
                If cnn.State = ConnectionState.Open Then
                    Dim cmdCom As New OleDbCommand
                    cmdCom.Connection = cnn
                    cmdCom.CommandText = "SELECT * FROM Notis"
                    Dim tblTemp As New DataTable
                    tblTemp.Columns.Add("Personnr")
                    tblTemp.Columns.Add("Notis")
                    Dim adp As New OleDbDataAdapter(cmdCom)
                    adp.Fill(tblTemp)
                    'Check for "Notis" or "TextFält" column.
                    Dim strColumn As String = "Notis"
                    ' Some databases keep the note text in TextFält instead of Notis. The column
                    ' that exists is used for every row.
                    If Not ColumnExist(strConn, "Notis", "Notis") Then strColumn = "TextFält"
                    'Traverse table and update or insert text.
                    For Each rwNote As DataRow In tblTemp.Rows
                        cmdCom.Parameters.Clear()
                        ' The check runs on the same open connection before each row. When a
                        ' person has three Notis rows, the first is inserted and the next two are
                        ' appended, giving "a" & vbCrLf & vbCrLf & "b" & vbCrLf & vbCrLf & "c".
                        If TextExists(cnn, rwNote("IndividualID")) Then
                            cmdCom.CommandText = "UPDATE Löptext SET Description = Description + ? WHERE Personnr = " & rwNote("IndividualID")
                            ' The text is passed as a LongVarWChar parameter, so long memo text
                            ' and quotes in it go through without literal escaping.
                            cmdCom.Parameters.Add("@Description", OleDbType.LongVarWChar).Value = vbCrLf & vbCrLf & rwNote(strColumn).ToString
                        Else
                            cmdCom.CommandText = "INSERT INTO Löptext (Personnr, Description) VALUES (" & rwNote("IndividualID") & ", ?)"
                            cmdCom.Parameters.Add("@Description", OleDbType.LongVarWChar).Value = rwNote(strColumn).ToString
                        End If
                        cmdCom.ExecuteNonQuery()
                    Next
                    cmdCom.Parameters.Clear()
                    'Delete table.
                    cmdCom.CommandText = "DROP TABLE Notis"
                    cmdCom.ExecuteNonQuery()
                    tblTemp.Dispose()
                    adp.Dispose()
                    cmdCom.Dispose()
                    cnn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ConvertNotes")
            End Try
            cnn.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Adds non-unique indexes on IndividualID to Children and Families. This runs after
    ''' ModifyDataTypes has changed those columns to double.
    ''' </summary>
    Private Sub CreateIndexes(ByVal strConn As String)
        If Len(strConn) > 0 Then
            Dim cnn As New OleDb.OleDbConnection
            cnn.ConnectionString = strConn
            Try
                cnn.Open()
                If cnn.State = ConnectionState.Open Then
                    Dim cmdCom As New OleDb.OleDbCommand
                    cmdCom.Connection = cnn
                    'Create indexes.
                    cmdCom.CommandText = "CREATE INDEX ChildrenIndividualIndex ON [Children] (IndividualID)"
                    cmdCom.ExecuteNonQuery()
                    cmdCom.CommandText = "CREATE INDEX FamiliesIndividualIndex ON [Families] (IndividualID)"
                    cmdCom.ExecuteNonQuery()
                    cmdCom.Dispose()
                    cnn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CreateIndexes")
            End Try
            cnn.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Removes the tables that are not carried over, but only when they hold no rows, so no data is
    ''' discarded. IsTableEmpty reuses the already open connection.
    ''' </summary>
    Private Sub DeleteAnarkivTables(ByVal strConn As String)
        If Len(strConn) > 0 Then
            Dim strTables() As String = {"Faddrar", "Memo", "Referens", "Reftext"}
            Dim cnn As New OleDbConnection
            cnn.ConnectionString = strConn
            Try
                cnn.Open()
                If cnn.State = ConnectionState.Open Then
                    Dim cmdCom As New OleDbCommand
                    cmdCom.Connection = cnn
                    For Each strTable As String In strTables
                        ' AndAlso keeps IsTableEmpty from querying a table that does not exist.
                        If TableExists(strConn, strTable) AndAlso IsTableEmpty(cnn, strTable) Then
                            cmdCom.CommandText = "DROP TABLE [" & strTable & "]"
                            cmdCom.ExecuteNonQuery()
                        End If
                    Next
                    cmdCom.Dispose()
                    cnn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "DeleteAnarkivTables")
            End Try
            cnn.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Drops the separate address columns after MergeLocations has folded them into Församling and
    ''' DödFörsamling. Errors are ignored, so a missing column does not raise a message. A failed
    ''' first DROP also skips the second one.
    ''' </summary>
    Private Sub DeleteColumns(ByVal strConn As String)
        If Len(strConn) > 0 Then
            Dim cnn As New OleDbConnection
            cnn.ConnectionString = strConn
            Try
                cnn.Open()
                If cnn.State = ConnectionState.Open Then
                    Dim cmdCom As New OleDbCommand
                    cmdCom.Connection = cnn
                    cmdCom.CommandText = "ALTER TABLE Personer DROP COLUMN Adress"
                    cmdCom.ExecuteNonQuery()
                    cmdCom.CommandText = "ALTER TABLE Personer DROP COLUMN DödAdress"
                    cmdCom.ExecuteNonQuery()
                    cmdCom.Dispose()
                    cnn.Close()
                End If
            Catch ex As Exception
            End Try
            cnn.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Pulls occupations out of notes that begin with "Yrke:". The text after the first colon is
    ''' trimmed and written to Personer.Occupation, and those note rows are deleted.
    ''' </summary>
    Private Sub GetOccupations(ByVal strConn As String)
        If Len(strConn) > 0 Then
            Dim cnn As New OleDbConnection
            cnn.ConnectionString = strConn
            Try
                cnn.Open()
                If cnn.State = ConnectionState.Open Then
                    Dim cmdCom As New OleDbCommand
                    cmdCom.Connection = cnn
                    'Get table.
                    Dim strColumn As String = "Notis"
                    If Not ColumnExist(strConn, "Notis", "Notis") Then strColumn = "TextFält"
                    ' Mid from one past the first colon gives the rest of the note. For example,
                    ' "Yrke: smed" gives "smed". LIKE 'Yrke:%' matches only notes that start with
                    ' that prefix.
                    cmdCom.CommandText = "SELECT IndividualID, TRIM(Mid(" & strColumn & ", Instr(" & strColumn & ", ':') + 1)) AS Yrke FROM Notis WHERE " & strColumn & " LIKE 'Yrke:%'"
                    Dim tblTemp As New DataTable
                    tblTemp.Columns.Add("Personnr")
                    tblTemp.Columns.Add("Yrke")
                    Dim adp As New OleDbDataAdapter(cmdCom)
                    adp.Fill(tblTemp)
                    'Traverse table and update occupation and delete text.
                    For Each rwNote As DataRow In tblTemp.Rows
                        cmdCom.Parameters.Clear()
                        ' The occupation goes in as a parameter, while IndividualID is placed into
                        ' the SQL text. If a person has several Yrke rows, each one updates
                        ' Occupation in turn, so the last row read wins.
                        cmdCom.CommandText = "UPDATE Personer SET Occupation = ? WHERE IndividualID = " & rwNote("IndividualID")
                        cmdCom.Parameters.AddWithValue("@Occupation", rwNote("Yrke").ToString)
                        cmdCom.ExecuteNonQuery()
                        cmdCom.Parameters.Clear()
                        ' The first delete for a person removes all of that person's Yrke rows.
                        ' Later iterations for the same person delete nothing.
                        cmdCom.CommandText = "DELETE FROM Notis WHERE " & strColumn & " LIKE 'Yrke:%' AND IndividualID = " & rwNote("IndividualID")
                        cmdCom.ExecuteNonQuery()
                    Next
                    'Org stuff.
                    tblTemp.Dispose()
                    adp.Dispose()
                    cmdCom.Dispose()
                    cnn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetOccupations")
            End Try
            cnn.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Does the same as GetOccupations for notes beginning with "Titel:". It writes the trimmed
    ''' text after the first colon to Personer.Title and deletes those note rows.
    ''' </summary>
    Private Sub GetTitles(ByVal strConn As String)
        If Len(strConn) > 0 Then
            Dim cnn As New OleDbConnection
            cnn.ConnectionString = strConn
            Try
                cnn.Open()
                If cnn.State = ConnectionState.Open Then
                    Dim cmdCom As New OleDbCommand
                    cmdCom.Connection = cnn
                    'Get table.
                    Dim strColumn As String = "Notis"
                    If Not ColumnExist(strConn, "Notis", "Notis") Then strColumn = "TextFält"
                    ' For example, "Titel: bonde" yields "bonde". Only notes starting with
                    ' "Titel:" are selected.
                    cmdCom.CommandText = "SELECT IndividualID, TRIM(Mid(" & strColumn & ", Instr(" & strColumn & ", ':') + 1)) AS Titel FROM Notis WHERE " & strColumn & " LIKE 'Titel:%'"
                    Dim tblTemp As New DataTable
                    tblTemp.Columns.Add("Personnr")
                    tblTemp.Columns.Add("Titel")
                    Dim adp As New OleDbDataAdapter(cmdCom)
                    adp.Fill(tblTemp)
                    'Traverse table and update title and delete text.
                    For Each rwNote As DataRow In tblTemp.Rows
                        cmdCom.Parameters.Clear()
                        cmdCom.CommandText = "UPDATE Personer SET Title = ? WHERE IndividualID = " & rwNote("IndividualID")
                        cmdCom.Parameters.AddWithValue("@Title", rwNote("Titel").ToString)
                        cmdCom.ExecuteNonQuery()
                        cmdCom.Parameters.Clear()
                        cmdCom.CommandText = "DELETE FROM Notis WHERE " & strColumn & " LIKE 'Titel:%' AND IndividualID = " & rwNote("IndividualID")
                        cmdCom.ExecuteNonQuery()
                    Next
                    'Org stuff.
                    tblTemp.Dispose()
                    adp.Dispose()
                    cmdCom.Dispose()
                    cnn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GetOccupations")
            End Try
            cnn.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Reports whether a table has no rows, using a caller-owned open connection that it does not
    ''' close. On a closed connection it returns False, so DeleteAnarkivTables keeps the table.
    ''' </summary>
    Private Function IsTableEmpty(ByRef conn As OleDbConnection, ByVal strTable As String) As Boolean
        IsTableEmpty = False
        If conn.State = ConnectionState.Open Then
            Dim cmdCom As New OleDbCommand
            cmdCom.Connection = conn
            cmdCom.CommandText = "SELECT * FROM [" & strTable & "]"
            Dim reader As OleDbDataReader = cmdCom.ExecuteReader()
            If Not reader.IsClosed Then
                ' HasRows is read without fetching any row, so even a large table costs one query.
                IsTableEmpty = Not reader.HasRows
                reader.Close()
            End If
            cmdCom.Dispose()
        End If
    End Function

    ''' <summary>
    ''' Combines address and parish into a single place string, for birth and death separately. It
    ''' reads all persons first, then writes each one back on a second connection. Returns False if
    ''' either pass throws; ConvertDatabase then keeps the address columns.
    ''' </summary>
    Private Function MergeLocations(ByVal strConn As String) As Boolean
        MergeLocations = True
        If Len(strConn) > 0 Then
            Dim tblTemp As New DataTable
            'Read table.
            Dim cnn As New OleDbConnection
            cnn.ConnectionString = strConn
            Try
                cnn.Open()
                If cnn.State = ConnectionState.Open Then
                    Dim cmdCom As New OleDbCommand
                    cmdCom.Connection = cnn
                    ' Switch picks the first true case. Both fields null gives '', only the parish
                    ' gives the parish, only the address gives the address, and both give
                    ' "address, parish". For example, Adress "Byn" and Församling "Socken" give
                    ' "Byn, Socken". Appending & '' treats null as an empty string in the length
                    ' tests.
                    cmdCom.CommandText = "SELECT Personnr, Switch (ISNULL(Adress) = true And ISNULL(Församling) = true, '', LEN(adress & '') = 0 AND LEN(församling) > 0, församling, LEN(adress) > 0 AND LEN(församling & '') = 0, adress, LEN(adress) > 0 AND LEN(församling) > 0, adress + ', ' & församling, True, '') AS Födelseplats, SWITCH (ISNULL(dödadress) = true AND ISNULL(dödförsamling) = true, '', LEN(dödadress & '') = 0 AND LEN(dödförsamling) > 0, dödförsamling, LEN(dödadress) > 0 AND LEN(dödförsamling & '') = 0, dödadress, LEN(dödadress) > 0 AND LEN(dödförsamling) > 0, dödadress & ', ' + dödförsamling, True, '') AS Dödsplats FROM Personer ORDER BY Personnr"
                    Application.DoEvents()
                    Dim adpTemp As New OleDb.OleDbDataAdapter(cmdCom)
                    adpTemp.Fill(tblTemp)
                    adpTemp.Dispose()
                    cmdCom.Dispose()
                    cnn.Close()
                End If
            Catch ex As Exception
                ' If the read fails, tblTemp stays empty. The update pass below then writes
                ' nothing but still runs.
                MergeLocations = False
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "MergeLocations")
            End Try
            cnn.Dispose()
            'Update table.
            Dim cnn2 As New OleDb.OleDbConnection
            cnn2.ConnectionString = strConn
            Try
                cnn2.Open()
                If cnn2.State = ConnectionState.Open Then
                    Dim cmdCom As New OleDbCommand
                    cmdCom.Connection = cnn2
                    For Each rwTemp As DataRow In tblTemp.Rows
                        Dim strBirth As String = "NULL"
                        Dim strDeath As String = "NULL"
                        ' An empty merged place is stored as NULL rather than ''. Single quotes
                        ' are doubled so that a place such as "St Mary's" stays inside the
                        ' literal.
                        If Len(rwTemp("Födelseplats")) > 0 Then strBirth = "'" & rwTemp("Födelseplats").ToString.Replace("'", "''") & "'"
                        If Len(rwTemp("Dödsplats")) > 0 Then strDeath = "'" & rwTemp("Dödsplats").ToString.Replace("'", "''") & "'"
                        ' The address columns are set to NULL and the merged text is placed in the
                        ' parish columns, which ModifyColumns has widened to 200 characters.
                        cmdCom.CommandText = "UPDATE Personer SET Adress = NULL, Församling = " & strBirth & ", DödAdress = NULL, DödFörsamling = " & strDeath & " WHERE Personnr = " & rwTemp("Personnr")
                        cmdCom.ExecuteNonQuery()
                        Application.DoEvents()
                    Next
                    cmdCom.Dispose()
                    cnn2.Close()
                End If
            Catch ex As Exception
                MergeLocations = False
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "MergeLocations")
            End Try
            cnn2.Dispose()
            tblTemp.Dispose()
        End If
    End Function

    ''' <summary>
    ''' Prepares the old schema before the merge. It drops any primary key on Familjer and widens
    ''' both parish columns to 200 characters.
    ''' </summary>
    Private Sub ModifyColumns(ByVal strConn As String)
        If Len(strConn) > 0 Then
            Dim cnn As New OleDbConnection
            cnn.ConnectionString = strConn
            Try
                cnn.Open()
                If cnn.State = ConnectionState.Open Then
                    Dim cmdCom As New OleDbCommand
                    cmdCom.Connection = cnn
                    'Remove old primary key if exists.
                    If HasPrimaryKey(strConn, "Familjer") Then
                        cmdCom.CommandText = "DROP INDEX PrimaryKey ON Familjer"
                        cmdCom.ExecuteNonQuery()
                    End If
                    'Increase column size.
                    cmdCom.CommandText = "ALTER TABLE [Personer] ALTER COLUMN Församling nvarchar(200)"
                    cmdCom.ExecuteNonQuery()
                    cmdCom.CommandText = "ALTER TABLE [Personer] ALTER COLUMN DödFörsamling nvarchar(200)"
                    cmdCom.ExecuteNonQuery()
                    cmdCom.Dispose()
                    cnn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ModifyColumns")
            End Try
            cnn.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Changes the person-key columns to double in the renamed tables. Children, Families and
    ''' Individuals are altered without a check, so if one of them is missing, the statements after
    ''' it are skipped. Optional tables are altered only when TableExists finds them.
    ''' </summary>
    Private Sub ModifyDataTypes(ByVal strConn As String)
        If Len(strConn) > 0 Then
            Dim cnn As New OleDbConnection
            cnn.ConnectionString = strConn
            Try
                cnn.Open()
                If cnn.State = ConnectionState.Open Then
                    Dim cmdCom As New OleDbCommand
                    cmdCom.Connection = cnn
                    'Modify data types to double.
                    cmdCom.CommandText = "ALTER TABLE [Children] ALTER COLUMN IndividualID double"
                    cmdCom.ExecuteNonQuery()
                    cmdCom.CommandText = "ALTER TABLE [Families] ALTER COLUMN IndividualID double"
                    cmdCom.ExecuteNonQuery()
                    If TableExists(strConn, "Homesteads") Then
                        cmdCom.CommandText = "ALTER TABLE [Homesteads] ALTER COLUMN IndividualID double"
                        cmdCom.ExecuteNonQuery()
                    End If
                    If TableExists(strConn, "Images") Then
                        cmdCom.CommandText = "ALTER TABLE [Images] ALTER COLUMN IndividualID double"
                        cmdCom.ExecuteNonQuery()
                    End If
                    cmdCom.CommandText = "ALTER TABLE [Individuals] ALTER COLUMN IndividualID double"
                    cmdCom.ExecuteNonQuery()
                    If TableExists(strConn, "Lineage") Then
                        cmdCom.CommandText = "ALTER TABLE [Lineage] ALTER COLUMN IndividualID double"
                        cmdCom.ExecuteNonQuery()
                    End If
                    If TableExists(strConn, "Memo") Then
                        cmdCom.CommandText = "ALTER TABLE [Memo] ALTER COLUMN Personnr double"
                        cmdCom.ExecuteNonQuery()
                    End If
                    If TableExists(strConn, "Notes") Then
                        cmdCom.CommandText = "ALTER TABLE [Notes] ALTER COLUMN IndividualID double"
                        cmdCom.ExecuteNonQuery()
                    End If
                    If TableExists(strConn, "Soldiers") Then
                        cmdCom.CommandText = "ALTER TABLE [Soldiers] ALTER COLUMN IndividualID double"
                        cmdCom.ExecuteNonQuery()
                    End If
                    cmdCom.Dispose()
                    cnn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ModifyDataTypes")
            End Try
            cnn.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Renames a column through an ADOX catalog, but only when both the table and the old column
    ''' exist. Any error is ignored without a message.
    ''' </summary>
    Private Sub RenameColumn(ByVal strConn As String, ByVal strTable As String, ByVal strColumnOld As String, ByVal strColumnNew As String)
        If Len(strConn) > 0 Then
            Try
                Dim cat As New ADOX.Catalog
                ' The catalog opens its own connection from the string, so no OleDb connection is
                ' needed here.
                cat.let_ActiveConnection(strConn)
                If TableExists(strConn, strTable) AndAlso ColumnExist(strConn, strTable, strColumnOld) Then
                    cat.Tables(strTable).Columns(strColumnOld).Name = strColumnNew
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Renames a table by copying it with SELECT INTO under the new name and then dropping the old
    ''' one. Only the rows and columns are copied.
    ''' </summary>
    Private Sub RenameTable(ByVal strConn As String, ByVal strOldName As String, ByVal strNewName As String)
        If Len(strConn) > 0 Then
            Dim cnn As New OleDbConnection
            cnn.ConnectionString = strConn
            Try
                cnn.Open()
                If cnn.State = ConnectionState.Open Then
                    Dim cmdCom As New OleDbCommand
                    cmdCom.Connection = cnn
                    'Add table.
                    cmdCom.CommandText = "SELECT * INTO [" & strNewName & "] FROM [" & strOldName & "]"
                    cmdCom.ExecuteNonQuery()
                    'Delete old table.
                    cmdCom.CommandText = "DROP TABLE [" & strOldName & "]"
                    cmdCom.ExecuteNonQuery()
                    cmdCom.Dispose()
                    cnn.Close()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "RenameTable")
            End Try
            cnn.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Tells ConvertNotes whether Löptext already has a row for a person, using the caller's open
    ''' connection. On a closed connection it returns False, which leads ConvertNotes to insert a
    ''' new row.
    ''' </summary>
    Private Function TextExists(ByVal conn As OleDbConnection, ByVal strPersonnr As String) As Boolean
        TextExists = False
        If conn.State = ConnectionState.Open Then
            'Open reader.
            Dim cmdCom As New OleDbCommand
            cmdCom.Connection = conn
            ' The id is placed unquoted into the SQL, so the value must be numeric, as the
            ' Personnr key is.
            cmdCom.CommandText = "SELECT Personnr FROM Löptext WHERE Personnr = " & strPersonnr
            Dim reader As OleDbDataReader = cmdCom.ExecuteReader()
            If Not reader.IsClosed Then
                TextExists = reader.HasRows
                reader.Close()
            End If
            cmdCom.Dispose()
        End If
    End Function

#End Region

End Class
