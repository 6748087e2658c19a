' Builds a TreeView of folder entries from an XML string, and supplies three IComparer classes
' that order ListView rows by one column as dates, text or decimals. FillTreeView parses the XML,
' then IterateNodes walks it recursively, adding a tree node for each folder element and nesting
' it under its parent's node. Each comparer stores a column index and a sort order when it is
' constructed. A ListView then calls Compare on pairs of items, so the text in that column must
' convert to the comparer's type.
Imports System.Windows.Forms

Public Class clsTreeView

    Public Function FillTreeView(ByVal ptvwTreeView As TreeView, ByVal pstrXML As String) As Boolean

        Dim lxmlDocument As Xml.XmlDocument

        ' Drawing is suspended while nodes are added. The Finally block resumes it even when the
        ' XML fails to parse, and the parse exception still reaches the caller.
        ptvwTreeView.BeginUpdate()
        Try
            lxmlDocument = New Xml.XmlDocument
            ' With no resolver, external DTDs or entities that the XML references are not fetched.
            lxmlDocument.XmlResolver = Nothing
            lxmlDocument.LoadXml(pstrXML)

            ' Only a root element named ut2003 is matched, so any other root gives an empty list
            ' and adds no nodes. Existing nodes are not cleared, so a second call appends to the
            ' tree.
            Call IterateNodes(lxmlDocument.SelectNodes("/ut2003"), ptvwTreeView, Nothing)

            ptvwTreeView.ExpandAll()
            ' The raw XML string stays on the tree after filling, so later code can read the
            ' source the tree was built from.
            ptvwTreeView.Tag = pstrXML

            lxmlDocument = Nothing
        Finally
            ptvwTreeView.EndUpdate()
        End Try

    End Function

    ''' <summary>
    ''' When the parent is Nothing, new nodes become top-level entries of the tree; otherwise they
    ''' become children of that node.
    ''' </summary>
    Private Function IterateNodes(ByVal lxmlNodeList As Xml.XmlNodeList, _
        ByVal ptvwTreeView As TreeView, _
        ByVal pobjParent As TreeNode) As Boolean

        Dim lnodNode As TreeNode
        Dim lxmlNode As Xml.XmlNode

        For Each lxmlNode In lxmlNodeList
            ' An element whose type attribute is not folder is skipped, together with everything
            ' beneath it.
            If lxmlNode.Attributes.GetNamedItem("type").Value = "folder" Then
                If pobjParent Is Nothing Then
                    lnodNode = ptvwTreeView.Nodes.Add(lxmlNode.Attributes.GetNamedItem("name").Value)
                Else
                    lnodNode = pobjParent.Nodes.Add(lxmlNode.Attributes.GetNamedItem("name").Value)
                End If
                ' The Tag holds an XPath step for the element; for example, <dir type="folder"
                ' name="Maps"> yields dir[@name="Maps"].
                lnodNode.Tag = lxmlNode.Name & "[@name=""" & lxmlNode.Attributes.GetNamedItem("name").Value & """]"
                If Not (lxmlNode.ChildNodes Is Nothing) Then
                    Call IterateNodes(lxmlNode.ChildNodes, ptvwTreeView, lnodNode)
                End If
            End If
        Next
    End Function

End Class

''' <summary>
''' Parses the column text with CDate, which follows the current culture, so text that cannot
''' convert raises an exception during the sort.
''' </summary>
Public Class ListViewDateSort : Implements IComparer

    'Define the class.
    Private mSortColumn As Integer
    Private mSortOrder As SortOrder

    Public Sub New(ByVal sortColumn As Integer, ByVal sortOrder As SortOrder)
        mSortColumn = sortColumn
        mSortOrder = sortOrder
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim itemX As ListViewItem
        Dim itemY As ListViewItem
        Dim result As Integer

        'Get the items to be compared.
        itemX = CType(x, ListViewItem)
        itemY = CType(y, ListViewItem)

        'Convert each item to a date and
        'compare the results.
        If mSortColumn = 0 Then
            ' Column 0 is the item's own text. Higher indexes read that subitem, which must exist
            ' in every row.
            result = Date.Compare(CDate(itemX.Text), CDate(itemY.Text))
        Else
            result = Date.Compare(CDate(itemX.SubItems(mSortColumn).Text), _
                CDate(itemY.SubItems(mSortColumn).Text))
        End If

        'Flip the results if Sort Order is Descending
        If mSortOrder = SortOrder.Descending Then result = -result

        ' Any order other than Descending, including None, leaves the ascending result unchanged.
        Return result

    End Function

End Class

''' <summary>
''' Uses String.CompareTo, so the order is textual; for example, "10" sorts before "9".
''' </summary>
Public Class ListViewStringSort : Implements IComparer

    'Define the class.
    Private mSortColumn As Integer
    Private mSortOrder As SortOrder

    Public Sub New(ByVal sortColumn As Integer, ByVal sortOrder As SortOrder)
        mSortColumn = sortColumn
        mSortOrder = sortOrder
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim itemX As ListViewItem
        Dim itemY As ListViewItem
        Dim result As Integer

        'Get the items to be compared.
        itemX = CType(x, ListViewItem)
        itemY = CType(y, ListViewItem)

        'Convert each item to a string and
        'compare the results.
        If mSortColumn = 0 Then
            result = itemX.Text.CompareTo(itemY.Text)
        Else
            result = itemX.SubItems(mSortColumn).Text.CompareTo( _
                itemY.SubItems(mSortColumn).Text)
        End If

        'Flip the results if Sort Order is Descending
        If mSortOrder = SortOrder.Descending Then result = -result

        Return result

    End Function

End Class

''' <summary>
''' Converts the text to Decimal, so 9 comes before 10; empty or non-numeric text throws during the
''' sort.
''' </summary>
Public Class ListViewNumericSort : Implements IComparer

    'Define the class.
    Private mSortColumn As Integer
    Private mSortOrder As SortOrder

    Public Sub New(ByVal sortColumn As Integer, ByVal sortOrder As SortOrder)
        mSortColumn = sortColumn
        mSortOrder = sortOrder
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim itemX As ListViewItem
        Dim itemY As ListViewItem
        Dim result As Integer

        'Get the items to be compared.
        itemX = CType(x, ListViewItem)
        itemY = CType(y, ListViewItem)

        'Convert each item to a decimal and 
        'compare the results.
        If mSortColumn = 0 Then
            result = Decimal.Compare(CDec(itemX.Text), _
                CDec(itemY.Text))
        Else
            result = Decimal.Compare(CDec(itemX.SubItems( _
                mSortColumn).Text), CDec(itemY.SubItems( _
                mSortColumn).Text))
        End If

        'Flip the results if Sort Order is Descending
        If mSortOrder = SortOrder.Descending Then result = -result

        Return result

    End Function

End Class
