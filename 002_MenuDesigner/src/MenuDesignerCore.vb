' The menu being designed, held as menu XML:
' <Menu><Group><Item ID=".." Caption=".."><Group><Item .../></Group></Item></Group></Menu>
' An element's first child, if any, is its group.
Public Class MenuDesignerCore
    ''' <summary>
    ''' The ID used for the menu itself. FindNode returns the Menu element for it without searching
    ''' the Items, so an Item carrying this same ID could never be found through FindNode.
    ''' </summary>
    Const MENU_ROOT_ITEM_ID As String = "Menu Root"

    ' Defaults of the properties the page shows in drop-downs: the first entry of each list
    Private Shared ReadOnly menuDefaults As New Dictionary(Of String, String) From {
        {"Layout", "Horizontal"}, {"ContextMenu", "False"}, {"OpenOnClick", "False"},
        {"HighlightPath", "False"}, {"DisableSelectedItem", "False"}, {"PathFindingMethod", "MatchPathAndQuery"},
        {"ShowPath", "False"}, {"TabView", "False"}, {"MenuOverlay", "False"}, {"UseDefaultRightIcon", "True"},
        {"UseArrowForNoOnClick", "True"}, {"MenuItemNowrap", "Default"}, {"DefaultItemNowrap", "Default"}}
    Private Shared ReadOnly groupDefaults As New Dictionary(Of String, String) From {
        {"Layout", "Vertical"}, {"VerticalOpenDirection", "Auto"}, {"VerticalAlign", "Auto"},
        {"HorizontalOpenDirection", "Auto"}, {"HorizontalAlign", "Auto"}, {"Scrolling", "False"},
        {"AutoScrollHeight", "False"}, {"Filter", "None"}, {"Filter_Rotation_Rotation", "0"},
        {"Filter_Gradient_GradientType", "0"}, {"Transition", "None"}, {"Transition_GradientWipe_WipeStyle", "0"},
        {"Transition_GradientWipe_Motion", "Forward"}, {"Transition_Iris_IrisStyle", "Circle"},
        {"Transition_Iris_Motion", "Out"}, {"DefaultItemNowrap", "Default"}}
    ''' <summary>
    ''' MoveRight also reads these when it checks a sibling's Type, so an item with no Type
    ''' attribute counts as Text and can take sub-items.
    ''' </summary>
    Private Shared ReadOnly itemDefaults As New Dictionary(Of String, String) From {
        {"Type", "Text"}, {"ItemNowrap", "Default"}, {"Enabled", "True"}, {"Visible", "True"}}

    ''' <summary>
    ''' The document starts with no root element, so LoadBlank, Load or LoadXml must run before the
    ''' other methods, which all work through DocumentElement.
    ''' </summary>
    Private doc As New XmlDocument

    Public Sub LoadBlank()
        ' A blank menu already has its empty top group. AddNewItem under the root therefore
        ' appends to that group rather than making a new one, because SubGroup only creates a
        ' Group when the Menu element has no first child.
        doc.LoadXml("<Menu Layout=""Horizontal""><Group /></Menu>")
    End Sub

    Public Sub Load(ByVal file As String)
        doc.Load(file)
    End Sub

    Public Sub LoadXml(ByVal xml As String)
        doc.LoadXml(xml)
    End Sub

    Public Sub Save(ByVal file As String)
        Dim writer As New XmlTextWriter(file, System.Text.Encoding.UTF8)
        Try
            writer.Formatting = Formatting.Indented
            doc.Save(writer)
        Finally
            writer.Close()
        End Try
    End Sub

    Public Function GetMenu() As String
        ' This is the Menu element and its whole subtree as one string, without any XML
        ' declaration.
        Return doc.DocumentElement.OuterXml
    End Function

    ' The Item of that ID; the Menu element for the menu root; Nothing when not found
    Public Function FindNode(ByVal itemID As String) As XmlNode
        If itemID = MENU_ROOT_ITEM_ID Then
            Return doc.DocumentElement
        End If
        Dim node As XmlElement
        ' GetElementsByTagName walks the whole document in document order, so every lookup is a
        ' full scan. With duplicate IDs, the first Item in that order wins.
        For Each node In doc.GetElementsByTagName("Item")
            If node.GetAttribute("ID") = itemID Then
                Return node
            End If
        Next
        Return Nothing
    End Function

    Public Function GetItemID(ByVal itemNode As XmlNode) As String
        ' No defaults are passed, so a missing or empty ID or Caption gives "".
        Return GetAttribute(itemNode, "ID", Nothing)
    End Function

    Public Function GetItemName(ByVal itemNode As XmlNode) As String
        Return GetAttribute(itemNode, "Caption", Nothing)
    End Function

    Public Function GetMenuProperty(ByVal name As String) As String
        Return GetAttribute(doc.DocumentElement, name, menuDefaults)
    End Function

    Public Sub SetMenuProperty(ByVal name As String, ByVal value As String)
        SetAttribute(doc.DocumentElement, name, value)
    End Sub

    Public Function GetGroupProperty(ByVal itemID As String, ByVal name As String) As String
        ' GetGroup gives Nothing for an unknown ID or for an item without sub-items, and the group
        ' default is then returned. For the menu root ID, GetGroup returns the top Group, so the
        ' root's group properties live on that element.
        Return GetAttribute(GetGroup(itemID), name, groupDefaults)
    End Function

    ' Does nothing for an item without sub-items (the page shows the group tab only for those)
    Public Sub SetGroupProperty(ByVal itemID As String, ByVal name As String, ByVal value As String)
        SetAttribute(GetGroup(itemID), name, value)
    End Sub

    Public Function GetItemProperty(ByVal itemID As String, ByVal name As String) As String
        Return GetAttribute(FindNode(itemID), name, itemDefaults)
    End Function

    Public Sub SetItemProperty(ByVal itemID As String, ByVal name As String, ByVal value As String)
        SetAttribute(FindNode(itemID), name, value)
    End Sub

    ' Appends the item at the end of the parent's sub-group, made if missing
    Public Sub AddNewItem(ByVal parentItemID As String, ByVal itemID As String, ByVal caption As String)
        ' An unknown parent ID adds nothing and raises no error. The menu root ID adds the item to
        ' the top group.
        Dim parentNode As XmlNode = FindNode(parentItemID)
        If parentNode Is Nothing Then
            Return
        End If
        Dim item As XmlElement = doc.CreateElement("Item")
        item.SetAttribute("ID", itemID)
        item.SetAttribute("Caption", caption)
        SubGroup(parentNode).AppendChild(item)
    End Sub

    Public Sub RemoveItem(ByVal itemID As String)
        ' FindItem is used instead of FindNode, so passing the menu root ID can never remove the
        ' Menu element.
        Dim item As XmlNode = FindItem(itemID)
        If Not item Is Nothing Then
            Dim group As XmlNode = item.ParentNode
            group.RemoveChild(item)
            ' If this was the last sub-item, the group is removed and the parent item becomes a
            ' leaf again; SubGroup recreates the group when needed.
            RemoveIfEmpty(group)
        End If
    End Sub

    Public Function MoveUp(ByVal itemID As String) As Boolean
        Dim item As XmlNode = FindItem(itemID)
        If item Is Nothing OrElse item.PreviousSibling Is Nothing Then
            Return False
        End If
        ' InsertBefore on a node already in the tree moves it. The item keeps its whole subtree,
        ' and only its order within this group changes.
        item.ParentNode.InsertBefore(item, item.PreviousSibling)
        Return True
    End Function

    Public Function MoveDown(ByVal itemID As String) As Boolean
        Dim item As XmlNode = FindItem(itemID)
        If item Is Nothing OrElse item.NextSibling Is Nothing Then
            Return False
        End If
        ' This moves the item and its subtree one place down within the same group.
        item.ParentNode.InsertAfter(item, item.NextSibling)
        Return True
    End Function

    ' Puts the item right after its parent item
    Public Function MoveLeft(ByVal itemID As String) As Boolean
        Dim item As XmlNode = FindItem(itemID)
        ' The item's parent is its group, and that group's parent is either an Item or the Menu
        ' element. A top-level item therefore cannot move left and returns False.
        If item Is Nothing OrElse item.ParentNode.ParentNode.Name <> "Item" Then
            Return False
        End If
        Dim group As XmlNode = item.ParentNode
        ' Example: with A > Group > [B, C], moving C left gives group.ParentNode = A, and A's
        ' parent is the group holding A. C is inserted right after A there and becomes A's next
        ' sibling.
        group.ParentNode.ParentNode.InsertAfter(item, group.ParentNode)
        ' This runs after the move, so an item that has just lost its last sub-item also loses its
        ' now empty group.
        RemoveIfEmpty(group)
        Return True
    End Function

    ' Makes the item the last sub-item of its previous sibling
    Public Function MoveRight(ByVal itemID As String) As Boolean
        Dim item As XmlNode = FindItem(itemID)
        If item Is Nothing OrElse item.PreviousSibling Is Nothing Then
            Return False
        End If
        Dim previous As XmlNode = item.PreviousSibling
        Dim previousType As String = GetAttribute(previous, "Type", itemDefaults)
        ' Separator and ServerControl items are not given sub-items, so the move is refused and
        ' the item stays where it is.
        If previousType = "Separator" OrElse previousType = "ServerControl" Then
            Return False
        End If
        ' SubGroup makes the previous sibling's group if it has none. For example, [A, B] with B
        ' moved right becomes A > Group > [B].
        SubGroup(previous).AppendChild(item)
        Return True
    End Function

    ' An Item element (never the Menu element), or Nothing
    Private Function FindItem(ByVal itemID As String) As XmlNode
        Dim node As XmlNode = FindNode(itemID)
        If Not node Is Nothing AndAlso node.Name = "Item" Then
            Return node
        End If
        Return Nothing
    End Function

    ' The item's sub-group, or Nothing
    Private Function GetGroup(ByVal itemID As String) As XmlNode
        Dim node As XmlNode = FindNode(itemID)
        If node Is Nothing Then
            Return Nothing
        End If
        ' By the layout rule, the first child is the group. For a leaf item this is Nothing; for
        ' the Menu element it is the top Group.
        Return node.FirstChild
    End Function

    ' The node's sub-group, made if missing
    Private Function SubGroup(ByVal node As XmlNode) As XmlNode
        ' The first child is taken to be the group, so a new Group is appended only when the node
        ' has no children at all.
        If node.FirstChild Is Nothing Then
            node.AppendChild(doc.CreateElement("Group"))
        End If
        Return node.FirstChild
    End Function

    ' An item's sub-group left empty goes (the top group stays); the emptied element is written short
    Private Sub RemoveIfEmpty(ByVal group As XmlNode)
        If Not group.HasChildNodes Then
            Dim element As XmlElement = CType(group, XmlElement)
            ' The parent's name tells a sub-group from the top group. The top group's parent is
            ' Menu, so the top group is kept and only marked empty.
            If group.ParentNode.Name = "Item" Then
                element = CType(group.ParentNode, XmlElement)
                element.RemoveChild(group)
            End If
            element.IsEmpty = True
        End If
    End Sub

    ' The attribute's value; if missing or empty, the default or ""
    Private Function GetAttribute(ByVal node As XmlNode, ByVal name As String, ByVal defaults As Dictionary(Of String, String)) As String
        Dim attr As XmlAttribute = Nothing
        ' The node can be Nothing (an unknown ID or a leaf's missing group), and a node without
        ' Attributes is allowed. Both cases fall through to the defaults.
        If Not node Is Nothing AndAlso Not node.Attributes Is Nothing Then
            attr = node.Attributes.ItemOf(name)
        End If
        ' An empty attribute counts as missing. This matches SetAttribute, which stores "" by
        ' removing the attribute, so setting "" restores the default.
        If Not attr Is Nothing AndAlso attr.Value <> "" Then
            Return attr.Value
        End If
        If Not defaults Is Nothing AndAlso defaults.ContainsKey(name) Then
            Return defaults(name)
        End If
        ' A name with no value and no default gives "" rather than Nothing, so callers can compare
        ' the result without a null check.
        Return ""
    End Function

    ' Sets the attribute; "" removes it
    Private Sub SetAttribute(ByVal node As XmlNode, ByVal name As String, ByVal value As String)
        ' A missing node makes this do nothing, so setting a property for an unknown ID, or for
        ' the group of a leaf item, is silently dropped.
        If node Is Nothing Then
            Return
        End If
        Dim element As XmlElement = CType(node, XmlElement)
        If value = "" Then
            element.RemoveAttribute(name)
        Else
            element.SetAttribute(name, value)
        End If
    End Sub
End Class
