' A small stand-in for the tree view, tab strip and multi-page web controls the menu designer page uses,
' written from its callers: only the members the page calls and what its markup needs.
Namespace Microsoft.Web.UI.WebControls

    Public MustInherit Class BaseChildNode
        Public Property ID As String
        Public Property Text As String
    End Class

    ' The page parser would make a page field of a markup node's ID (and fails on "Menu Root"), so the
    ' builder drops it: the page replaces the markup's first node before it reads any ID.
    Public Class TreeNodeBuilder
        Inherits ControlBuilder

        Public Overrides Sub Init(ByVal parser As TemplateParser, ByVal parentBuilder As ControlBuilder, ByVal type As Type, ByVal tagName As String, ByVal id As String, ByVal attribs As System.Collections.IDictionary)
            For Each k As String In New System.Collections.ArrayList(attribs.Keys)
                If String.Compare(k, "id", True) = 0 Then attribs.Remove(k)
            Next
            MyBase.Init(parser, parentBuilder, type, tagName, Nothing, attribs)
        End Sub
    End Class

    <ControlBuilder(GetType(TreeNodeBuilder))> _
    Public Class TreeNode
        Inherits BaseChildNode
        Friend Owner As TreeNodeCollection
        Public ReadOnly Property Nodes As TreeNodeCollection

        Public Sub New()
            Nodes = New TreeNodeCollection(Nothing, Me)
        End Sub

        ' The parent TreeNode, or the TreeView for a top node.
        Public ReadOnly Property Parent() As Object
            Get
                If Owner Is Nothing Then Return Nothing
                If Owner.OwnerNode Is Nothing Then Return Owner.OwnerTree
                Return Owner.OwnerNode
            End Get
        End Property

        ' The path of positions, e.g. "0.2" for the third child of the first top node.
        Public Function GetNodeIndex() As String
            If Owner Is Nothing Then Return ""
            Dim index As String = CStr(Owner.IndexOf(Me))
            If Owner.OwnerNode Is Nothing Then Return index
            Return Owner.OwnerNode.GetNodeIndex() & "." & index
        End Function

        Public Sub Remove()
            If Owner Is Nothing Then Return
            Dim p As Object = Parent
            While TypeOf p Is TreeNode
                p = CType(p, TreeNode).Parent
            End While
            Dim index As String = GetNodeIndex()
            Owner.Remove(Me)
            Dim tv As TreeView = TryCast(p, TreeView)
            If Not tv Is Nothing Then
                Dim sel As String = tv.SelectedNodeIndex
                If sel = index OrElse sel.StartsWith(index & ".") Then tv.SelectedNodeIndex = "0"
            End If
        End Sub
    End Class

    Public Class TreeNodeCollection
        Inherits System.Collections.CollectionBase
        Friend OwnerTree As TreeView
        Friend OwnerNode As TreeNode

        Friend Sub New(ByVal tree As TreeView, ByVal node As TreeNode) ' one of them is Nothing
            OwnerTree = tree
            OwnerNode = node
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As TreeNode
            Get
                Return CType(List(index), TreeNode)
            End Get
        End Property

        Public Sub Add(ByVal node As TreeNode)
            List.Add(node)
        End Sub

        Public Sub Remove(ByVal node As TreeNode)
            List.Remove(node)
        End Sub

        Friend Function IndexOf(ByVal node As TreeNode) As Integer
            Return List.IndexOf(node)
        End Function

        Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
            CType(value, TreeNode).Owner = Me
        End Sub

        Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
            CType(value, TreeNode).Owner = Nothing
        End Sub
    End Class

    Public Class TreeViewSelectEventArgs
        Inherits EventArgs
        Public Property OldNode As String
        Public Property NewNode As String

        Public Sub New(ByVal oldNode As String, ByVal newNode As String)
            Me.OldNode = oldNode
            Me.NewNode = newNode
        End Sub
    End Class

    Public Delegate Sub SelectEventHandler(ByVal sender As Object, ByVal e As TreeViewSelectEventArgs)

    ' Clicking a node posts the form with the node's index in the field named after the tree (its UniqueID).
    <ParseChildren(True, "Nodes")> _
    Public Class TreeView
        Inherits WebControl
        Implements IPostBackDataHandler
        Private _oldIndex As String
        Public Event SelectedIndexChange As SelectEventHandler

        <PersistenceMode(PersistenceMode.InnerDefaultProperty)> _
        Public ReadOnly Property Nodes As TreeNodeCollection

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
            Nodes = New TreeNodeCollection(Me, Nothing)
        End Sub

        Public Property SelectedNodeIndex() As String
            Get
                Dim o As Object = ViewState("SelectedNodeIndex")
                If o Is Nothing Then Return "0"
                Return CStr(o)
            End Get
            Set(ByVal Value As String)
                ViewState("SelectedNodeIndex") = Value
            End Set
        End Property

        ' The node at an index such as "0.2", or Nothing when there is none.
        Public Function GetNodeFromIndex(ByVal index As String) As TreeNode
            If index Is Nothing OrElse index = "" Then Return Nothing
            Dim nodes As TreeNodeCollection = Me.Nodes
            Dim node As TreeNode = Nothing
            For Each part As String In index.Split("."c)
                Dim i As Integer
                If Not Integer.TryParse(part, i) OrElse i < 0 OrElse i >= nodes.Count Then Return Nothing
                node = nodes(i)
                nodes = node.Nodes
            Next
            Return node
        End Function

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)
            If Not Page Is Nothing Then Page.RegisterRequiresPostBack(Me)
        End Sub

        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim posted As String = postCollection(UniqueID)
            If posted Is Nothing OrElse posted = "" OrElse posted = SelectedNodeIndex Then Return False
            _oldIndex = SelectedNodeIndex
            SelectedNodeIndex = posted
            Return True
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            RaiseEvent SelectedIndexChange(Me, New TreeViewSelectEventArgs(_oldIndex, SelectedNodeIndex))
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            writer.Write("<input type=""hidden"" name=""" & UniqueID & """ id=""" & ClientID & "_State"" value="""" />")
            RenderNodes(writer, Nodes)
        End Sub

        ''' <summary>
        ''' This stub writes every node's children, fully open, on each render. The IE Web Controls
        ''' tree view shows a node's children only while the node is expanded and can expand or
        ''' collapse it in the browser.
        ''' </summary>
        Private Sub RenderNodes(ByVal writer As HtmlTextWriter, ByVal nodes As TreeNodeCollection)
            If nodes.Count = 0 Then Return
            writer.Write("<ul>")
            For Each node As TreeNode In nodes
                Dim index As String = node.GetNodeIndex()
                Dim text As String = HttpUtility.HtmlEncode(node.Text)
                writer.Write("<li><a href=""#"" onclick=""var h=document.getElementById('" & ClientID & "_State');h.value='" & index & "';h.form.submit();return false;""")
                If index = SelectedNodeIndex Then
                    writer.Write(" class=""selected""><b>" & text & "</b></a>")
                Else
                    writer.Write(">" & text & "</a>")
                End If
                RenderNodes(writer, node.Nodes)
                writer.Write("</li>")
            Next
            writer.Write("</ul>")
        End Sub
    End Class

    Public MustInherit Class TabItem
        Public Property Enabled As Boolean = True
    End Class

    Public Class Tab
        Inherits TabItem
        Public Property Text As String
    End Class

    Public Class TabSeparator
        Inherits TabItem
    End Class

    Public Class TabItemCollection
        Inherits System.Collections.CollectionBase

        Default Public ReadOnly Property Item(ByVal index As Integer) As TabItem
            Get
                Return CType(List(index), TabItem)
            End Get
        End Property

        Public Sub Add(ByVal item As TabItem)
            List.Add(item)
        End Sub
    End Class

    ' Items hold tabs and separators in markup order; SelectedIndex counts tabs only.
    ' An enabled tab posts back with its tab position as event argument.
    <ParseChildren(True, "Items")> _
    Public Class TabStrip
        Inherits WebControl
        Implements IPostBackEventHandler

        <PersistenceMode(PersistenceMode.InnerDefaultProperty)> _
        Public ReadOnly Property Items As New TabItemCollection

        ' The ID of the MultiPage whose page views follow the tabs.
        Public Property TargetID As String

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        Public Property SelectedIndex() As Integer
            Get
                Dim o As Object = ViewState("SelectedIndex")
                If o Is Nothing Then Return 0
                Return CInt(o)
            End Get
            Set(ByVal Value As Integer)
                ViewState("SelectedIndex") = Value
            End Set
        End Property

        Private Function TabAt(ByVal tabIndex As Integer) As Tab
            Dim n As Integer = 0
            For Each it As TabItem In Items
                If TypeOf it Is Tab Then
                    If n = tabIndex Then Return CType(it, Tab)
                    n += 1
                End If
            Next
            Return Nothing
        End Function

        Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            Dim i As Integer
            If Not Integer.TryParse(eventArgument, i) Then Return
            Dim t As Tab = TabAt(i)
            If Not t Is Nothing AndAlso t.Enabled Then SelectedIndex = i
        End Sub

        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            MyBase.LoadViewState(savedState)
            Dim flags As String = CStr(ViewState("TabsEnabled"))
            If flags Is Nothing Then Return
            For i As Integer = 0 To Math.Min(flags.Length, Items.Count) - 1
                Items(i).Enabled = (flags.Chars(i) = "1"c)
            Next
        End Sub

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            Dim flags As String = ""
            For Each it As TabItem In Items
                flags &= IIf(it.Enabled, "1", "0")
            Next
            ViewState("TabsEnabled") = flags
            If TargetID <> "" Then
                Dim mp As MultiPage = TryCast(NamingContainer.FindControl(TargetID), MultiPage)
                If Not mp Is Nothing Then mp.SelectedIndex = SelectedIndex
            End If
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            Dim n As Integer = 0
            For Each it As TabItem In Items
                If TypeOf it Is Tab Then
                    Dim text As String = HttpUtility.HtmlEncode(CType(it, Tab).Text)
                    If n = SelectedIndex Then text = "<b>" & text & "</b>"
                    If it.Enabled Then
                        ' In this stub, every enabled tab is a postback link and the selection
                        ' changes only on the server. The IE Web Controls tab strip switches tabs
                        ' in the browser and posts back only when AutoPostBack is set.
                        writer.Write("<a href=""javascript:" & HttpUtility.HtmlAttributeEncode(Page.ClientScript.GetPostBackEventReference(Me, CStr(n))) & """")
                        If n = SelectedIndex Then writer.Write(" class=""selected""")
                        writer.Write(">" & text & "</a>")
                    Else
                        writer.Write("<span class=""disabled"">" & text & "</span>")
                    End If
                    n += 1
                Else
                    writer.Write(" | ")
                End If
            Next
        End Sub
    End Class

    ' Lets the markup write <prefix:PageView> inside a MultiPage without runat="server".
    Public Class MultiPageBuilder
        Inherits ControlBuilder

        Public Overrides Function GetChildControlType(ByVal tagName As String, ByVal attribs As System.Collections.IDictionary) As Type
            If String.Compare(tagName.Substring(tagName.IndexOf(":") + 1), "PageView", True) = 0 Then Return GetType(PageView)
            Return Nothing
        End Function
    End Class

    ' Holds PageViews and shows only the one at SelectedIndex; FindControl searches all of them.
    <ParseChildren(False), PersistChildren(True), ControlBuilder(GetType(MultiPageBuilder))> _
    Public Class MultiPage
        Inherits WebControl
        Implements INamingContainer

        Public Property SelectedIndex As Integer ' set by the TabStrip that targets it

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            Dim n As Integer = 0
            For Each c As Control In Controls
                If TypeOf c Is PageView Then
                    If n = SelectedIndex Then c.RenderControl(writer)
                    n += 1
                End If
            Next
        End Sub
    End Class

    <ParseChildren(False), PersistChildren(True)> _
    Public Class PageView
        Inherits WebControl

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub
    End Class

End Namespace
