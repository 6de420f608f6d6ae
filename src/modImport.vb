''' <summary>
''' Renames the Swedish-named tables and columns of a database to the names the rest of the program
''' uses, mostly English, through an ADOX catalog opened on the given connection string. Each rename
''' is guarded by TableExists, ColumnExist or a suffix lookup through GetTableEndingWith or
''' GetColumnEndingWith, all given the same connection string, so a table or column the checks do
''' not find is left as it is. Where a table itself is renamed, the later column lookups use the new
''' table name, so the table rename has to come first. Any exception stops all remaining renames and
''' is shown in a message box.
''' </summary>
Module modImport
    Public bolAnarkiv As Boolean = False
    Public Sub RenameColumns(ByVal strConn As String)

        ' An empty connection string skips the whole routine without any message.
        If Len(strConn) > 0 Then
            Try
                Dim strTable As String
                Dim strColumn As String
                Dim cat As New ADOX.Catalog

                ' Setting Name on a table or column of this catalog renames it in the database at
                ' once, and no transaction is used, so renames done before an error are not undone
                ' by this code.
                cat.ActiveConnection = strConn

                'Rename tables and columns
                strColumn = ""

                'Raknebordsindivider
                If TableExists(strConn, "Antavla") Then
                    If ColumnExist(strConn, "Antavla", "Personnr") Then cat.Tables("Antavla").Columns("Personnr").Name = "IndividualID"
                End If

                'Barn
                If TableExists(strConn, "Barn") Then
                    If ColumnExist(strConn, "Barn", "Familjenr") Then cat.Tables("Barn").Columns("Familjenr").Name = "FamilyID"
                    If ColumnExist(strConn, "Barn", "Ordning") Then cat.Tables("Barn").Columns("Ordning").Name = "SortOrder"
                    If ColumnExist(strConn, "Barn", "Personnr") Then cat.Tables("Barn").Columns("Personnr").Name = "IndividualID"
                End If

                'Bilder
                If TableExists(strConn, "Bilder") Then
                    ' The person column is found by its name ending rather than an exact name, and
                    ' the whole Bilder block, SortOrder included, is skipped when no such column
                    ' is found.
                    strColumn = GetColumnEndingWith(strConn, "Bilder", "Personnr")
                    If Len(strColumn) > 0 Then
                        If ColumnExist(strConn, "Bilder", "Ordning") Then cat.Tables("Bilder").Columns("Ordning").Name = "SortOrder"

                        cat.Tables("Bilder").Columns(strColumn).Name = "IndividualID"
                        ' Bildnamn and Bildtext have no existence check, so if either is missing
                        ' the Columns lookup throws, the catch below ends the routine, and every
                        ' table after Bilder keeps its old names.
                        cat.Tables("Bilder").Columns("Bildnamn").Name = "ImageFile"
                        cat.Tables("Bilder").Columns("Bildtext").Name = "ImageCaption"
                    End If
                End If

                'Familjer
                If TableExists(strConn, "Familjer") Then
                    If ColumnExist(strConn, "Familjer", "Familjenr") Then cat.Tables("Familjer").Columns("Familjenr").Name = "FamilyID"
                    If ColumnExist(strConn, "Familjer", "Ordning") Then cat.Tables("Familjer").Columns("Ordning").Name = "SortOrder"
                    If ColumnExist(strConn, "Familjer", "Personnr") Then cat.Tables("Familjer").Columns("Personnr").Name = "IndividualID"
                End If

                'Hemman
                strTable = GetTableEndingWith(strConn, "hemman")
                If Len(strTable) > 0 Then
                    ' After this rename the table is addressed only as Hemman, which is why the
                    ' column lookup on the next line uses the new name.
                    cat.Tables(strTable).Name = "Hemman"
                    strColumn = GetColumnEndingWith(strConn, "Hemman", "Personnr")
                    If Len(strColumn) > 0 Then
                        If ColumnExist(strConn, "Hemman", "Ordning") Then cat.Tables("Hemman").Columns("Ordning").Name = "SortOrder"
                        cat.Tables("Hemman").Columns(strColumn).Name = "IndividualID"
                    End If
                End If

                'Inställningar
                If TableExists(strConn, "Inställningar") Then
                    If ColumnExist(strConn, "Inställningar", "Begrepp") Then cat.Tables("Inställningar").Columns("Begrepp").Name = "Setting"
                    If ColumnExist(strConn, "Inställningar", "Värde") Then cat.Tables("Inställningar").Columns("Värde").Name = "SettingValue"
                End If

                'Löptext
                If TableExists(strConn, "Löptext") Then
                    ' Löptext wins when present; TextFält becomes Description only when there is
                    ' no Löptext column, so if both exist TextFält keeps its name.
                    If ColumnExist(strConn, "Löptext", "Löptext") Then
                        cat.Tables("Löptext").Columns("Löptext").Name = "Description"
                    Else
                        If ColumnExist(strConn, "Löptext", "TextFält") Then cat.Tables("Löptext").Columns("TextFält").Name = "Description"
                    End If
                End If

                'Memo
                If TableExists(strConn, "Memo") Then
                    If ColumnExist(strConn, "Memo", "Löptext") Then
                        ' Unlike Löptext and Vigtext, the target name here is Beskrivning, not
                        ' Description.
                        cat.Tables("Memo").Columns("Löptext").Name = "Beskrivning"
                    Else
                        If ColumnExist(strConn, "Memo", "TextFält") Then cat.Tables("Memo").Columns("TextFält").Name = "Beskrivning"
                    End If
                End If

                'Notis
                If TableExists(strConn, "Notis") Then
                    If ColumnExist(strConn, "Notis", "Personnr") Then cat.Tables("Notis").Columns("Personnr").Name = "IndividualID"
                End If

                'Personer
                strTable = IIf(TableExists(strConn, "Personer"), "Personer", "Individuals")
                If ColumnExist(strConn, strTable, "Personnr") Then cat.Tables(strTable).Columns("Personnr").Name = "IndividualID"
                If ColumnExist(strConn, strTable, "Beteckning") Then cat.Tables(strTable).Columns("Beteckning").Name = "Idno"
                If ColumnExist(strConn, strTable, "Förnamn") Then cat.Tables(strTable).Columns("Förnamn").Name = "FirstName"
                If ColumnExist(strConn, strTable, "Efternamn") Then cat.Tables(strTable).Columns("Efternamn").Name = "LastName"
                If ColumnExist(strConn, strTable, "Kön") Then cat.Tables(strTable).Columns("Kön").Name = "Gender"
                ' The same source name is mapped by table: Församling becomes BirthPlace here but
                ' MarriagePlace in Vigslar, and Datum becomes BirthDate here but MarriageDate
                ' there.
                If ColumnExist(strConn, strTable, "Församling") Then cat.Tables(strTable).Columns("Församling").Name = "BirthPlace"
                If ColumnExist(strConn, strTable, "Datum") Then cat.Tables(strTable).Columns("Datum").Name = "BirthDate"
                If ColumnExist(strConn, strTable, "Källa") Then cat.Tables(strTable).Columns("Källa").Name = "BirthSource"
                If ColumnExist(strConn, strTable, "Kommentar") Then cat.Tables(strTable).Columns("Kommentar").Name = "BirthComment"
                If ColumnExist(strConn, strTable, "DopDatum") Then cat.Tables(strTable).Columns("DopDatum").Name = "BaptismDate"
                If ColumnExist(strConn, strTable, "DödFörsamling") Then cat.Tables(strTable).Columns("DödFörsamling").Name = "DeathPlace"
                If ColumnExist(strConn, strTable, "DödDatum") Then cat.Tables(strTable).Columns("DödDatum").Name = "DeathDate"
                If ColumnExist(strConn, strTable, "DödKälla") Then cat.Tables(strTable).Columns("DödKälla").Name = "DeathSource"
                If ColumnExist(strConn, strTable, "Dödsorsak") Then cat.Tables(strTable).Columns("Dödsorsak").Name = "DeathCause"
                If ColumnExist(strConn, strTable, "DödKommentar") Then cat.Tables(strTable).Columns("DödKommentar").Name = "DeathComment"
                If ColumnExist(strConn, strTable, "Begravning") Then cat.Tables(strTable).Columns("Begravning").Name = "BurialDate"

                'Soldater
                strTable = GetTableEndingWith(strConn, "soldat")
                If Len(strTable) > 0 Then
                    ' As with Hemman, the table is renamed to Soldater first, because every column
                    ' lookup below uses that name.
                    cat.Tables(strTable).Name = "Soldater"
                    strColumn = GetColumnEndingWith(strConn, "Soldater", "Personnr")
                    If Len(strColumn) > 0 Then
                        cat.Tables("Soldater").Columns(strColumn).Name = "IndividualID"
                        If ColumnExist(strConn, "Soldater", "Ordning") Then cat.Tables("Soldater").Columns("Ordning").Name = "SortOrder"
                        If ColumnExist(strConn, "Soldater", "Regemente") Then cat.Tables("Soldater").Columns("Regemente").Name = "Regiment"
                        If ColumnExist(strConn, "Soldater", "Kompani") Then cat.Tables("Soldater").Columns("Kompani").Name = "Company"
                        If ColumnExist(strConn, "Soldater", "Titel") Then cat.Tables("Soldater").Columns("Titel").Name = "Title"
                        If ColumnExist(strConn, "Soldater", "Antagning") Then cat.Tables("Soldater").Columns("Antagning").Name = "Recruited"
                        If ColumnExist(strConn, "Soldater", "Avsked") Then cat.Tables("Soldater").Columns("Avsked").Name = "Discharged"
                        If ColumnExist(strConn, "Soldater", "Rote") Then cat.Tables("Soldater").Columns("Rote").Name = "Squad"
                        If ColumnExist(strConn, "Soldater", "Rotenr") Then cat.Tables("Soldater").Columns("Rotenr").Name = "SquadNumber"
                    End If
                End If
                'Vigslar
                If TableExists(strConn, "Vigslar") Then
                    If ColumnExist(strConn, "Vigslar", "Datum") Then cat.Tables("Vigslar").Columns("Datum").Name = "MarriageDate"
                    If ColumnExist(strConn, "Vigslar", "Familjenr") Then cat.Tables("Vigslar").Columns("Familjenr").Name = "FamilyID"
                    If ColumnExist(strConn, "Vigslar", "Församling") Then cat.Tables("Vigslar").Columns("Församling").Name = "MarriagePlace"
                    If ColumnExist(strConn, "Vigslar", "Kommentar") Then cat.Tables("Vigslar").Columns("Kommentar").Name = "MarriageNote"
                    If ColumnExist(strConn, "Vigslar", "Källa") Then cat.Tables("Vigslar").Columns("Källa").Name = "MarriageSource"
                    If ColumnExist(strConn, "Vigslar", "Lysning") Then cat.Tables("Vigslar").Columns("Lysning").Name = "Banns"
                    If ColumnExist(strConn, "Vigslar", "Skilsmässa") Then cat.Tables("Vigslar").Columns("Skilsmässa").Name = "DivorceDate"
                End If

                'Vigtext
                If TableExists(strConn, "Vigtext") Then
                    If ColumnExist(strConn, "Vigtext", "Familjenr") Then cat.Tables("Vigtext").Columns("Familjenr").Name = "FamilyID"
                    ' Same fallback as Löptext: TextFält is renamed only when no Vigtext column
                    ' exists.
                    If ColumnExist(strConn, "Vigtext", "Vigtext") Then
                        cat.Tables("Vigtext").Columns("Vigtext").Name = "Description"
                    Else
                        If ColumnExist(strConn, "Vigtext", "TextFält") Then cat.Tables("Vigtext").Columns("TextFält").Name = "Description"
                    End If
                End If

            Catch ex As Exception

                ' The routine returns normally after the message, so a caller cannot tell that
                ' some renames were not made.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "RenameColumns")
            End Try
        End If
    End Sub
End Module
