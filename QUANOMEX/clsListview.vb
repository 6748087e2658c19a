' Fills a ListView from XML, either as a flat list or as a two-level tree whose parent rows expand
' and collapse when their icon area is clicked. Each selected node becomes one row: its first
' attribute is the text and any others become subitems in order. Tree state lives in the control:
' a row's Tag is an action character ('+' expanded, '-' collapsed, '=' child) followed by the
' parent's name. The ListView's Tag keeps the XML that ExpandItem reparses, so
' FillExpandedListView must run first.
Imports System.Xml

Public Class clsListview

#Region "Fill the package listview with supplied XML"

    ''' <summary>
    ''' Appends rows without clearing, using the control's Tag as the XPath query; every matched
    ''' node needs at least one attribute for the row text.
    ''' </summary>
    Function FillListView(ByVal plvwListView As ListView, ByVal pstrXML As String) As Boolean
        Dim mxmlDoc As New XmlDocument
        Dim mlviItem As ListViewItem
        Dim mxmlNode As XmlNode
        Dim midxAttribute As Integer
        plvwListView.BeginUpdate()
        mxmlDoc.XmlResolver = Nothing
        mxmlDoc.LoadXml(pstrXML)
        For Each mxmlNode In mxmlDoc.SelectNodes(plvwListView.Tag)
            mlviItem = plvwListView.Items.Add("")
            mlviItem.Text = mxmlNode.Attributes.Item(0).Value
            If mxmlNode.Attributes.Count > 1 Then
                ' Attributes 1 to Count - 1 become subitems, so a node with three attributes gives
                ' the row text plus two subitems.
                For midxAttribute = 2 To mxmlNode.Attributes.Count
                    mlviItem.SubItems.Add(mxmlNode.Attributes.Item(midxAttribute - 1).Value)
                Next
            End If
            mlviItem = Nothing
        Next
        mxmlDoc = Nothing
        plvwListView.EndUpdate()
    End Function

    ''' <summary>
    ''' Replaces all rows; each matched node becomes a parent shown expanded (image 1, Tag '+name')
    ''' with its child elements listed beneath it.
    ''' </summary>
    Function FillExpandedListView(ByVal plvwListView As ListView, ByVal pstrXML As String, ByVal pstrXPath As String)
        Dim mxmlDoc As New XmlDocument
        Dim mlviItem As ListViewItem
        plvwListView.BeginUpdate()
        plvwListView.Items.Clear()
        mxmlDoc.XmlResolver = Nothing
        mxmlDoc.LoadXml(pstrXML)
        Dim mxmlNodeList As XmlNodeList = mxmlDoc.SelectNodes(pstrXPath)
        If mxmlNodeList.Count > 0 Then
            Dim mxmlNode As XmlNode
            For Each mxmlNode In mxmlNodeList
                mlviItem = plvwListView.Items.Add(mxmlNode.Attributes.Item(0).Value, 1)
                mlviItem.Tag = "+" & mxmlNode.Attributes.Item(0).Value
                ' The parent was just added last, so Index + 1 puts its children directly after
                ' it.
                If mxmlNode.ChildNodes.Count > 0 Then AddListViewSubItems(plvwListView, mxmlNode.ChildNodes, mlviItem.Index + 1, mxmlNode.Attributes.Item(0).Value)
                mlviItem = Nothing
            Next
        End If
        plvwListView.Tag = pstrXML ' Save the xml to the control tag for the expansion
        mxmlNodeList = Nothing
        mxmlDoc = Nothing
        plvwListView.EndUpdate()
    End Function

    ''' <summary>
    ''' Inserts one indented row per node at consecutive positions from pintStartIndex, keeping
    ''' document order, and marks each with '=' plus pstrArchive so a collapse can find it again.
    ''' </summary>
    Function AddListViewSubItems(ByVal plvwListView As ListView, ByVal pxmlNodeList As XmlNodeList, ByVal pintStartIndex As Integer, ByVal pstrArchive As String) As Boolean
        Dim midxAttribute As Integer
        Dim mlviItem As ListViewItem
        Dim mintIndex As Integer = pintStartIndex
        Dim mxmlNode As XmlNode

        For Each mxmlNode In pxmlNodeList
            mlviItem = plvwListView.Items.Insert(mintIndex, "    " & mxmlNode.Attributes.Item(0).Value)
            If mxmlNode.Attributes.Count > 1 Then
                For midxAttribute = 1 To mxmlNode.Attributes.Count - 1
                    mlviItem.SubItems.Add(mxmlNode.Attributes.Item(midxAttribute).Value)
                Next
            End If
            mlviItem.Tag = "=" & pstrArchive
            mlviItem = Nothing
            mintIndex = mintIndex + 1
        Next
    End Function

    ''' <summary>
    ''' Acts only on a left click within 20 pixels of the list's left edge. Children are matched to
    ''' parents by name alone, so parents sharing a name collapse each other's children.
    ''' </summary>
    Function ExpandItem(ByVal plvwListview As ListView, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal pstrXPath As String) As Boolean
        Dim mlviItem As ListViewItem
        Dim mlviItemToDelete As ListViewItem
        If e.Button = MouseButtons.Left Then
            'e = left click
            mlviItem = plvwListview.GetItemAt(e.X, e.Y)
            If Not mlviItem Is Nothing Then ' Was anything hit?
                If e.X < 20 Then 'Y offset and X offset of item (0 and 20 in this case)
                    Dim mstrAction As String = Left(mlviItem.Tag, 1) ' Get the action char
                    ' A Tag of '+maps' gives action '+' and archive 'maps'.
                    Dim mstrArchive As String = Right(mlviItem.Tag, Len(mlviItem.Tag) - 1) ' Get the Archive name
                    Dim mclsListView As clsListview
                    Select Case mstrAction
                        Case "+" ' expanded.. collapse
                            For Each mlviItemToDelete In New ArrayList(plvwListview.Items) ' A copy, as rows are removed on the way
                                If mlviItemToDelete.Tag = "=" & mstrArchive Then
                                    mlviItemToDelete.Remove()
                                End If
                            Next
                            mlviItem.ImageIndex = 0
                            mlviItem.Tag = "-" & mstrArchive
                        Case "-" ' Collapsed.. expand
                            Dim mxmlDoc As New XmlDocument
                            mxmlDoc.XmlResolver = Nothing
                            mxmlDoc.LoadXml(plvwListview.Tag)
                            ' Each '<tag>' in pstrXPath becomes the archive name, so the query
                            ' selects only this parent's children.
                            Dim mxmlNodeList As XmlNodeList = mxmlDoc.SelectNodes( _
                                Replace(pstrXPath, "<tag>", mstrArchive))
                            mclsListView = New clsListview
                            mclsListView.AddListViewSubItems(plvwListview, mxmlNodeList, mlviItem.Index + 1, mstrArchive)
                            mclsListView = Nothing
                            mlviItem.ImageIndex = 1
                            mlviItem.Tag = "+" & mstrArchive
                            mxmlDoc = Nothing
                        Case "=" ' Subitem
                    End Select
                End If
            End If
        End If
    End Function

#End Region

End Class
