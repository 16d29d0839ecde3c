' Stand-in for the outside menu web control that the pages declare, which can't be had here.
' Written from its callers only: it renders the menu XML as nested lists with plain links and
' postback links, raises Click with the clicked item's PostBackValue, builds the menu XML from a
' DataSet of menu, group and item tables, and finds the navigation path to an item.
' No client-side menu scripting.
Namespace Karamasoft.WebControls

    Public Class MenuClickEventArgs
        Inherits EventArgs

        Private _postBackValue As String

        Public Sub New(ByVal postBackValue As String)
            _postBackValue = postBackValue
        End Sub

        Public ReadOnly Property PostBackValue() As String
            Get
                Return _postBackValue
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Controls declared inside the menu's tag are its children; a ServerControl item renders the
    ''' child whose ID is its ServerControlID.
    ''' </summary>
    <ParseChildren(False), PersistChildren(True)> _
    Public Class UltimateMenu
        Inherits Control
        Implements IPostBackEventHandler, INamingContainer

        Private Shared ReadOnly KeyColumns As String() = {"MenuID", "ParentItemID", "SortOrder", "GroupID"}
        Private _dataSource As Object

        Public Event Click(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>Path of a menu XML file, relative to the page; read when MenuSourceXml is empty.</summary>
        Public Property MenuSource() As String
            Get
                Return CStr(ViewState("MenuSource"))
            End Get
            Set(ByVal value As String)
                ViewState("MenuSource") = value
            End Set
        End Property

        Public Property MenuSourceXml() As String
            Get
                Return CStr(ViewState("MenuSourceXml"))
            End Get
            Set(ByVal value As String)
                ViewState("MenuSourceXml") = value
            End Set
        End Property

        Public Property MenuCssText() As String
            Get
                Return CStr(ViewState("MenuCssText"))
            End Get
            Set(ByVal value As String)
                ViewState("MenuCssText") = value
            End Set
        End Property

        Public Property MenuOverlay() As String
            Get
                Return CStr(ViewState("MenuOverlay"))
            End Get
            Set(ByVal value As String)
                ViewState("MenuOverlay") = value
            End Set
        End Property

        Public Property DataSource() As Object
            Get
                Return _dataSource
            End Get
            Set(ByVal value As Object)
                _dataSource = value
            End Set
        End Property

        Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            RaiseEvent Click(Me, New MenuClickEventArgs(eventArgument))
        End Sub

        ''' <summary>
        ''' Builds the menu XML from the tables UltimateMenu, UltimateMenuGroup and UltimateMenuItem.
        ''' Stored values are already XML-escaped, so they go into the text as they are.
        ''' </summary>
        Protected Overrides Sub OnDataBinding(ByVal e As EventArgs)
            MyBase.OnDataBinding(e)
            Dim ds As DataSet = TryCast(_dataSource, DataSet)
            If ds Is Nothing Then Return
            Dim sb As New StringBuilder("<Menu")
            Dim menuTable As DataTable = ds.Tables("UltimateMenu")
            If Not menuTable Is Nothing AndAlso menuTable.Rows.Count > 0 Then
                AppendAttributes(sb, menuTable.Rows(0), "ID")
            End If
            sb.Append("><Group>")
            AppendItems(sb, ds, ChildRows(ds, "MenuRoot"))
            sb.Append("</Group></Menu>")
            MenuSourceXml = sb.ToString().Replace("<Group></Group>", "<Group />")
        End Sub

        Private Sub AppendItems(ByVal sb As StringBuilder, ByVal ds As DataSet, ByVal rows As List(Of DataRow))
            For Each row As DataRow In rows
                sb.Append("<Item")
                AppendAttributes(sb, row, Nothing)
                Dim itemID As String = Convert.ToString(row("ID"))
                Dim subRows As List(Of DataRow) = ChildRows(ds, itemID)
                If subRows.Count = 0 Then
                    sb.Append(" />")
                Else
                    sb.Append("><Group")
                    Dim groupTable As DataTable = ds.Tables("UltimateMenuGroup")
                    If Not groupTable Is Nothing AndAlso row.Table.Columns.Contains("GroupID") Then
                        For Each groupRow As DataRow In groupTable.Rows
                            If Convert.ToString(groupRow("ID")) = Convert.ToString(row("GroupID")) Then AppendAttributes(sb, groupRow, "ID")
                        Next
                    End If
                    sb.Append(">")
                    AppendItems(sb, ds, subRows)
                    sb.Append("</Group></Item>")
                End If
            Next
        End Sub

        ''' <summary>The item rows under parentItemID, in SortOrder order.</summary>
        Private Function ChildRows(ByVal ds As DataSet, ByVal parentItemID As String) As List(Of DataRow)
            Dim rows As New List(Of DataRow)
            Dim itemTable As DataTable = ds.Tables("UltimateMenuItem")
            If itemTable Is Nothing Then Return rows
            For Each row As DataRow In itemTable.Rows
                If Convert.ToString(row("ParentItemID")) = parentItemID Then rows.Add(row)
            Next
            rows.Sort(Function(a As DataRow, b As DataRow) Val(Convert.ToString(a("SortOrder"))).CompareTo(Val(Convert.ToString(b("SortOrder")))))
            Return rows
        End Function

        Private Sub AppendAttributes(ByVal sb As StringBuilder, ByVal row As DataRow, ByVal idColumn As String)
            For Each col As DataColumn In row.Table.Columns
                Dim value As String = Convert.ToString(row(col))
                If value <> "" AndAlso col.ColumnName <> idColumn AndAlso Array.IndexOf(KeyColumns, col.ColumnName) < 0 Then
                    sb.Append(" " & col.ColumnName & "=""" & value & """")
                End If
            Next
        End Sub

        ''' <summary>
        ''' The captions from the top-level item down to the item whose URL matches url (empty: the
        ''' current request), joined by separator; "" when no item matches.
        ''' </summary>
        Public Function GetNavigationPath(ByVal separator As String, ByVal showLinks As Boolean, ByVal pathOnly As Boolean, ByVal url As String) As String
            Dim requestUrl As Uri = Page.Request.Url
            Dim target As Uri = requestUrl
            If url <> "" Then target = New Uri(requestUrl, url)
            Dim doc As XmlDocument = LoadMenu()
            If doc Is Nothing Then Return ""
            For Each item As XmlElement In doc.SelectNodes("//Item[@URL]")
                Dim itemUrl As New Uri(requestUrl, item.GetAttribute("URL"))
                If String.Compare(UrlPart(itemUrl, pathOnly), UrlPart(target, pathOnly), True) = 0 Then
                    Dim path As String = ""
                    Dim node As XmlNode = item
                    While node.Name = "Item"
                        Dim caption As String = CType(node, XmlElement).GetAttribute("Caption")
                        If showLinks AndAlso CType(node, XmlElement).GetAttribute("URL") <> "" Then
                            caption = "<a href=""" & HttpUtility.HtmlAttributeEncode(CType(node, XmlElement).GetAttribute("URL")) & """>" & caption & "</a>"
                        End If
                        If path = "" Then path = caption Else path = caption & separator & path
                        node = node.ParentNode.ParentNode
                    End While
                    Return path
                End If
            Next
            Return ""
        End Function

        Private Shared Function UrlPart(ByVal url As Uri, ByVal pathOnly As Boolean) As String
            If pathOnly Then Return url.AbsolutePath
            Return url.PathAndQuery
        End Function

        Private Function LoadMenu() As XmlDocument
            Dim xml As String = MenuSourceXml
            If xml = "" AndAlso MenuSource <> "" Then xml = File.ReadAllText(Page.MapPath(MenuSource))
            If xml = "" Then Return Nothing
            Dim doc As New XmlDocument
            doc.LoadXml(xml)
            Return doc
        End Function

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            ' Makes the page write its postback script for the items' postback links.
            Page.ClientScript.GetPostBackEventReference(Me, "")
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            If MenuCssText <> "" Then
                writer.Write("<style type=""text/css"">" & MenuCssText & "</style>")
            End If
            writer.Write("<div id=""" & ClientID & """ class=""menu""")
            Dim doc As XmlDocument = LoadMenu()
            If Not doc Is Nothing Then
                For Each attr As XmlAttribute In doc.DocumentElement.Attributes
                    writer.WriteAttribute(attr.Name, attr.Value, True)
                Next
            End If
            If MenuOverlay <> "" Then writer.WriteAttribute("MenuOverlay", MenuOverlay)
            writer.Write(">")
            If Not doc Is Nothing AndAlso Not doc.DocumentElement.FirstChild Is Nothing Then
                RenderGroup(writer, doc.DocumentElement.FirstChild)
            End If
            writer.Write("</div>")
        End Sub

        Private Sub RenderGroup(ByVal writer As HtmlTextWriter, ByVal group As XmlNode)
            writer.Write("<ul>")
            For Each item As XmlElement In group.SelectNodes("Item")
                If item.GetAttribute("Visible") <> "False" Then
                    writer.Write("<li>")
                    RenderItem(writer, item)
                    If Not item.FirstChild Is Nothing Then RenderGroup(writer, item.FirstChild)
                    writer.Write("</li>")
                End If
            Next
            writer.Write("</ul>")
        End Sub

        Private Sub RenderItem(ByVal writer As HtmlTextWriter, ByVal item As XmlElement)
            Dim caption As String = HttpUtility.HtmlEncode(item.GetAttribute("Caption"))
            Select Case item.GetAttribute("Type")
                Case "Separator"
                    writer.Write("<hr />")
                    Return
                Case "ServerControl"
                    Dim ctl As Control = FindControl(item.GetAttribute("ServerControlID"))
                    If Not ctl Is Nothing Then ctl.RenderControl(writer)
                    Return
                Case "Image"
                    caption = "<img src=""" & HttpUtility.HtmlAttributeEncode(item.GetAttribute("ImagePath")) & """ alt=""" & caption & """ />" & caption
            End Select
            If item.GetAttribute("Enabled") = "False" Then
                writer.Write(caption)
            ElseIf item.GetAttribute("URL") <> "" Then
                writer.Write("<a href=""" & HttpUtility.HtmlAttributeEncode(item.GetAttribute("URL")) & """")
                If item.GetAttribute("Target") <> "" Then writer.WriteAttribute("target", item.GetAttribute("Target"))
                writer.Write(">" & caption & "</a>")
            ElseIf item.GetAttribute("PostBackValue") <> "" Then
                writer.Write("<a href=""" & HttpUtility.HtmlAttributeEncode(Page.ClientScript.GetPostBackClientHyperlink(Me, item.GetAttribute("PostBackValue"))) & """>" & caption & "</a>")
            Else
                writer.Write(caption)
            End If
        End Sub

    End Class

End Namespace
