' The sample site's pages, opened and posted back as a browser does
Public Class SamplesTests

    ''' <summary>Clicks the menu item that posts back value, after checking the page offers it.</summary>
    Private Function Click(ByVal b As Browser, ByVal menu As String, ByVal value As String) As String
        ' The value is HTML-encoded as the page writes it. Checking first fails the test if the
        ' page does not offer the item, rather than posting an event it never rendered.
        Assert.Contains("__doPostBack(&#39;" & menu & "&#39;,&#39;" & HttpUtility.HtmlEncode(value) & "&#39;)", b.Html)
        Return b.PostBack(menu, value)
    End Function

    Private Function Departments(ByVal html As String) As String
        ' Takes the second cell of each two-cell row, with Skip 1 dropping the header. For rows
        ' Name|Department and Ann|Sales the result is "Sales".
        Return String.Join(",", From m As Match In Regex.Matches(html, "<td>[^<]*</td><td>([^<]*)</td>") Skip 1 Select m.Groups(1).Value)
    End Function

    <Fact>
    Public Sub PagesWithoutCodeShowTheirMenu()
        Dim b As New Browser
        ' Each entry is page:suffix, and the menu div id is "um" plus the suffix; BMW:BMW expects
        ' umBMW. The first item must be a link to an .aspx page.
        For Each page As String In ("Alaska:AA AllHorizontal:AH AllImages:AI AllVertical:AV BgImages:BI BMW:BMW ContextMenu:CM Duke:DU FedEx:FE " &
                "Fidelity:FI FilterTransition:FT ItemStatus:IS Lufthansa:LU MS:MS MTV:MT OpenOnClick:OC Philips:PH ScrollHorizontal:SH " &
                "ScrollVertical:SV SubmenuAlign:SA SubmenuOpenDirection:SOD HorizontalFrame:HF VerticalFrame:VF").Split(" "c)
            Dim parts As String() = page.Split(":"c)
            Assert.Matches("<div id=""um" & parts(1) & """ class=""menu""[^>]*><ul><li><a href=""\w+\.aspx""", b.Open("/" & parts(0) & ".aspx"))
        Next
        ' b.Html is the last page opened, VerticalFrame, whose links target the main frame.
        Assert.Contains("target=""main""", b.Html)
        Assert.Contains("id=""lblSelection""", b.Open("/Lufthansa.aspx"))
        ' every sample page the shared menu links opens
        For Each link As Match In Regex.Matches(b.Html, "href=""(\w+\.aspx)""")
            b.Open("/" & link.Groups(1).Value)
        Next
        b.Open("/Frames.aspx")
        For Each frame As String In {"HorizontalFrame.aspx", "VerticalFrame.aspx", "MainFrame.aspx"}
            Assert.Contains("src=""" & frame & """", b.Html)
        Next
        b.Open("/MainFrame.aspx")
    End Sub

    <Fact>
    Public Sub ClickedItemShowsItsPostBackValue()
        Dim b As New Browser
        For Each page As String In {"ClientServer:umCS", "HotKey:umHK", "MouseOver:umMO"}
            Dim parts As String() = page.Split(":"c)
            ' The label stays empty until an item is clicked.
            Assert.DoesNotContain("PostBackValue:", b.Open("/" & parts(0) & ".aspx"))
            Assert.Contains("<span id=""lblPostBackValue"">PostBackValue: File Open</span>", Click(b, parts(1), "File Open"))
        Next
    End Sub

    <Fact>
    Public Sub DataBoundMenuFollowsSortOrder()
        Dim b As New Browser
        ' Items come out in sort order, and Server holds its sub-items in a nested list.
        Assert.Contains("<div id=""umDB"" class=""menu"" Layout=""Horizontal""><ul><li><a href=""Alaska.aspx"">Home</a></li>" &
            "<li><a href=""AllHorizontal.aspx"">Layouts</a></li><li>Server<ul><li><a href=""ClientServer.aspx"">Client and server</a></li>" &
            "<li><a href=""MenuTimeout.aspx"">Timeouts</a></li></ul></li></ul></div>", b.Open("/DataBinding.aspx"))
    End Sub

    <Fact>
    Public Sub TimeoutsTypedReachTheMenuAndEmptyBoxesGiveEmptyOnes()
        Dim b As New Browser
        Assert.Contains("HideTimeout=""300"" ShowTimeout=""100""", b.Open("/MenuTimeout.aspx"))
        ' Submit inputs are not collected from the page, so the button's name and value are passed
        ' to make the click.
        Assert.Contains("HideTimeout=""500"" ShowTimeout=""50""", b.Post("txtHideTimeout", "500", "txtShowTimeout", "50", "btnUpdateTimeout", "Update"))
        ' Empty boxes give empty attributes rather than the earlier values or the defaults.
        Assert.Contains("HideTimeout="""" ShowTimeout=""""", b.Post("txtHideTimeout", "", "txtShowTimeout", "", "btnUpdateTimeout", "Update"))
    End Sub

    <Fact>
    Public Sub BoxesInsideTheMenuReportTheirState()
        Dim b As New Browser
        Assert.Contains("<input id=""umSC_cbMath"" type=""checkbox""", b.Open("/server_control.aspx"))
        ' Naming the checkbox as the event target stands in for its postback. A Nothing value
        ' drops the field, which is how an unchecked box posts.
        Assert.Contains(">Math is checked.<", b.Post("__EVENTTARGET", "umSC$cbMath", "umSC$cbMath", "on"))
        Assert.Contains(">Math is unchecked.<", b.Post("__EVENTTARGET", "umSC$cbMath", "umSC$cbMath", Nothing))
        ' The optional box reports "Art" until the text box renames it; "Pen & Ink" reaches the
        ' server through URL encoding.
        Assert.Contains(">Art is checked.<", b.Post("__EVENTTARGET", "umSC$cbOptional", "umSC$cbOptional", "on"))
        Assert.Contains(">Optional is set to Pen &amp; Ink.<", b.Post("__EVENTTARGET", "umSC$txtOptional", "umSC$txtOptional", "Pen & Ink"))
        Assert.Contains(">Pen &amp; Ink is unchecked.<", b.Post("__EVENTTARGET", "umSC$cbOptional", "umSC$cbOptional", Nothing))
    End Sub

    <Fact>
    Public Sub ClickedDepartmentSwapsImagesAndColour()
        Dim b As New Browser
        b.Open("/BestBuy.aspx")
        ' Each row is caption, image suffix and row colour.
        For Each pick As String() In New String()() {New String() {"Music", "Music", "#FF6600"}, New String() {"Computers", "Comp", "#CC3333"}, New String() {"Electronics", "Elec", "#319C31"}}
            Click(b, "umBB", pick(0))
            Assert.Contains("<tr id=""rowContent"" bgcolor=""" & pick(2) & """>", b.Html)
            Assert.Contains("<img src=""BestBuy_Bottom" & pick(1) & ".gif"" id=""imgBottom""", b.Html)
            ' Only the clicked department shows its _Over image.
            Assert.Single(Regex.Matches(b.Html, "_Over\.gif"))
            Assert.Contains("<img src=""BestBuy_" & pick(1) & "_Over.gif"" alt=""" & pick(0) & """ />" & pick(0) & "</a>", b.Html)
            For Each image As Match In Regex.Matches(b.Html, "src=""(\w+\.gif)""")
                ' A fresh Browser fetches each image, so b keeps its page for the next click. A
                ' missing image makes Send throw.
                Call New Browser().Open("/" & image.Groups(1).Value)
            Next
        Next
    End Sub

    <Fact>
    Public Sub DepartmentMenuFiltersTheGridByPrefix()
        Dim b As New Browser
        Dim all As String = Departments(b.Open("/ContextMenuSource.aspx"))
        ' The grid lists departments in ordinal order.
        Assert.Equal(String.Join(",", all.Split(","c).OrderBy(Function(d) d, StringComparer.Ordinal)), all)
        ' More than two departments, so a filter has something to remove.
        Assert.True(all.Split(","c).Distinct().Count() > 2)
        ' The filter matches by prefix, so "Sales" keeps "Sales East".
        Assert.Equal("Sales,Sales East", Departments(Click(b, "umDM", "Sales")))
        ' The lookahead finds the text box whichever attribute comes first, and it holds the
        ' chosen department.
        Assert.Matches("<input (?=[^>]*name=""txtDepartment"")[^>]*value=""Sales""", b.Html)
        ' a department with nobody in it leaves only the header row
        Assert.Equal("", Departments(Click(b, "umDM", "Marketing")))
        Assert.Contains("<td>Name</td><td>Department</td>", b.Html)
        ' ALL brings back the full list.
        Assert.Equal(all, Departments(Click(b, "umDM", "ALL")))
    End Sub

    <Fact>
    Public Sub StyleMenuRestylesTheGrid()
        Dim b As New Browser
        Dim all As String = Departments(b.Open("/ContextMenuSource.aspx"))
        Click(b, "umSM", "HeaderStyle - BackColor - Black")
        ' The header style set by the first click is still in place after the second.
        Assert.Matches("<tr style=""background-color:Black;"">\s*<td>Name</td>", Click(b, "umSM", "ItemStyle - ForeColor - DarkBlue"))
        ' Every data row, one per department entry, gets the item colour, and the data is
        ' unchanged.
        Assert.Equal(all.Split(","c).Length, Regex.Matches(b.Html, "<tr style=""color:DarkBlue;"">").Count)
        Assert.Equal(all, Departments(b.Html))
    End Sub

    <Fact>
    Public Sub DropDownSwitchesMenuOverlay()
        Dim b As New Browser
        Assert.DoesNotContain("MenuOverlay=", b.Open("/MenuOverlay.aspx"))
        ' The drop-down's own name as the event target, with its new value, stands in for its
        ' postback.
        Assert.Contains("<div id=""umMO"" class=""menu"" Layout=""Horizontal"" MenuOverlay=""False"">", b.PostBack("ddl", "", "ddl", "MenuOverlay Off"))
        Assert.Contains("<div id=""umMO"" class=""menu"" Layout=""Horizontal"" MenuOverlay=""True"">", b.PostBack("ddl", "", "ddl", "MenuOverlay On"))
    End Sub

    <Fact>
    Public Sub OpenedItemShowsItsPathOfCaptions()
        Dim b As New Browser
        Dim label As String = "<span id=""lblPostBackValue"">(.*?)</span>"
        ' Tags are stripped so only the label's text is compared.
        Assert.Equal("GetNavigationPath("":"", True) returns ""Start""", Regex.Replace(Regex.Match(b.Open("/HighlightPath.aspx"), label).Groups(1).Value, "<[^>]+>", ""))
        ' The href is decoded because the page encodes & in the query.
        Dim link As String = HttpUtility.HtmlDecode(Regex.Match(b.Html, "<a href=""([^""]+)"">Section B</a>").Groups(1).Value)
        Assert.Contains("?", link)
        Dim shown As String = Regex.Match(b.Open("/" & link), label).Groups(1).Value
        ' The path shows each caption from the top as a link, joined by ":".
        Assert.Contains("<a href=""HighlightPath.aspx?page=1"">Chapter</a>:<a href=""" & link & """>Section B</a>", shown)
    End Sub

End Class
