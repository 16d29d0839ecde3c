' Rules of MenuDesignerCore, as the designer page uses them
Public Class MenuDesignerCoreTests
    ''' <summary>
    ''' Name of the menu root for AddNewItem; adding under it appends to the top-level group.
    ''' </summary>
    Const ROOT As String = "Menu Root"

    Private Function Core(ByVal xml As String) As MenuDesigner.MenuDesignerCore
        Dim menu As New MenuDesigner.MenuDesignerCore
        menu.LoadXml(xml)
        Return menu
    End Function

    <Fact>
    Public Sub BlankMenuHasDefaultsAndTakesItems()
        Dim menu As New MenuDesigner.MenuDesignerCore
        menu.LoadBlank()
        ' Unset properties read back as defaults, while the blank XML holds only Layout.
        Assert.Equal("Horizontal", menu.GetMenuProperty("Layout"))
        Assert.Equal("MatchPathAndQuery", menu.GetMenuProperty("PathFindingMethod"))
        Assert.Equal("", menu.GetMenuProperty("CssFile"))
        menu.AddNewItem(ROOT, "Item1", "File")
        Assert.Equal("<Menu Layout=""Horizontal""><Group><Item ID=""Item1"" Caption=""File"" /></Group></Menu>", menu.GetMenu())
        Assert.Equal("Text", menu.GetItemProperty("Item1", "Type"))
        Assert.Equal("True", menu.GetItemProperty("Item1", "Visible"))
        ' an item with no sub-group reads group defaults, and ignores group sets
        Assert.Equal("Vertical", menu.GetGroupProperty("Item1", "Layout"))
        Assert.Equal("Out", menu.GetGroupProperty("Item1", "Transition_Iris_Motion"))
        menu.SetGroupProperty("Item1", "Layout", "Horizontal")
        ' Setting a group property on an item with no sub-group leaves the XML unchanged.
        Assert.Equal("<Menu Layout=""Horizontal""><Group><Item ID=""Item1"" Caption=""File"" /></Group></Menu>", menu.GetMenu())
    End Sub

    <Fact>
    Public Sub SetPutsAttributeOnItsLevelAndEmptyRemovesIt()
        Dim menu As MenuDesigner.MenuDesignerCore = Core("<Menu><Group><Item ID=""1""><Group><Item ID=""2"" /></Group></Item></Group></Menu>")
        menu.SetMenuProperty("Layout", "Vertical")
        ' With an item ID, group properties go to that item's sub-group, not to the group that
        ' holds the item.
        menu.SetGroupProperty("1", "Filter", "Shadow")
        menu.SetItemProperty("1", "URL", "a.aspx")
        Assert.Equal("<Menu Layout=""Vertical""><Group><Item ID=""1"" URL=""a.aspx""><Group Filter=""Shadow""><Item ID=""2"" /></Group></Item></Group></Menu>", menu.GetMenu())
        menu.SetMenuProperty("Layout", "")
        ' An empty value removes the attribute, and the read then falls back to the default
        ' "None".
        menu.SetGroupProperty("1", "Filter", "")
        menu.SetItemProperty("1", "URL", "")
        Assert.Equal("<Menu><Group><Item ID=""1""><Group><Item ID=""2"" /></Group></Item></Group></Menu>", menu.GetMenu())
        Assert.Equal("None", menu.GetGroupProperty("1", "Filter"))
    End Sub

    <Fact>
    Public Sub AddNewItemMakesSubGroupThenAppends()
        Dim menu As MenuDesigner.MenuDesignerCore = Core("<Menu><Group><Item ID=""1"" /><Item ID=""9"" /></Group></Menu>")
        ' The first add under an item creates its Group; a second add appends to it, as the
        ' FirstChild check shows.
        menu.AddNewItem("1", "2", "B")
        Assert.Equal("<Menu><Group><Item ID=""1""><Group><Item ID=""2"" Caption=""B"" /></Group></Item><Item ID=""9"" /></Group></Menu>", menu.GetMenu())
        menu.AddNewItem("1", "3", "C")
        Assert.Equal("<Item ID=""2"" Caption=""B"" /><Item ID=""3"" Caption=""C"" />", menu.FindNode("1").FirstChild.InnerXml)
    End Sub

    <Fact>
    Public Sub RemoveItemTakesSubItemsAndEmptiedGroup()
        Dim menu As MenuDesigner.MenuDesignerCore = Core("<Menu><Group><Item ID=""1""><Group><Item ID=""2""><Group><Item ID=""3"" /></Group></Item></Group></Item></Group></Menu>")
        ' Removing an item takes its whole subtree and drops the group it emptied. Removing the
        ' last top-level item still keeps the top Group.
        menu.RemoveItem("2")
        Assert.Equal("<Menu><Group><Item ID=""1"" /></Group></Menu>", menu.GetMenu())
        Assert.Null(menu.FindNode("3"))
        menu.RemoveItem("1")
        Assert.Equal("<Menu><Group /></Menu>", menu.GetMenu())
    End Sub

    <Fact>
    Public Sub MoveUpAndDownSwapWithSiblings()
        Dim menu As MenuDesigner.MenuDesignerCore = Core("<Menu><Group><Item ID=""1"" /><Item ID=""2"" /></Group></Menu>")
        ' The first item can't move up and the last can't move down; both calls return False.
        Assert.False(menu.MoveUp("1"))
        Assert.False(menu.MoveDown("2"))
        Assert.True(menu.MoveUp("2"))
        Assert.Equal("<Menu><Group><Item ID=""2"" /><Item ID=""1"" /></Group></Menu>", menu.GetMenu())
        Assert.True(menu.MoveDown("2"))
        Assert.Equal("<Menu><Group><Item ID=""1"" /><Item ID=""2"" /></Group></Menu>", menu.GetMenu())
    End Sub

    <Fact>
    Public Sub MoveRightAndLeftChangeLevel()
        Dim start As String = "<Menu><Group><Item ID=""1"" /><Item ID=""2"" /><Item ID=""3"" Type=""Separator"" /><Item ID=""4"" /></Group></Menu>"
        Dim menu As MenuDesigner.MenuDesignerCore = Core(start)
        ' MoveRight needs an earlier sibling that can take sub-items. Item 1 has none; item 4 sits
        ' after a Separator, and a ServerControl is refused too.
        Assert.False(menu.MoveRight("1"))
        Assert.False(menu.MoveRight("4"))
        menu.SetItemProperty("3", "Type", "ServerControl")
        Assert.False(menu.MoveRight("4"))
        menu.SetItemProperty("3", "Type", "Separator")
        Assert.False(menu.MoveLeft("1"))
        ' Refused moves leave the XML exactly as it was.
        Assert.Equal(start, menu.GetMenu())
        Assert.True(menu.MoveRight("2"))
        Assert.Equal("<Menu><Group><Item ID=""1""><Group><Item ID=""2"" /></Group></Item><Item ID=""3"" Type=""Separator"" /><Item ID=""4"" /></Group></Menu>", menu.GetMenu())
        ' MoveLeft puts 2 back right after 1 and drops 1's emptied group.
        Assert.True(menu.MoveLeft("2"))
        Assert.Equal(start, menu.GetMenu())
    End Sub

    <Fact>
    Public Sub SaveIndentsAndLoadReadsBack()
        Dim file As String = IO.Path.GetTempFileName()
        Dim menu As MenuDesigner.MenuDesignerCore = Core("<Menu><Group><Item ID=""1"" /></Group></Menu>")
        menu.Save(file)
        ' Save writes indented XML: each child starts on a new line with two spaces.
        Assert.Contains(vbLf & "  <Group>", IO.File.ReadAllText(file))
        Dim loaded As New MenuDesigner.MenuDesignerCore
        loaded.Load(file)
        IO.File.Delete(file)
        Assert.Equal(menu.GetMenu(), loaded.GetMenu())
    End Sub
End Class
