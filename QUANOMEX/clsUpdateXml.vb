''' <summary>
''' Refreshes two local definition files from copies on the update server. UpdateManageFiles merges
''' in only the group and type elements missing locally, keeping them ordered by name through
''' GetNextNode. UpdateOfficialFiles replaces its file outright when the element count differs. Both
''' report each outcome in a message box, not through their result.
''' </summary>
Public Class clsUpdateXml

    ''' <summary>
    ''' No value is ever assigned to the result, so it is always False; the outcome is only shown to
    ''' the user.
    ''' </summary>
    Public Function UpdateManageFiles() As Boolean
        Dim lobjWebXML As New Xml.XmlDocument
        Dim lobjFileXML As New Xml.XmlDocument

        Dim lblnUpdate As Boolean
        Dim lobjGroupNode As Xml.XmlNode
        Dim lobjNext As Xml.XmlNode
        Dim lobjImportedNode As Xml.XmlNode
        Dim lobjTypeNode As Xml.XmlNode
        Dim lobjTypeImported As Xml.XmlNode
        Dim lobjTypeNext As Xml.XmlNode

        Try
            Dim lobjSettings As New Xml.XmlReaderSettings
            ' DTDs in the downloaded document are ignored.
            lobjSettings.DtdProcessing = Xml.DtdProcessing.Ignore
            Using lobjReader As Xml.XmlReader = Xml.XmlReader.Create("http://www.updates.example/QUANOMEX/UT2003/downloads/managefiles.xml", lobjSettings)
                lobjWebXML.Load(lobjReader)
            End Using
        Catch
            MessageBox.Show("Unable to connect to www.updates.example", "QUANOMEX for UT2003", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            GoTo Finish
        End Try

        Try
            ' Loaded by relative name, so the current directory decides which managefiles.xml is
            ' read and later saved.
            lobjFileXML.Load("managefiles.xml")
        Catch
            MessageBox.Show("Unable to load managefiles.xml", "QUANOMEX for UT2003", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            GoTo Finish
        End Try

        Try
            ' Groups are matched by name only; a group already present locally is not replaced,
            ' only given the types it lacks.
            For Each lobjGroupNode In lobjWebXML.SelectNodes("/ut2003/group")
                If lobjFileXML.SelectNodes("/ut2003/group[@name='" & lobjGroupNode.Attributes("name").Value & "']").Count = 0 Then
                    'Group node doesn't exist, so add it
                    lobjImportedNode = lobjFileXML.ImportNode(lobjGroupNode, True)

                    ' A new group goes before the first local group whose name sorts after it, or
                    ' at the end, so a file sorted by name stays sorted.
                    lobjNext = GetNextNode(lobjFileXML.SelectSingleNode("/ut2003"), lobjGroupNode.Attributes("name").Value)
                    If lobjNext Is Nothing Then
                        lobjFileXML.SelectSingleNode("/ut2003").AppendChild(lobjImportedNode)
                    Else
                        lobjFileXML.SelectSingleNode("/ut2003").InsertBefore(lobjImportedNode, lobjNext)
                    End If
                    lobjNext = Nothing

                    lobjImportedNode = Nothing

                    lblnUpdate = True
                Else
                    ' Every child of a server group is read as a type with a name attribute.
                    For Each lobjTypeNode In lobjGroupNode.ChildNodes
                        If lobjFileXML.SelectNodes("/ut2003/group[@name='" & lobjGroupNode.Attributes("name").Value & "']/type[@name='" & lobjTypeNode.Attributes("name").Value & "']").Count = 0 Then
                            'Type node doesn't exist, so add it
                            lobjTypeImported = lobjFileXML.ImportNode(lobjTypeNode, True)

                            ' Types are placed among their group's children the same way groups
                            ' are placed under the root.
                            lobjTypeNext = GetNextNode(lobjFileXML.SelectSingleNode("/ut2003/group[@name='" & lobjGroupNode.Attributes("name").Value & "']"), lobjTypeNode.Attributes("name").Value)
                            If lobjTypeNext Is Nothing Then
                                lobjFileXML.SelectSingleNode("/ut2003/group[@name='" & lobjGroupNode.Attributes("name").Value & "']").AppendChild(lobjTypeImported)
                            Else
                                lobjFileXML.SelectSingleNode("/ut2003/group[@name='" & lobjGroupNode.Attributes("name").Value & "']").InsertBefore(lobjTypeImported, lobjTypeNext)
                            End If
                            lobjTypeNext = Nothing

                            lobjTypeImported = Nothing

                            lblnUpdate = True
                        End If
                    Next
                End If
            Next

            ' The file is saved and reported as updated only when at least one group or type was
            ' added; elements already present are left as they are.
            If lblnUpdate = True Then
                lobjFileXML.Save("managefiles.xml")
                MessageBox.Show("Manage Files definition updated", "QUANOMEX for UT2003", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                MessageBox.Show("Manage Files definition is up to date", "QUANOMEX for UT2003", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            lobjFileXML = Nothing
            lobjWebXML = Nothing
        Catch objException As Exception
            MessageBox.Show("Error merging xml definition" & vbCrLf & objException.Message, "QUANOMEX for UT2003", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

Finish:
	End Function
	
	''' <summary>
	''' Returns the first child whose name attribute is greater than lstrName, or Nothing when none
	''' is, which callers treat as append at the end; e.g. children Alpha and Gamma with Beta give
	''' Gamma. Every child must have a name attribute.
	''' </summary>
	Private Function GetNextNode(ByVal lobjParentNode As Xml.XmlNode, ByVal lstrName As String) As Xml.XmlNode
        Dim lobjChild As Xml.XmlNode

        For Each lobjChild In lobjParentNode.ChildNodes
            If lobjChild.Attributes("name").Value > lstrName Then
                Return lobjChild
            End If
        Next
    End Function

    ''' <summary>
    ''' Counts elements at every depth in the local OfficialFiles.xml and in the server copy, and
    ''' saves the server copy over the local file when the counts differ; the result is always
    ''' False.
    ''' </summary>
    Public Function UpdateOfficialFiles() As Boolean
        Dim lintCount As Integer

        Try
            Dim lobjXML As Xml.XmlDocument = New Xml.XmlDocument
            lobjXML.Load("OfficialFiles.xml")

            ' If the local file can't be loaded, lintCount stays 0, so any server copy with
            ' elements is saved.
            lintCount = lobjXML.SelectNodes("//*").Count

            lobjXML = Nothing
        Catch
            MessageBox.Show("Error opening officialfiles.xml", "QUANOMEX for UT2003", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Try
            Dim lobjXML As Xml.XmlDocument = New Xml.XmlDocument
            Dim lobjSettings As New Xml.XmlReaderSettings
            lobjSettings.DtdProcessing = Xml.DtdProcessing.Ignore
            Using lobjReader As Xml.XmlReader = Xml.XmlReader.Create("http://www.updates.example/QUANOMEX/UT2003/downloads/OfficialFiles.xml", lobjSettings)
                lobjXML.Load(lobjReader)
            End Using

            ' Only the number of elements is compared, so a server copy that renames entries but
            ' keeps the count is reported as up to date.
            If lobjXML.SelectNodes("//*").Count <> lintCount Then
                lobjXML.Save("OfficialFiles.xml")
                MessageBox.Show("Official Files definition updated", "QUANOMEX for UT2003", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                MessageBox.Show("Official Files definition is up to date", "QUANOMEX for UT2003", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            lobjXML = Nothing
        Catch
            MessageBox.Show("Error connecting to www.updates.example", "QUANOMEX for UT2003", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Function

End Class
