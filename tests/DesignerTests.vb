' The designer page's jobs, over HTTP against the running designer site, posting as a browser does
Public Class DesignerTests

    ''' <summary>
    ''' A new Browser on every call, so nothing posted earlier carries over except what the server
    ''' stores itself.
    ''' </summary>
    Private Function OpenDesigner(Optional ByVal query As String = "") As Browser
        Dim b As New Browser
        b.Open("/designer/MenuDesignerPage.aspx" & query)
        Return b
    End Function

    Private Shared Function Status(ByVal b As Browser) As String
        ' Gives "" when the label is empty or absent. The tests use "" to mean the action
        ' succeeded.
        Return Regex.Match(b.Html, "<span id=""lblStatus"">(.*?)</span>", RegexOptions.Singleline).Groups(1).Value
    End Function

    Private Shared Function MenuXml(ByVal b As Browser) As String
        ' Decoded, so tests compare against raw menu XML. A leading newline is dropped, matching
        ' how FormFields reads textareas.
        Return HttpUtility.HtmlDecode(Regex.Match(b.Html, "<textarea[^>]*name=""txtXml""[^>]*>\r?\n?(.*?)</textarea>", RegexOptions.Singleline).Groups(1).Value)
    End Function

    Private Shared Function SelectedTab(ByVal b As Browser) As String
        ' The tab links post back to 'ts' with a one-digit argument, with quotes encoded as &#39;.
        ' The result is the bold caption of the selected tab, such as "Menu", "Group" or "Item".
        Return Regex.Match(b.Html, "<a [^>]*__doPostBack\(&#39;ts&#39;,&#39;\d&#39;\)[^>]*class=""selected""><b>(\w+)</b>").Groups(1).Value
    End Function

    ' Adds items under the selected node, then under the root: Item1 (with sub-item Item2) and Item3
    Private Function DesignerWithItems() As Browser
        Dim b As Browser = OpenDesigner()
        ' Tree values are paths with the root at "0". As the assertions in the next test show, the
        ' first add makes Item1 under the root and the second nests Item2 inside Item1.
        ' Re-selecting "0" then puts Item3 at path "0.1".
        b.ClickImage("ibAddItem")
        b.ClickImage("ibAddItem")
        b.Post("tv", "0")
        b.ClickImage("ibAddItem")
        Return b
    End Function

    <Fact>
    Public Sub OpensWithBlankMenuAndMenuTab()
        Dim b As Browser = OpenDesigner()
        Assert.Equal("<Menu Layout=""Horizontal""><Group /></Menu>", MenuXml(b))
        ' The Menu tab is the last tab in the list and is the one marked selected.
        Assert.Matches("class=""selected""><b>Menu</b></a></li></ul>", b.Html)
        Assert.Equal("Menu", SelectedTab(b))
        Assert.Contains("name=""mp$ddlMenu_Layout""", b.Html)
        Assert.Matches("<span id=""lblCopyright"" style=""[^""]*font-size:8pt;", b.Html)
        Assert.Contains("<meta charset=""utf-8"" />", b.Html)
        Assert.Matches("<input type=""image"" name=""ibNewMenu""[^>]* title=""New Menu""", b.Html)
    End Sub

    <Fact>
    Public Sub AddsAndDeletesItemsButNotTheRoot()
        Dim b As Browser = DesignerWithItems()
        Assert.Equal("<Menu Layout=""Horizontal""><Group><Item ID=""Item1"" Caption=""New Item""><Group><Item ID=""Item2"" Caption=""New Item"" /></Group></Item><Item ID=""Item3"" Caption=""New Item"" /></Group></Menu>", MenuXml(b))
        Assert.Equal("Item", SelectedTab(b))
        ' The newly added Item3, at path 0.1, becomes the selected node.
        Assert.Contains("'0.1';h.form.submit();return false;"" class=""selected""", b.Html)
        b.Post("tv", "0.0.0")
        ' "0.0.0" is Item2. Deleting it also drops Item1's emptied group from the XML.
        b.ClickImage("ibDelete")
        Assert.Equal("<Menu Layout=""Horizontal""><Group><Item ID=""Item1"" Caption=""New Item"" /><Item ID=""Item3"" Caption=""New Item"" /></Group></Menu>", MenuXml(b))
        ' Selection moves to the deleted item's parent, Item1 at 0.0.
        Assert.Contains("'0.0';h.form.submit();return false;"" class=""selected""", b.Html)
        b.Post("tv", "0")
        b.ClickImage("ibDelete")
        Assert.Equal("Menu root can't be removed.", Status(b))
    End Sub

    <Fact>
    Public Sub MovesItemsAndRefusesImpossibleMoves()
        Dim b As Browser = OpenDesigner()
        ' The root group ends up holding Item1 and then Item2, with Item2 selected because it was
        ' added last.
        b.ClickImage("ibAddItem")
        b.Post("tv", "0")
        b.ClickImage("ibAddItem")
        ' Item2 is last among its siblings, so it can't move down.
        b.ClickImage("ibMoveDown")
        Assert.Equal("Item can't move down.", Status(b))
        b.ClickImage("ibMoveUp")
        Assert.Equal("<Menu Layout=""Horizontal""><Group><Item ID=""Item2"" Caption=""New Item"" /><Item ID=""Item1"" Caption=""New Item"" /></Group></Menu>", MenuXml(b))
        ' Item2 is now first, so moving up, moving right (no earlier sibling) and moving left
        ' (already at the top level) are all refused.
        b.ClickImage("ibMoveUp")
        Assert.Equal("Item can't move up.", Status(b))
        b.ClickImage("ibMoveRight")
        Assert.Equal("Item can't move right.", Status(b))
        b.ClickImage("ibMoveLeft")
        Assert.Equal("Item can't move left.", Status(b))
        b.ClickImage("ibMoveDown")
        ' Moving down puts Item2 back after Item1; moving right then nests it in a new group
        ' inside Item1.
        b.ClickImage("ibMoveRight")
        Assert.Equal("<Menu Layout=""Horizontal""><Group><Item ID=""Item1"" Caption=""New Item""><Group><Item ID=""Item2"" Caption=""New Item"" /></Group></Item></Group></Menu>", MenuXml(b))
        b.ClickImage("ibMoveLeft")
        Assert.Equal("<Menu Layout=""Horizontal""><Group><Item ID=""Item1"" Caption=""New Item"" /><Item ID=""Item2"" Caption=""New Item"" /></Group></Menu>", MenuXml(b))
    End Sub

    <Fact>
    Public Sub SelectingANodeShowsGroupOrItemTab()
        Dim b As Browser = DesignerWithItems()
        ' Item1 holds a sub-group, and selecting it shows the Group tab. Item2, which has none,
        ' shows the Item tab.
        b.Post("tv", "0.0")
        Assert.Equal("Group", SelectedTab(b))
        Assert.Contains("name=""mp$ddlGroup_Layout""", b.Html)
        b.Post("tv", "0.0.0")
        Assert.Equal("Item", SelectedTab(b))
        ' Either attribute order of the rendered text box is accepted.
        Assert.Matches("name=""mp\$txtItem_Caption"" type=""text"" value=""New Item""|value=""New Item""[^>]*name=""mp\$txtItem_Caption""", b.Html)
    End Sub

    <Fact>
    Public Sub EditsMenuGroupAndItemProperties()
        Dim b As Browser = DesignerWithItems()
        b.Post("tv", "0.0.0")
        ' A plain post carrying the changed field is enough to apply it; no button or event target
        ' is sent.
        b.Post("mp$txtItem_Caption", "File")
        Assert.Contains("<b>File</b>", b.Html)
        b.Post("mp$txtItem_URL", "a.aspx")
        Assert.Contains("<Item ID=""Item2"" Caption=""File"" URL=""a.aspx"" />", MenuXml(b))
        Assert.Contains("<a href=""a.aspx"">File</a>", b.Html)
        b.Post("tv", "0.0")
        b.Post("mp$ddlGroup_Filter", "Shadow")
        Assert.Contains("<Group Filter=""Shadow"">", MenuXml(b))
        ' Choosing the Shadow filter adds its colour box to the Group tab.
        Assert.Contains("name=""mp$txtGroup_Filter_Shadow_Color""", b.Html)
        b.Post("mp$ddlGroup_Layout", "Horizontal")
        Assert.Contains("<Group Filter=""Shadow"" Layout=""Horizontal"">", MenuXml(b))
        b.Post("tv", "0")
        ' The source ID box appears only once ContextMenu is set to True.
        Assert.DoesNotContain("name=""mp$txtMenu_ContextMenuSourceID""", b.Html)
        b.Post("mp$ddlMenu_ContextMenu", "True")
        Assert.Contains("name=""mp$txtMenu_ContextMenuSourceID""", b.Html)
        b.Post("mp$ddlMenu_Layout", "Vertical")
        Assert.StartsWith("<Menu Layout=""Vertical"" ContextMenu=""True"">", MenuXml(b))
        ' The preview div carries the menu's attributes as they stand in the XML.
        Assert.Contains("<div id=""um"" class=""menu"" Layout=""Vertical"" ContextMenu=""True"">", b.Html)
    End Sub

    <Fact>
    Public Sub SavesMenuWithCssAndOpensItAgain()
        ' A fresh folder under /tmp/menus per run keeps runs from sharing files.
        Dim folder As String = "/tmp/menus/" & Guid.NewGuid().ToString("N")
        Directory.CreateDirectory(folder)
        ' The posted path uses backslashes, while the checks below read the same files by their
        ' slash form.
        Dim menuFile As String = folder.Replace("/", "\") & "\Menu.xml"
        Dim b As Browser = OpenDesigner()
        b.ClickImage("ibAddItem")
        b.Post("tv", "0")
        b.Post("mp$txtMenu_CssFile", "Menu.css")
        ' The CSS text is written beside the menu file, under the name set in CssFile.
        b.ClickImage("ibSaveMenu", "BrowseText", menuFile, "txtMenuCss", ".menu { color: red }")
        Assert.Equal("", Status(b))
        Assert.Contains("Caption=""New Item""", File.ReadAllText(folder & "/Menu.xml"))
        Assert.Equal(".menu { color: red }", File.ReadAllText(folder & "/Menu.css"))

        ' The menuFile query loads the menu, its CssFile value and the CSS text when the page
        ' first opens.
        b = OpenDesigner("?menuFile=" & HttpUtility.UrlEncode(menuFile))
        Assert.Equal("<Menu Layout=""Horizontal"" CssFile=""Menu.css""><Group><Item ID=""Item1"" Caption=""New Item"" /></Group></Menu>", MenuXml(b))
        Assert.Contains(">New Item</a>", b.Html)
        Assert.Contains("value=""Menu.css""", b.Html)
        Assert.Contains(".menu { color: red }</textarea>", b.Html)

        b = OpenDesigner()
        b.ClickImage("ibOpenMenu", "BrowseText", menuFile)
        Assert.Contains("<Item ID=""Item1"" Caption=""New Item"" />", MenuXml(b))
        ' A missing file leaves a status message rather than raising an error page.
        b.ClickImage("ibOpenMenu", "BrowseText", folder & "\Missing.xml")
        Assert.Equal("Menu XML file not found.", Status(b))
        Directory.Delete(folder, True)
    End Sub

    ' The designer reads and writes menu and CSS files only inside its MenuFolder (Web.config: \tmp\menus)
    <Fact>
    Public Sub KeepsMenuAndCssFilesInsideTheMenuFolder()
        Dim outside As String = "/tmp/menus-" & Guid.NewGuid().ToString("N")
        Dim inside As String = "/tmp/menus/" & Guid.NewGuid().ToString("N")
        Directory.CreateDirectory(outside)
        Directory.CreateDirectory(inside)
        Dim outsideMenu As String = outside.Replace("/", "\") & "\Menu.xml"
        Dim b As Browser = OpenDesigner()
        b.Post("mp$txtMenu_CssFile", "Menu.css")
        ' A path outside the menu folder is refused before anything is written.
        b.ClickImage("ibSaveMenu", "BrowseText", outsideMenu, "txtMenuCss", ".menu { color: red }")
        Assert.Contains("Menu XML file cannot be saved.", Status(b))
        NewDatabase()
        ' The outside path stays in the form, so the database save also reports the CSS file as
        ' refused.
        b.ClickImage("ibSaveDB", "txtConnStr", MenuDatabase, "txtMenuID", "m1")
        Assert.Contains("Menu CSS file cannot be saved.", Status(b))
        ' Neither refused save left a file outside the folder.
        Assert.Empty(Directory.GetFiles(outside))

        File.WriteAllText(outside & "/Menu.xml", "<Menu Layout=""Vertical"" CssFile=""Menu.css""><Group /></Menu>")
        File.WriteAllText(outside & "/Menu.css", ".outside { }")
        File.WriteAllText(inside & "/Menu.xml", "<Menu Layout=""Vertical"" CssFile=""Menu.css""><Group /></Menu>")
        ' A menu outside the folder is ignored when passed in the query: the page opens blank, and
        ' the button gives the same message as a missing file.
        b = OpenDesigner("?menuFile=" & HttpUtility.UrlEncode(outsideMenu))
        Assert.Equal("<Menu Layout=""Horizontal""><Group /></Menu>", MenuXml(b))
        b.ClickImage("ibOpenMenu", "BrowseText", outsideMenu)
        Assert.Equal("Menu XML file not found.", Status(b))
        b.ClickImage("ibOpenMenu", "BrowseText", inside & "/Menu.xml")
        Assert.StartsWith("<Menu Layout=""Vertical""", MenuXml(b))
        ' The inside menu's CssFile is read from the inside folder, never from the outside file of
        ' the same name.
        Assert.DoesNotContain(".outside", b.Html)
        Directory.Delete(outside, True)
        Directory.Delete(inside, True)
    End Sub

    <Fact>
    Public Sub RefreshShowsEditedCssInPreview()
        Dim b As Browser = OpenDesigner()
        ' The edited CSS goes straight into an inline style tag in the preview.
        b.ClickImage("ibRefreshMenu", "txtMenuCss", ".menu li { margin: 2px }")
        Assert.Contains("<style type=""text/css"">.menu li { margin: 2px }</style>", b.Html)
    End Sub

    <Fact>
    Public Sub PreviewItemPostsBackItsValue()
        Dim b As Browser = OpenDesigner()
        b.ClickImage("ibAddItem")
        ' The add leaves the new item selected, so this sets its postback value.
        b.Post("mp$txtItem_PostBackValue", "pb1")
        Assert.Contains("__doPostBack(&#39;um&#39;,&#39;pb1&#39;)", b.Html)
        ' Posting back with the preview's own target and argument reports the value in the status.
        b.PostBack("um", "pb1")
        Assert.Equal("PostBackValue: pb1", Status(b))
    End Sub

    <Fact>
    Public Sub DatabaseButtonsNeedConnectionStringAndMenuID()
        Dim b As Browser = OpenDesigner()
        ' Checks run in order: connection string, then MenuID, then whether the string is listed.
        b.ClickImage("ibOpenDB")
        Assert.Equal("Connection String must be provided.", Status(b))
        b.ClickImage("ibSaveDB", "txtConnStr", "Provider=Test")
        Assert.Equal("MenuID must be provided.", Status(b))
        Dim unlisted As String = "/tmp/menus-" & Guid.NewGuid().ToString("N") & ".db"
        b.ClickImage("ibSaveDB", "txtConnStr", "Data Source=" & unlisted, "txtMenuID", "m1")
        Assert.Equal("Connection String is not listed in Web.config.", Status(b))
        ' The unlisted connection string is still in the form, so opening is refused the same way.
        b.ClickImage("ibOpenDB")
        Assert.Equal("Connection String is not listed in Web.config.", Status(b))
        ' A refused connection string never creates its database file.
        Assert.False(File.Exists(unlisted))
    End Sub

    ' The connection string that the designer's Web.config lists
    Private Const MenuDatabase As String = "Data Source=/tmp/menus.db"

    ' Makes the listed database anew, from the designer's Schema.sql unless withTables is False
    Private Shared Function NewDatabase(Optional ByVal withTables As Boolean = True) As String
        Dim db As String = "/tmp/menus.db"
        ' Deleting a missing file raises no error, so this works on a first run.
        File.Delete(db)
        If withTables Then
            ' Schema.sql is found relative to the test output directory, four levels up.
            Dim schema As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../002_MenuDesigner/src/Schema.sql")
            ' Needs the sqlite3 command on the path. The quotes keep ".read" and the schema path
            ' as one argument.
            Process.Start("sqlite3", db & " "".read " & schema & """").WaitForExit()
        End If
        Return db
    End Function

    <Fact>
    Public Sub SavesMenuToDatabaseAndOpensItAgain()
        Dim db As String = NewDatabase()
        Dim b As Browser = DesignerWithItems()
        b.Post("tv", "0.0.0")
        ' A caption with & and < checks that escaping survives a database round trip.
        b.Post("mp$txtItem_Caption", "Tom & <Jerry>")
        b.Post("tv", "0.0")
        b.Post("mp$ddlGroup_Filter", "Shadow")
        Dim saved As String = MenuXml(b)
        b.ClickImage("ibSaveDB", "txtConnStr", MenuDatabase, "txtMenuID", "m1")
        ' The second save sends no connection string or MenuID, so it passes only if the first
        ' save's values stayed in the form.
        b.ClickImage("ibSaveDB")
        Assert.Equal("", Status(b))
        b.ClickImage("ibNewMenu")
        ' A new menu must clear the page, so the open that follows shows what the database
        ' returned.
        Assert.Equal("<Menu Layout=""Horizontal""><Group /></Menu>", MenuXml(b))
        b.ClickImage("ibOpenDB")
        Assert.Equal(saved, MenuXml(b))
        Assert.Contains("Tom &amp; &lt;Jerry&gt;", b.Html)

        ' The dbConnStr and dbMenuID query values load the stored menu on first open.
        b = OpenDesigner("?dbConnStr=" & HttpUtility.UrlEncode(MenuDatabase) & "&dbMenuID=m1")
        Assert.Equal(saved, MenuXml(b))
        File.Delete(db)
    End Sub

    <Fact>
    Public Sub FailedSaveToDatabaseKeepsTheStoredMenu()
        Dim db As String = NewDatabase()
        Dim b As Browser = OpenDesigner()
        b.ClickImage("ibAddItem")
        Dim saved As String = MenuXml(b)
        b.ClickImage("ibSaveDB", "txtConnStr", MenuDatabase, "txtMenuID", "m1")
        ' Only the Item element ends in " />" here, so only it gains the Extra attribute, which
        ' the table has no column for.
        b.ClickImage("ibSaveDB", "txtXml", saved.Replace(" />", " Extra=""x"" />"))
        Assert.Contains("no column named Extra", Status(b))
        b.ClickImage("ibOpenDB")
        ' The stored menu is the first save's, so the failed save changed nothing.
        Assert.Equal(saved, MenuXml(b))
        File.Delete(db)
    End Sub

    <Fact>
    Public Sub DatabaseWithoutTablesShowsTheError()
        Dim db As String = NewDatabase(False)
        Dim b As Browser = OpenDesigner()
        b.ClickImage("ibSaveDB", "txtConnStr", MenuDatabase, "txtMenuID", "m1")
        Assert.Contains("no such table", Status(b))
        b.ClickImage("ibOpenDB")
        Assert.Contains("no such table", Status(b))
        ' The database error does not stop the page from opening again.
        Assert.Contains("name=""txtXml""", OpenDesigner().Html)
        File.Delete(db)
    End Sub

End Class
