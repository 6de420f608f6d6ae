' Saves and loads user settings as a small XML file with a Settings root and one element per
' setting. WriteXML writes Author, Database, Intro, each MRU entry as MRU1, MRU2 and so on, and
' UnknownParent. ReadAllXML reads the same names back into My.Settings, and ReadXML fetches one
' element's text by name.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Xml
Module modXML

    ''' <summary>
    ''' A missing file leaves all settings unchanged. Otherwise the MRU list is emptied, then
    ''' refilled in file order from every element whose name starts with MRU. Errors are swallowed,
    ''' so values read before a malformed part are kept.
    ''' </summary>
    Public Sub ReadAllXML(ByVal strFile As String)
        If System.IO.File.Exists(strFile) Then
            Dim xmlDoc As XmlReader

            xmlDoc = New XmlTextReader(strFile)

            Try
                If My.Settings.MRU IsNot Nothing Then
                    My.Settings.MRU.Clear()
                Else
                    My.Settings.MRU = New Collections.Specialized.StringCollection()
                End If

                Do While (xmlDoc.Read())

                    If xmlDoc.NodeType = XmlNodeType.Element Then
                        If xmlDoc.Name = "Author" Then
                            ' ReadInnerXml leaves the reader on the node after the end tag, and
                            ' the loop's Read then moves past it. Elements are therefore found
                            ' when whitespace separates them, as in WriteXML's indented output.
                            My.Settings.Author = xmlDoc.ReadInnerXml
                        ElseIf xmlDoc.Name = "Database" Then
                            My.Settings.Database = xmlDoc.ReadInnerXml
                        ElseIf xmlDoc.Name = "Intro" Then
                            My.Settings.Intro = xmlDoc.ReadInnerXml
                        ElseIf xmlDoc.Name.StartsWith("MRU") Then
                            My.Settings.MRU.Add(xmlDoc.ReadInnerXml)
                        ElseIf xmlDoc.Name = "UnknownParent" Then
                            My.Settings.UnknownParent = xmlDoc.ReadInnerXml
                        End If
                    End If

                Loop
            Catch ex As Exception
            End Try
            xmlDoc.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns the inner XML of the first element named sIdentifier, or an empty string when the
    ''' file or element is missing; parse errors still reach the caller.
    ''' </summary>
    Public Function ReadXML(ByVal sFile As String, ByVal sIdentifier As String) As String
        Dim sReturn As String = ""

        If System.IO.File.Exists(sFile) Then
            Dim xmlDoc As XmlReader


            xmlDoc = New XmlTextReader(sFile)

            ' Finally closes the file also when a malformed file makes Read throw.
            Try
                Do While (xmlDoc.Read())
                    If xmlDoc.NodeType = XmlNodeType.Element Then
                        If xmlDoc.Name = sIdentifier Then
                            sReturn = xmlDoc.ReadInnerXml
                            Exit Do
                        End If
                    End If
                Loop
            Finally
                xmlDoc.Close()
            End Try

        End If

        Return sReturn
    End Function

    ''' <summary>
    ''' Recreates the file from the current My.Settings values; Indent also puts whitespace between
    ''' elements, which ReadAllXML relies on.
    ''' </summary>
    Public Sub WriteXML(ByVal strFile As String)
        If System.IO.File.Exists(strFile) Then System.IO.File.Delete(strFile)

        Dim xmlSettings As XmlWriterSettings = New XmlWriterSettings()

        xmlSettings.Indent = True

        Dim xmlDoc As XmlWriter = XmlWriter.Create(strFile, xmlSettings)

        xmlDoc.WriteStartDocument()
        xmlDoc.WriteComment("Genealogen Settings")

        ' Begin settings:
        xmlDoc.WriteStartElement("Settings")

        ' Name:
        xmlDoc.WriteStartElement("Author")
        xmlDoc.WriteString(My.Settings.Author)
        xmlDoc.WriteEndElement()

        ' Database:
        xmlDoc.WriteStartElement("Database")
        xmlDoc.WriteString(My.Settings.Database)
        xmlDoc.WriteEndElement()

        ' Intro:
        xmlDoc.WriteStartElement("Intro")
        xmlDoc.WriteString(My.Settings.Intro)
        xmlDoc.WriteEndElement()

        ' MRU
        If My.Settings.MRU IsNot Nothing Then
            If My.Settings.MRU.Count > 0 Then
                Dim i As Integer = 1

                ' Numbering starts at 1 and follows collection order, which ReadAllXML restores.
                For Each strFilename As String In My.Settings.MRU
                    ' MRU
                    xmlDoc.WriteStartElement("MRU" & i.ToString)
                    xmlDoc.WriteString(strFilename)
                    xmlDoc.WriteEndElement()
                    i += 1
                Next
            End If
        End If

        xmlDoc.WriteStartElement("UnknownParent")
        xmlDoc.WriteString(My.Settings.UnknownParent)
        xmlDoc.WriteEndElement()

        ' End settings:
        xmlDoc.WriteEndDocument()

        ' WriteEndDocument has already closed the open Settings element; Close flushes the output
        ' to the file.
        xmlDoc.Close()
        xmlDoc = Nothing
    End Sub

End Module
