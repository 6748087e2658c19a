''' <summary>
''' Loads managefiles.xml from the program folder and, for each type element in it, appends a file
''' element for every matching file under the given folder. It then returns the whole document as
''' XML text, with GetFiles changing the loaded document in place.
''' </summary>
Public Class clsManageFiles
	'Load managefiles.xml & return valid XML from Game+Type+Folder
	Public Function GetManageFiles(ByVal pstrFolder As String) As String
        Dim lobjConfig As Xml.XmlDocument
        Dim lobjNodes As Xml.XmlNodeList
		Dim lobjNode As Xml.XmlNode
		
		' When the file is missing the user is told, and a fixed root element with no children is
		' returned instead.
		If IO.File.Exists(Application.StartupPath & "\managefiles.xml")=True Then
			lobjConfig=New Xml.XmlDocument
			
			lobjConfig.Load(Application.StartupPath & "\managefiles.xml")
			
			' Type elements at any depth are filled, and each needs folder and filter attributes.
			lobjNodes=lobjConfig.SelectNodes("//type")
			If lobjNodes.Count > 0 Then
				For Each lobjNode In lobjNodes
                              GetFiles(lobjConfig, lobjNode, pstrFolder)
                       Next
			End If

            Return lobjConfig.OuterXml

		Else
			MsgBox("Unable to locate managefiles.xml - Please download the latest version from www.updates.example", MsgBoxStyle.Information)
			Return "<ut2003 name='UT2003' type='folder'></ut2003>"
		End If	
	End Function
	
	Private Function GetFiles(ByRef pxmlDoc As Xml.XmlDocument, ByRef pxmlNode As Xml.XmlNode, ByVal pstrFolder As String) As Boolean
        Dim lstrFilename As String
			
		' folder is joined to pstrFolder as it is, and a missing directory leaves that type with
		' no files.
		If IO.Directory.Exists(pstrFolder & pxmlNode.Attributes("folder").Value)=True Then
			' filter is used as the search pattern, and each match adds its name without the path,
			' with type set to file.
			For Each lstrFilename In IO.Directory.GetFiles(pstrFolder & pxmlNode.Attributes("folder").Value, pxmlNode.Attributes("filter").Value)
                        pxmlNode.AppendChild(pxmlDoc.CreateElement("file"))
                        pxmlNode.LastChild.Attributes.Append(pxmlDoc.CreateAttribute("name"))
                        pxmlNode.LastChild.Attributes("name").Value = IO.Path.GetFileName(lstrFilename)
                        pxmlNode.LastChild.Attributes.Append(pxmlDoc.CreateAttribute("type"))
                        pxmlNode.LastChild.Attributes("type").Value = "file"
			Next
		End If
	End Function
End Class
