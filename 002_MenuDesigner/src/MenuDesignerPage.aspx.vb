Imports System.IO
Imports System.Xml
Imports System.Xml.XmlTextWriter
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports MenuDesigner.MenuDesignerCore
Imports System.Data.OleDb
Imports System.Configuration
Imports Microsoft.Win32

''' <summary>
''' Web form that edits a menu tree held by the menu field as XML. txtXml carries the menu between
''' requests: Page_Load rebuilds menu from it on each postback before any handler runs, and handlers
''' write their changes back through SaveMenuXml. The tv tree and the property tabs inside mp are
''' views rebuilt from that XML. Menus are loaded from and saved to an XML file inside the
''' configured menu folder, or to three database tables through OleDb.
''' </summary>
Public Class MenuDesignerPage
	Inherits System.Web.UI.Page

    Protected WithEvents imgKaramasoft As System.Web.UI.WebControls.Image
    Protected WithEvents lblHeader As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Serialized menu XML that survives postbacks. Page_Load parses it into menu, SaveMenuXml
    ''' overwrites it after each change, and Page_PreRender passes it to um for the preview.
    ''' </summary>
    Protected WithEvents txtXml As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Counter used to build new item IDs of the form "Item" &amp; n. It is reset to "0" for a
    ''' blank menu and set to the highest numeric suffix after a load, so new IDs continue past
    ''' those already in the menu.
    ''' </summary>
    Protected WithEvents txtItemCount As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblMenuSource As System.Web.UI.WebControls.Label
    Protected WithEvents lblStatus As System.Web.UI.WebControls.Label
    Protected WithEvents lblDHTMLMenu As System.Web.UI.WebControls.Label
    Protected WithEvents lblMenuTree As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Its Visible flag is the unsaved-changes marker. The confirm scripts added in Page_Load look
    ''' for its element by ID, and an invisible server control is not rendered, so the prompt
    ''' appears only while this flag is set.
    ''' </summary>
    Protected WithEvents lblMenuModified As System.Web.UI.WebControls.Label
    Protected WithEvents lblMenuProperties As System.Web.UI.WebControls.Label
    Protected WithEvents lblConnStr As System.Web.UI.WebControls.Label
    Protected WithEvents lblCopyright As System.Web.UI.WebControls.Label
    Protected WithEvents tv As Microsoft.Web.UI.WebControls.TreeView
    Protected WithEvents ts As Microsoft.Web.UI.WebControls.TabStrip
    Protected WithEvents mp As Microsoft.Web.UI.WebControls.MultiPage
    ''' <summary>
    ''' CSS text edited alongside the menu. It is filled by InitializeMenuCssText from the file
    ''' named by the CssFile property, written back by SaveCssFile, and handed to um in
    ''' Page_PreRender.
    ''' </summary>
    Protected WithEvents txtMenuCss As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblMenuCss As System.Web.UI.WebControls.Label
    Protected WithEvents BrowseText As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents ibAddItem As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ibDelete As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ibMoveUp As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ibMoveDown As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ibMoveLeft As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ibMoveRight As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ibRefreshMenu As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ibSaveMenu As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ibOpenMenu As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ibNewMenu As System.Web.UI.WebControls.ImageButton
    Protected WithEvents imgLblLeft2 As System.Web.UI.WebControls.Image
    Protected WithEvents imgLblLeft1 As System.Web.UI.WebControls.Image
    Protected WithEvents ibSaveDB As System.Web.UI.WebControls.ImageButton
    Protected WithEvents imgLblLeft3 As System.Web.UI.WebControls.Image
    Protected WithEvents ibOpenDB As System.Web.UI.WebControls.ImageButton
    Protected WithEvents txtMenuID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtConnStr As System.Web.UI.WebControls.TextBox
    Protected WithEvents imgLblLeft6 As System.Web.UI.WebControls.Image
    Protected WithEvents imgLblLeft5 As System.Web.UI.WebControls.Image
    Protected WithEvents um As Karamasoft.WebControls.UltimateMenu
    Protected WithEvents imgLblLeft4 As System.Web.UI.WebControls.Image
    ''' <summary>
    ''' ID that ClearTreeView gives the tree's root node. Loaders set selectedItemID to it so the
    ''' rebuilt tree selects the root, which the handlers recognize by node index "0".
    ''' </summary>
    Const MENU_ROOT_ITEM_ID As String = "Menu Root"
    Const MATCH_PATH_AND_QUERY As String = "MatchPathAndQuery"
    Const MATCH_PATH_ONLY As String = "MatchPathOnly"
    ''' <summary>
    ''' Sentinel that GetRegistryValue returns when the key or value is missing or the read fails;
    ''' IEWebControlsInstalled compares against it.
    ''' </summary>
    Const STRING_NOT_FOUND_IN_REGISTRY As String = "StringNotFoundInRegistry"
    ''' <summary>
    ''' A new instance is built for every request and starts empty. On postbacks it holds the page's
    ''' menu only after Page_Load has reloaded it from txtXml.
    ''' </summary>
    Private menu As New MenuDesignerCore
    ''' <summary>
    ''' ID of the item the property tabs act on. On a postback it is read from the tree's selected
    ''' node in Page_Load. Handlers reassign it before RefreshPage so that LoadGroup reselects the
    ''' intended node.
    ''' </summary>
    Private selectedItemID As String
    ''' <summary>
    ''' Running number for group IDs ("Group1", "Group2", ...) built in SaveGroupToDB. It starts at
    ''' 0 with each new page instance, so every database save numbers its groups from Group1.
    ''' </summary>
    Private groupCount As Integer = 0

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' First request: fill the dropdown choices, take menuFile, dbConnStr and dbMenuID from the
    ''' request, then load a file, a database menu or a blank menu, in that order of preference.
    ''' Postback: reload menu from txtXml and rebuild the tree while keeping the node the user had
    ''' selected. Any exception replaces the status with the IE WebControls FAQ link.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            InitializeControls()
            If Page.IsPostBack = False Then
                If IEWebControlsInstalled() Then
                    ' Dropdown items are added only on the first request. On postbacks the lists
                    ' keep their items through view state, and FindByText later relies on the
                    ' exact texts added here.
                    InitializeTabs()
                    ' Request.Item searches the query string, form, cookies and server variables,
                    ' so a link to this page can preselect the file or the database menu.
                    If Not Request.Item("menuFile") Is Nothing Then
                        BrowseText.Value = Request.Item("menuFile")
                    End If
                    If Not Request.Item("dbConnStr") Is Nothing Then
                        txtConnStr.Text = Request.Item("dbConnStr")
                    End If
                    If Not Request.Item("dbMenuID") Is Nothing Then
                        txtMenuID.Text = Request.Item("dbMenuID")
                    End If
                    ' A file is opened only if it exists and lies inside the MenuFolder setting.
                    ' Otherwise the code falls through to the database branch, which needs both a
                    ' connection string and a menu ID, and then to the blank menu.
                    If BrowseText.Value <> "" AndAlso File.Exists(BrowseText.Value) AndAlso InMenuFolder(BrowseText.Value) Then
                        LoadMenuFromFile()
                    ElseIf txtConnStr.Text <> "" And txtMenuID.Text <> "" Then
                        LoadMenuFromDatabase()
                    Else
                        LoadBlankMenu()
                        ' ChangeCssFile acts only when the named file does not exist. In that case
                        ' a cssFile request value other than "null" becomes the blank menu's
                        ' CssFile, ready for the first save.
                        If BrowseText.Value <> "" Then
                            ChangeCssFile(BrowseText.Value)
                        End If
                    End If
                Else
                    lblStatus.Text = "<A HREF=""Documents/FAQ.htm#Q2"" target=""_blank""><font color=red>Menu tree cannot be loaded. Click here to see FAQ about Microsoft IE WebControls.</font></A>"
                End If
            Else
                ' The confirm prompts are attached on postbacks only and only once, because the
                ' attributes persist in view state. The first rendered page therefore has no
                ' prompt. Later pages prompt only while lblMenuModified is rendered.
                If ibNewMenu.Attributes.Item("onclick") Is Nothing Then
                    ibNewMenu.Attributes.Add("onclick", "return (!document.getElementById('lblMenuModified') || confirm('Please make sure you saved your current menu. Are you sure you want to open a new one?'));")
                End If
                If ibOpenMenu.Attributes.Item("onclick") Is Nothing Then
                    ibOpenMenu.Attributes.Add("onclick", "return (!document.getElementById('lblMenuModified') || confirm('Please make sure you saved your current menu. Are you sure you want to open a new one?'));")
                End If
                If ibOpenDB.Attributes.Item("onclick") Is Nothing Then
                    ibOpenDB.Attributes.Add("onclick", "return (!document.getElementById('lblMenuModified') || confirm('Please make sure you saved your current menu. Are you sure you want to open a new one?'));")
                End If
                ' menu must be rebuilt here, before the click and change handlers run, because
                ' every handler reads or modifies menu.
                LoadMenuXml()
                Dim selectedNodeIndex As String
                ' LoadMenuIntoTreeView clears tv, and LoadGroup reselects by selectedItemID, which
                ' has not been set yet in this request. Saving the index before the rebuild and
                ' restoring it afterwards keeps the user's selection.
                selectedNodeIndex = tv.SelectedNodeIndex
                LoadMenuIntoTreeView()
                tv.SelectedNodeIndex = selectedNodeIndex
                ' The node IDs come from LoadGroup (item IDs) or from ClearTreeView (the root ID),
                ' so this recovers the ID of the item the tabs should edit.
                selectedItemID = CType(tv.GetNodeFromIndex(selectedNodeIndex), Microsoft.Web.UI.WebControls.BaseChildNode).ID
                ' Clears the previous request's message. Handlers run after Page_Load and set a
                ' new message when they refuse an action.
                lblStatus.Text = ""
            End If
        Catch ex As Exception
            lblStatus.Text = "<A HREF=""Documents/FAQ.htm#Q2"" target=""_blank""><font color=red>Menu tree cannot be loaded. Click here to see FAQ about Microsoft IE WebControls.</font></A>"
        End Try
    End Sub


    ''' <summary>
    ''' The registry is probed only when the appSetting is exactly "False". A missing setting
    ''' compares as an empty string in VB, so it returns True without a probe. With the probe, True
    ''' means the IEWebControls assembly-folder key exists and has a default value.
    ''' </summary>
    Private Function IEWebControlsInstalled() As Boolean
        If System.Configuration.ConfigurationSettings.AppSettings.Item("IEWebControlsInstalled") = "False" Then
            Dim regValue As String
            regValue = GetRegistryValue("SOFTWARE\Microsoft\.NETFramework\AssemblyFolders\IEWebControls\", "")
            If regValue = STRING_NOT_FOUND_IN_REGISTRY Then
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reads a value under HKEY_LOCAL_MACHINE. When OpenSubKey returns Nothing, the GetValue call
    ''' throws and the Catch returns the sentinel. A missing value yields the sentinel through
    ''' GetValue's default argument, and any other error (for example, no permission) also returns
    ''' it.
    ''' </summary>
    Private Function GetRegistryValue(ByVal sKey As String, ByVal sValueName As String) As String
        Dim sVal As String
        Dim oReg As RegistryKey

        Try
            oReg = Registry.LocalMachine
            oReg = oReg.OpenSubKey(sKey)
            sVal = CStr(oReg.GetValue(sValueName, STRING_NOT_FOUND_IN_REGISTRY))
        Catch oEx As Exception
            sVal = STRING_NOT_FOUND_IN_REGISTRY
        Finally
            ' oReg is Nothing when the subkey was not found, because the OpenSubKey result
            ' replaced the LocalMachine reference. In that case there is nothing to close.
            If Not oReg Is Nothing Then
                oReg.Close()
            End If
        End Try

        Return sVal
    End Function

	''' <summary>
	''' PreRender comes after all event handlers, so the preview gets the txtXml and txtMenuCss
	''' values as they stand after this request's edits, loads and saves.
	''' </summary>
	Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
		um.MenuSourceXml = txtXml.Text
		um.MenuCssText = txtMenuCss.Text
	End Sub

    Private Sub InitializeControls()
        Page.ID = "UltimateMenuDesigner"
		lblCopyright.Text = ChrW(169) & " 2005 Example Software Inc. All rights reserved."
        lblCopyright.Visible = True
        lblCopyright.Font.Name = "Verdana"
        lblCopyright.Font.Size = FontUnit.Point(8)
		lblCopyright.BackColor = Color.White
		lblCopyright.ForeColor = Color.SteelBlue
		lblCopyright.Style.Add("POSITION", "absolute")
		lblCopyright.Style.Add("LEFT", "5px")
		lblCopyright.Style.Add("TOP", "598px")
		lblCopyright.Style.Add("Z-INDEX", "999")
    End Sub

    ''' <summary>
    ''' The order matters. The root is selected before RefreshPage, so the tree and RefreshTabs show
    ''' the menu tab, and LoadMenuProperties then fills that tab. The modified flag is hidden last
    ''' because SaveMenuXml inside RefreshPage raises it whenever the XML changed. A counter of "0"
    ''' makes the first new item Item1.
    ''' </summary>
    Private Sub LoadBlankMenu()
        menu.LoadBlank()
        txtMenuCss.Text = ""
        txtItemCount.Text = "0"
        selectedItemID = MENU_ROOT_ITEM_ID
        RefreshPage()
        LoadMenuProperties()
        lblMenuModified.Visible = False
    End Sub

    Private Sub LoadMenuXml()
        menu.LoadXml(txtXml.Text)
    End Sub

    ''' <summary>
    ''' Compares before overwriting, so the flag is raised only when the serialized menu differs
    ''' from what the page carried. This method never clears the flag; only loads and saves do.
    ''' </summary>
    Private Sub SaveMenuXml()
        If txtXml.Text <> menu.GetMenu() Then
            lblMenuModified.Visible = True
        End If
        txtXml.Text = menu.GetMenu()
    End Sub

    ''' <summary>
    ''' Order: persist the XML first, then rebuild the tree from it (LoadGroup reselects
    ''' selectedItemID), then RefreshTabs, which reads tv.SelectedNodeIndex to choose which tab
    ''' applies.
    ''' </summary>
    Private Sub RefreshPage()
        SaveMenuXml()
        LoadMenuIntoTreeView()
        RefreshTabs()
    End Sub

    ''' <summary>
    ''' Picks the tab from the selected node. Index "0" is the root and shows the menu tab alone. A
    ''' node with children is an item owning a group, so both group and item properties load and tab
    ''' index 1 is selected. A leaf loads only item properties and selects tab index 2. Only tab
    ''' items 0, 2 and 4 have their Enabled state changed.
    ''' </summary>
    Private Sub RefreshTabs()
        Dim fSelectedNodeIndex As String = tv.SelectedNodeIndex
        ' The child count of the selected tree node decides between the group case and the leaf
        ' case.
        Dim nbOfSub As Integer = tv.GetNodeFromIndex(fSelectedNodeIndex).Nodes.Count
        If fSelectedNodeIndex = "0" Then
            ts.SelectedIndex = 0
            ts.Items(0).Enabled = True
            ts.Items(2).Enabled = False
            ts.Items(4).Enabled = False
        ElseIf nbOfSub > 0 Then
            LoadGroupProperties(selectedItemID)
            LoadItemProperties(selectedItemID)
            ts.SelectedIndex = 1
            ts.Items(0).Enabled = False
            ts.Items(2).Enabled = True
            ts.Items(4).Enabled = True
        Else
            LoadItemProperties(selectedItemID)
            ts.SelectedIndex = 2
            ts.Items(0).Enabled = False
            ts.Items(2).Enabled = False
            ts.Items(4).Enabled = True
        End If
    End Sub

    Private Sub InitializeTabs()
        InitializeMenuTab()
        InitializeGroupTab()
        InitializeItemTab()
    End Sub

    ''' <summary>
    ''' Fills the menu-tab choice lists. LoadMenuProperties selects entries with Items.FindByText,
    ''' so a stored property value must equal one of these texts exactly. Otherwise FindByText
    ''' returns Nothing and setting Selected throws.
    ''' </summary>
    Private Sub InitializeMenuTab()
        Dim ddl As DropDownList
        ' The lists are found by ID inside mp. A missing ID makes the cast yield Nothing, and the
        ' Items access that follows throws.
        ddl = CType(mp.FindControl("ddlMenu_Layout"), DropDownList)
        ddl.Items.Add("Horizontal")
        ddl.Items.Add("Vertical")
        ddl = CType(mp.FindControl("ddlMenu_ContextMenu"), DropDownList)
        ddl.Items.Add("False")
        ddl.Items.Add("True")
        ddl = CType(mp.FindControl("ddlMenu_OpenOnClick"), DropDownList)
        ddl.Items.Add("False")
        ddl.Items.Add("True")
        ddl = CType(mp.FindControl("ddlMenu_HighlightPath"), DropDownList)
        ddl.Items.Add("False")
        ddl.Items.Add("True")
        ddl = CType(mp.FindControl("ddlMenu_DisableSelectedItem"), DropDownList)
        ddl.Items.Add("False")
        ddl.Items.Add("True")
        ddl = CType(mp.FindControl("ddlMenu_PathFindingMethod"), DropDownList)
        ddl.Items.Add(MATCH_PATH_AND_QUERY)
        ddl.Items.Add(MATCH_PATH_ONLY)
        ddl = CType(mp.FindControl("ddlMenu_ShowPath"), DropDownList)
        ddl.Items.Add("False")
        ddl.Items.Add("True")
        ddl = CType(mp.FindControl("ddlMenu_TabView"), DropDownList)
        ddl.Items.Add("False")
        ddl.Items.Add("True")
        ddl = CType(mp.FindControl("ddlMenu_MenuOverlay"), DropDownList)
        ddl.Items.Add("False")
        ddl.Items.Add("True")
        ' True is listed first here, so before LoadMenuProperties runs, this list starts on True,
        ' unlike the False-first lists above.
        ddl = CType(mp.FindControl("ddlMenu_UseDefaultRightIcon"), DropDownList)
        ddl.Items.Add("True")
        ddl.Items.Add("False")
        ddl = CType(mp.FindControl("ddlMenu_UseArrowForNoOnClick"), DropDownList)
        ddl.Items.Add("True")
        ddl.Items.Add("False")
        ' The Nowrap lists have a third choice, "Default", in addition to True and False.
        ddl = CType(mp.FindControl("ddlMenu_MenuItemNowrap"), DropDownList)
        ddl.Items.Add("Default")
        ddl.Items.Add("True")
        ddl.Items.Add("False")
        ddl = CType(mp.FindControl("ddlMenu_DefaultItemNowrap"), DropDownList)
        ddl.Items.Add("Default")
        ddl.Items.Add("True")
        ddl.Items.Add("False")
    End Sub

    ''' <summary>
    ''' Fills the group-tab lists: layout, the four direction and align lists, scrolling, filter and
    ''' transition, plus the sub-option lists that LoadGroupProperties shows for each filter and
    ''' transition choice.
    ''' </summary>
    Private Sub InitializeGroupTab()
        Dim ddl As DropDownList
        ddl = CType(mp.FindControl("ddlGroup_Layout"), DropDownList)
        ddl.Items.Add("Vertical")
        ddl.Items.Add("Horizontal")
        ' The helpers take ddl ByRef and point it at their own lists. After these calls ddl no
        ' longer refers to ddlGroup_Layout, and the next FindControl reassigns it before it is
        ' used again.
        InitializeLayoutVerticalOpenDirection(ddl)
        InitializeLayoutVerticalAlign(ddl)
        InitializeLayoutHorizontalOpenDirection(ddl)
        InitializeLayoutHorizontalAlign(ddl)
        ddl = CType(mp.FindControl("ddlGroup_Scrolling"), DropDownList)
        ddl.Items.Add("False")
        ddl.Items.Add("True")
        ddl = CType(mp.FindControl("ddlGroup_AutoScrollHeight"), DropDownList)
        ddl.Items.Add("False")
        ddl.Items.Add("True")
        ddl = CType(mp.FindControl("ddlGroup_Filter"), DropDownList)
        ' These texts are compared literally in LoadGroupProperties to decide which filter
        ' sub-panel to show. Renaming one here would leave its panel hidden.
        ddl.Items.Add("None")
        ddl.Items.Add("Transparent")
        ddl.Items.Add("Rotation")
        ddl.Items.Add("DropShadow")
        ddl.Items.Add("Gradient")
        ddl.Items.Add("Shadow")
        InitializeFilterBasicImage(ddl)
        InitializeFilterGradient(ddl)
        ddl = CType(mp.FindControl("ddlGroup_Transition"), DropDownList)
        ' As with filters, the transition texts double as the keys for choosing the sub-panel in
        ' LoadGroupProperties.
        ddl.Items.Add("None")
        ddl.Items.Add("Fade")
        ddl.Items.Add("GradientWipe")
        ddl.Items.Add("Iris")
        ddl.Items.Add("Pixelate")
        ddl.Items.Add("RandomDissolve")
        ddl.Items.Add("Wheel")
        InitializeTransitionGradientWipe(ddl)
        InitializeTransitionIris(ddl)
        ddl = CType(mp.FindControl("ddlGroup_DefaultItemNowrap"), DropDownList)
        ddl.Items.Add("Default")
        ddl.Items.Add("True")
        ddl.Items.Add("False")
    End Sub

    ''' <summary>
    ''' Fills the VerticalOpenDirection list (Auto, Up, Down). The passed ddl is left pointing at
    ''' that list.
    ''' </summary>
    Private Sub InitializeLayoutVerticalOpenDirection(ByRef ddl As DropDownList)
        ddl = CType(mp.FindControl("ddlGroup_VerticalOpenDirection"), DropDownList)
        ddl.Items.Add("Auto")
        ddl.Items.Add("Up")
        ddl.Items.Add("Down")
    End Sub

    ''' <summary>
    ''' Fills the VerticalAlign list; like the other helpers it repoints the caller's ddl.
    ''' </summary>
    Private Sub InitializeLayoutVerticalAlign(ByRef ddl As DropDownList)
        ddl = CType(mp.FindControl("ddlGroup_VerticalAlign"), DropDownList)
        ddl.Items.Add("Auto")
        ddl.Items.Add("Top")
        ddl.Items.Add("Middle")
        ddl.Items.Add("Bottom")
    End Sub

    Private Sub InitializeLayoutHorizontalOpenDirection(ByRef ddl As DropDownList)
        ddl = CType(mp.FindControl("ddlGroup_HorizontalOpenDirection"), DropDownList)
        ddl.Items.Add("Auto")
        ddl.Items.Add("Left")
        ddl.Items.Add("Right")
    End Sub

    Private Sub InitializeLayoutHorizontalAlign(ByRef ddl As DropDownList)
        ddl = CType(mp.FindControl("ddlGroup_HorizontalAlign"), DropDownList)
        ddl.Items.Add("Auto")
        ddl.Items.Add("Left")
        ddl.Items.Add("Center")
        ddl.Items.Add("Right")
    End Sub

    ''' <summary>
    ''' Fills the Filter_Rotation_Rotation list with "0" to "3".
    ''' </summary>
    Private Sub InitializeFilterBasicImage(ByRef ddl As DropDownList)
        ddl = CType(mp.FindControl("ddlGroup_Filter_Rotation_Rotation"), DropDownList)
        ddl.Items.Add("0")
        ddl.Items.Add("1")
        ddl.Items.Add("2")
        ddl.Items.Add("3")
    End Sub

    ''' <summary>
    ''' Fills the gradient-type list with "0" and "1".
    ''' </summary>
    Private Sub InitializeFilterGradient(ByRef ddl As DropDownList)
        ddl = CType(mp.FindControl("ddlGroup_Filter_Gradient_GradientType"), DropDownList)
        ddl.Items.Add("0")
        ddl.Items.Add("1")
    End Sub

    ''' <summary>
    ''' Fills both GradientWipe lists: wipe style and motion.
    ''' </summary>
    Private Sub InitializeTransitionGradientWipe(ByRef ddl As DropDownList)
        ddl = CType(mp.FindControl("ddlGroup_Transition_GradientWipe_WipeStyle"), DropDownList)
        ddl.Items.Add("0")
        ddl.Items.Add("1")
        ddl = CType(mp.FindControl("ddlGroup_Transition_GradientWipe_Motion"), DropDownList)
        ddl.Items.Add("Forward")
        ddl.Items.Add("Reverse")
    End Sub

    ''' <summary>
    ''' Fills both Iris lists: style and motion ("Out" first).
    ''' </summary>
    Private Sub InitializeTransitionIris(ByRef ddl As DropDownList)
        ddl = CType(mp.FindControl("ddlGroup_Transition_Iris_IrisStyle"), DropDownList)
        ddl.Items.Add("Circle")
        ddl.Items.Add("Cross")
        ddl.Items.Add("Diamond")
        ddl.Items.Add("Plus")
        ddl.Items.Add("Square")
        ddl.Items.Add("Star")
        ddl = CType(mp.FindControl("ddlGroup_Transition_Iris_Motion"), DropDownList)
        ddl.Items.Add("Out")
        ddl.Items.Add("In")
    End Sub

    ''' <summary>
    ''' Fills the item-tab lists. ddlItem_Type's order also matters elsewhere, because
    ''' ddlItemType_OnSelectedIndexChanged resets a refused change to index 0, "Text".
    ''' </summary>
    Private Sub InitializeItemTab()
        Dim ddl As DropDownList
        ddl = CType(mp.FindControl("ddlItem_Type"), DropDownList)
        ddl.Items.Add("Text")
        ddl.Items.Add("Image")
        ddl.Items.Add("Separator")
        ddl.Items.Add("ServerControl")
        ddl = CType(mp.FindControl("ddlItem_ItemNowrap"), DropDownList)
        ddl.Items.Add("Default")
        ddl.Items.Add("True")
        ddl.Items.Add("False")
        ddl = CType(mp.FindControl("ddlItem_Enabled"), DropDownList)
        ddl.Items.Add("True")
        ddl.Items.Add("False")
        ddl = CType(mp.FindControl("ddlItem_Visible"), DropDownList)
        ddl.Items.Add("True")
        ddl.Items.Add("False")
    End Sub

    ''' <summary>
    ''' Assumes tv already has a node at Nodes(0). Removing it drops the whole previous tree, and
    ''' the fresh root takes its place as the only top node, with index "0".
    ''' </summary>
    Private Sub ClearTreeView()
        tv.Nodes(0).Remove()
        Dim rootTreeNode As New Microsoft.Web.UI.WebControls.TreeNode
        rootTreeNode.ID = MENU_ROOT_ITEM_ID
        rootTreeNode.Text = "Menu"
        tv.Nodes.Add(rootTreeNode)
    End Sub

    ''' <summary>
    ''' The document element's first child is taken as the top-level group, and its children become
    ''' first-level tree nodes. A menu with no such child leaves only the root.
    ''' </summary>
    Private Sub LoadMenuIntoTreeView()
        Dim xmlDoc As New XmlDocument
        Dim rootNode As XmlNode

        ClearTreeView()
        xmlDoc.LoadXml(menu.GetMenu())
        rootNode = xmlDoc.DocumentElement.FirstChild
        If Not rootNode Is Nothing Then
            LoadGroup(rootNode, tv.Nodes(0))
        End If
    End Sub

    ''' <summary>
    ''' Recursive. Each child of groupNode is an item. When an item has children, only its
    ''' FirstChild is treated as its group and loaded under the item's tree node. Example:
    ''' Menu&gt;Group&gt;[Item1&gt;Group&gt;[Item2], Item3] yields Menu with children Item1 (holding
    ''' Item2) and Item3.
    ''' </summary>
    Private Sub LoadGroup(ByVal groupNode As XmlNode, ByVal parent As Microsoft.Web.UI.WebControls.TreeNode)
        Dim groupNodes As XmlNodeList
        Dim listCount As Integer
        Dim i As Integer
        Dim itemNode As XmlNode
        Dim itemID As String
        Dim itemName As String
        Dim treeNode As Microsoft.Web.UI.WebControls.TreeNode

        groupNodes = groupNode.ChildNodes
        listCount = groupNodes.Count
        For i = 0 To listCount - 1
            itemNode = groupNodes.Item(i)
            itemID = menu.GetItemID(itemNode)
            itemName = menu.GetItemName(itemNode)
            ' An empty name would give the node no visible text, so a placeholder is shown
            ' instead.
            If itemName = "" Then
                itemName = "[Blank]"
            End If
            treeNode = New Microsoft.Web.UI.WebControls.TreeNode
            treeNode.ID = itemID
            treeNode.Text = itemName
            parent.Nodes.Add(treeNode)
            ' The node is added to its parent before GetNodeIndex is read, so the index reflects
            ' its final position. This match is what keeps a newly added or moved item selected
            ' after each rebuild.
            If treeNode.ID = selectedItemID Then
                tv.SelectedNodeIndex = treeNode.GetNodeIndex
            End If
            If itemNode.HasChildNodes Then
                LoadGroup(itemNode.FirstChild, treeNode)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resolves cssFile, a virtual path from the CssFile property, to a disk path and loads its
    ''' text into txtMenuCss when the file is inside the menu folder. Any exception, such as MapPath
    ''' rejecting a full URL, shows the status message instead.
    ''' </summary>
    Private Sub InitializeMenuCssText(ByVal cssFile As String)
		Try
            'fix URL when user edit menuFile and re-save to another directory
            If (Not Request.Item("menuFile") Is Nothing) AndAlso (Request.Item("cssFile") <> "null" AndAlso Not File.Exists(MapPath(cssFile))) Then
                Dim menuFilePosition As Integer = Request.Item("menuFile").LastIndexOf("\")
                Dim cssFilePosition As Integer = cssFile.LastIndexOf("/")
                cssFile = Request.Item("menuFile").Substring(0, menuFilePosition + 1) + cssFile.Substring(cssFilePosition + 1)
            Else
                cssFile = MapPath(cssFile)
            End If
            ' A missing file or one outside the folder leaves txtMenuCss unchanged. The loaders
            ' clear it beforehand so a previous menu's CSS does not linger.
            If File.Exists(cssFile) AndAlso InMenuFolder(cssFile) Then
                Dim sr As StreamReader = New StreamReader(cssFile)
                Dim cssText As String = sr.ReadToEnd()
                sr.Close()
                txtMenuCss.Text = cssText
            End If
		Catch
            lblStatus.Text = "CssFile is not a valid URL."
		Finally
			' Runs on success and failure alike, so um always receives the CSS text currently in
			' the textbox.
			um.MenuCssText = txtMenuCss.Text
		End Try
    End Sub

    ''' <summary>
    ''' Copies every menu-level property from menu into its control on the menu tab. Each dropdown
    ''' is cleared and then has the item whose text equals the stored value selected. The
    ''' context-menu sub-panel appears only when ContextMenu is True.
    ''' </summary>
    Private Sub LoadMenuProperties()
        Dim ddl As DropDownList
        CType(mp.FindControl("txtMenu_ScriptPath"), TextBox).Text = menu.GetMenuProperty("ScriptPath")
        CType(mp.FindControl("txtMenu_ImagePath"), TextBox).Text = menu.GetMenuProperty("ImagePath")
        CType(mp.FindControl("txtMenu_CssFile"), TextBox).Text = menu.GetMenuProperty("CssFile")
        ' Called right after the CssFile textbox is filled, so txtMenuCss matches the menu just
        ' loaded.
        InitializeMenuCssText(menu.GetMenuProperty("CssFile"))
        CType(mp.FindControl("txtMenu_BaseURL"), TextBox).Text = menu.GetMenuProperty("BaseURL")
        CType(mp.FindControl("txtMenu_CurrentUser"), TextBox).Text = menu.GetMenuProperty("CurrentUser")
        CType(mp.FindControl("txtMenu_CurrentUserSessionVar"), TextBox).Text = menu.GetMenuProperty("CurrentUserSessionVar")
        CType(mp.FindControl("txtMenu_SourceFrame"), TextBox).Text = menu.GetMenuProperty("SourceFrame")
        CType(mp.FindControl("txtMenu_TargetFrame"), TextBox).Text = menu.GetMenuProperty("TargetFrame")
        CType(mp.FindControl("txtMenu_TargetFrameOffsetX"), TextBox).Text = menu.GetMenuProperty("TargetFrameOffsetX")
        CType(mp.FindControl("txtMenu_TargetFrameOffsetY"), TextBox).Text = menu.GetMenuProperty("TargetFrameOffsetY")

        ddl = CType(mp.FindControl("ddlMenu_Layout"), DropDownList)
        ' Clearing first is required: setting Selected on one item does not deselect the previous
        ' one, and a DropDownList with two selected items throws when it renders.
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetMenuProperty("Layout")).Selected = True
        ddl = CType(mp.FindControl("ddlMenu_ContextMenu"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetMenuProperty("ContextMenu")).Selected = True
        ' Reads the selection just made, so the sub-panel and its two fields follow the stored
        ' ContextMenu value.
        If ddl.SelectedItem.Text = "True" Then
            CType(mp.FindControl("pnlMenu_ContextMenu"), Panel).Visible = True
            CType(mp.FindControl("txtMenu_ContextMenuSourceID"), TextBox).Text = menu.GetMenuProperty("ContextMenuSourceID")
            CType(mp.FindControl("txtMenu_ContextMenuFadeOverlap"), TextBox).Text = menu.GetMenuProperty("ContextMenuFadeOverlap")
        Else
            CType(mp.FindControl("pnlMenu_ContextMenu"), Panel).Visible = False
        End If
        ddl = CType(mp.FindControl("ddlMenu_OpenOnClick"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetMenuProperty("OpenOnClick")).Selected = True
        ddl = CType(mp.FindControl("ddlMenu_HighlightPath"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetMenuProperty("HighlightPath")).Selected = True
        ddl = CType(mp.FindControl("ddlMenu_DisableSelectedItem"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetMenuProperty("DisableSelectedItem")).Selected = True
        ddl = CType(mp.FindControl("ddlMenu_PathFindingMethod"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetMenuProperty("PathFindingMethod")).Selected = True
        ddl = CType(mp.FindControl("ddlMenu_ShowPath"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetMenuProperty("ShowPath")).Selected = True
        ddl = CType(mp.FindControl("ddlMenu_TabView"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetMenuProperty("TabView")).Selected = True
        ddl = CType(mp.FindControl("ddlMenu_MenuOverlay"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetMenuProperty("MenuOverlay")).Selected = True
        ddl = CType(mp.FindControl("ddlMenu_UseDefaultRightIcon"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetMenuProperty("UseDefaultRightIcon")).Selected = True
        ddl = CType(mp.FindControl("ddlMenu_UseArrowForNoOnClick"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetMenuProperty("UseArrowForNoOnClick")).Selected = True
        ' Timeouts, offsets and CSS class names are plain text fields and are copied without
        ' checks.
        CType(mp.FindControl("txtMenu_HideTimeout"), TextBox).Text = menu.GetMenuProperty("HideTimeout")
        CType(mp.FindControl("txtMenu_ShowTimeout"), TextBox).Text = menu.GetMenuProperty("ShowTimeout")
        CType(mp.FindControl("txtMenu_ScrollTimeout"), TextBox).Text = menu.GetMenuProperty("ScrollTimeout")
        CType(mp.FindControl("txtMenu_ScrollIncrement"), TextBox).Text = menu.GetMenuProperty("ScrollIncrement")
        CType(mp.FindControl("txtMenu_DefaultOffsetX"), TextBox).Text = menu.GetMenuProperty("DefaultOffsetX")
        CType(mp.FindControl("txtMenu_DefaultOffsetY"), TextBox).Text = menu.GetMenuProperty("DefaultOffsetY")
        CType(mp.FindControl("txtMenu_SelectedItemID"), TextBox).Text = menu.GetMenuProperty("SelectedItemID")
        CType(mp.FindControl("txtMenu_MenuCssClass"), TextBox).Text = menu.GetMenuProperty("MenuCssClass")
        CType(mp.FindControl("txtMenu_MenuItemCssClass"), TextBox).Text = menu.GetMenuProperty("MenuItemCssClass")
        CType(mp.FindControl("txtMenu_MenuItemOverCssClass"), TextBox).Text = menu.GetMenuProperty("MenuItemOverCssClass")
        CType(mp.FindControl("txtMenu_MenuItemClickCssClass"), TextBox).Text = menu.GetMenuProperty("MenuItemClickCssClass")
        CType(mp.FindControl("txtMenu_MenuItemSelectCssClass"), TextBox).Text = menu.GetMenuProperty("MenuItemSelectCssClass")
        CType(mp.FindControl("txtMenu_MenuItemOnPathCssClass"), TextBox).Text = menu.GetMenuProperty("MenuItemOnPathCssClass")
        CType(mp.FindControl("txtMenu_MenuItemWidth"), TextBox).Text = menu.GetMenuProperty("MenuItemWidth")
        CType(mp.FindControl("txtMenu_MenuItemHeight"), TextBox).Text = menu.GetMenuProperty("MenuItemHeight")
        ddl = CType(mp.FindControl("ddlMenu_MenuItemNowrap"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetMenuProperty("MenuItemNowrap")).Selected = True

        CType(mp.FindControl("txtMenu_DefaultGroupCssClass"), TextBox).Text = menu.GetMenuProperty("DefaultGroupCssClass")
        CType(mp.FindControl("txtMenu_DefaultItemCssClass"), TextBox).Text = menu.GetMenuProperty("DefaultItemCssClass")
        CType(mp.FindControl("txtMenu_DefaultItemOverCssClass"), TextBox).Text = menu.GetMenuProperty("DefaultItemOverCssClass")
        CType(mp.FindControl("txtMenu_DefaultItemSelectCssClass"), TextBox).Text = menu.GetMenuProperty("DefaultItemSelectCssClass")
        CType(mp.FindControl("txtMenu_DefaultItemOnPathCssClass"), TextBox).Text = menu.GetMenuProperty("DefaultItemOnPathCssClass")
        CType(mp.FindControl("txtMenu_DefaultItemWidth"), TextBox).Text = menu.GetMenuProperty("DefaultItemWidth")
        CType(mp.FindControl("txtMenu_DefaultItemHeight"), TextBox).Text = menu.GetMenuProperty("DefaultItemHeight")
        ddl = CType(mp.FindControl("ddlMenu_DefaultItemNowrap"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetMenuProperty("DefaultItemNowrap")).Selected = True
        CType(mp.FindControl("txtMenu_DefaultLeftIconWidth"), TextBox).Text = menu.GetMenuProperty("DefaultLeftIconWidth")
        CType(mp.FindControl("txtMenu_DefaultLeftIconHeight"), TextBox).Text = menu.GetMenuProperty("DefaultLeftIconHeight")
        CType(mp.FindControl("txtMenu_DefaultRightIconWidth"), TextBox).Text = menu.GetMenuProperty("DefaultRightIconWidth")
        CType(mp.FindControl("txtMenu_DefaultRightIconHeight"), TextBox).Text = menu.GetMenuProperty("DefaultRightIconHeight")
        CType(mp.FindControl("txtMenu_DefaultDisabledItemCssClass"), TextBox).Text = menu.GetMenuProperty("DefaultDisabledItemCssClass")

        CType(mp.FindControl("txtMenu_DefaultScrollArrowCssClass"), TextBox).Text = menu.GetMenuProperty("DefaultScrollArrowCssClass")
        CType(mp.FindControl("txtMenu_DefaultScrollArrowOverCssClass"), TextBox).Text = menu.GetMenuProperty("DefaultScrollArrowOverCssClass")
        CType(mp.FindControl("txtMenu_DefaultDisabledScrollArrowCssClass"), TextBox).Text = menu.GetMenuProperty("DefaultDisabledScrollArrowCssClass")
    End Sub

    ''' <summary>
    ''' itemID names the item that owns the group being edited. Layout and the group-level lists are
    ''' selected with FindByText, under the same exact-text rule as the menu tab. Which direction
    ''' and align pair is shown depends on the layout of the container this item sits in, not on the
    ''' group's own layout.
    ''' </summary>
    Private Sub LoadGroupProperties(ByVal itemID As String)
        Dim ddl As DropDownList
        Dim filter As String
        Dim transition As String
        ddl = CType(mp.FindControl("ddlGroup_Layout"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetGroupProperty(itemID, "Layout")).Selected = True
        ' All four direction and align panels are hidden first and exactly two are shown below, so
        ' panels from a previously selected item do not stay visible.
        CType(mp.FindControl("pnlGroup_VerticalOpenDirection"), Panel).Visible = False
        CType(mp.FindControl("pnlGroup_HorizontalAlign"), Panel).Visible = False
        CType(mp.FindControl("pnlGroup_HorizontalOpenDirection"), Panel).Visible = False
        CType(mp.FindControl("pnlGroup_VerticalAlign"), Panel).Visible = False
        Dim parentItemID, layout As String
        ' Taking the item node's grandparent gives either the Menu element or the item that owns
        ' the containing group. Example: for an item in the top group the menu's Layout is used.
        ' For an item inside Item2's group, the Layout of Item2's group is used.
        Dim parentNode As XmlNode = menu.FindNode(itemID).ParentNode.ParentNode
        If parentNode.Name = "Menu" Then
            layout = menu.GetMenuProperty("Layout")
        Else
            parentItemID = menu.GetItemID(parentNode)
            layout = menu.GetGroupProperty(parentItemID, "Layout")
        End If
        ' Vertical container: show horizontal open direction and vertical align. Any other value,
        ' including Horizontal: show vertical open direction and horizontal align.
        If layout = "Vertical" Then
            CType(mp.FindControl("pnlGroup_HorizontalOpenDirection"), Panel).Visible = True
            ddl = CType(mp.FindControl("ddlGroup_HorizontalOpenDirection"), DropDownList)
            ddl.SelectedIndex = -1
            ddl.Items.FindByText(menu.GetGroupProperty(itemID, "HorizontalOpenDirection")).Selected = True
            CType(mp.FindControl("pnlGroup_VerticalAlign"), Panel).Visible = True
            ddl = CType(mp.FindControl("ddlGroup_VerticalAlign"), DropDownList)
            ddl.SelectedIndex = -1
            ddl.Items.FindByText(menu.GetGroupProperty(itemID, "VerticalAlign")).Selected = True
        Else
            CType(mp.FindControl("pnlGroup_VerticalOpenDirection"), Panel).Visible = True
            ddl = CType(mp.FindControl("ddlGroup_VerticalOpenDirection"), DropDownList)
            ddl.SelectedIndex = -1
            ddl.Items.FindByText(menu.GetGroupProperty(itemID, "VerticalOpenDirection")).Selected = True
            CType(mp.FindControl("pnlGroup_HorizontalAlign"), Panel).Visible = True
            ddl = CType(mp.FindControl("ddlGroup_HorizontalAlign"), DropDownList)
            ddl.SelectedIndex = -1
            ddl.Items.FindByText(menu.GetGroupProperty(itemID, "HorizontalAlign")).Selected = True
        End If

        ddl = CType(mp.FindControl("ddlGroup_Scrolling"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetGroupProperty(itemID, "Scrolling")).Selected = True
        ' Scroll options depend on this group's own layout. Vertical shows AutoScrollHeight and
        ' ScrollHeight. Anything else shows ScrollWidth. The three arrow classes are shown in both
        ' cases.
        If ddl.SelectedItem.Text = "True" Then
            CType(mp.FindControl("pnlGroup_Scroll"), Panel).Visible = True
            If menu.GetGroupProperty(itemID, "Layout") = "Vertical" Then
                CType(mp.FindControl("pnlGroup_VerticalScroll"), Panel).Visible = True
                CType(mp.FindControl("pnlGroup_HorizontalScroll"), Panel).Visible = False
                ddl = CType(mp.FindControl("ddlGroup_AutoScrollHeight"), DropDownList)
                ddl.SelectedIndex = -1
                ddl.Items.FindByText(menu.GetGroupProperty(itemID, "AutoScrollHeight")).Selected = True
                CType(mp.FindControl("txtGroup_ScrollHeight"), TextBox).Text = menu.GetGroupProperty(itemID, "ScrollHeight")
            Else
                CType(mp.FindControl("pnlGroup_VerticalScroll"), Panel).Visible = False
                CType(mp.FindControl("pnlGroup_HorizontalScroll"), Panel).Visible = True
                CType(mp.FindControl("txtGroup_ScrollWidth"), TextBox).Text = menu.GetGroupProperty(itemID, "ScrollWidth")
            End If
            CType(mp.FindControl("txtGroup_ScrollArrowCssClass"), TextBox).Text = menu.GetGroupProperty(itemID, "ScrollArrowCssClass")
            CType(mp.FindControl("txtGroup_ScrollArrowOverCssClass"), TextBox).Text = menu.GetGroupProperty(itemID, "ScrollArrowOverCssClass")
            CType(mp.FindControl("txtGroup_DisabledScrollArrowCssClass"), TextBox).Text = menu.GetGroupProperty(itemID, "DisabledScrollArrowCssClass")
        Else
            CType(mp.FindControl("pnlGroup_Scroll"), Panel).Visible = False
        End If

        ' Filter
        ddl = CType(mp.FindControl("ddlGroup_Filter"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetGroupProperty(itemID, "Filter")).Selected = True
        ' Same hide-all-then-show-one pattern for the five filter panels. "None", or any text
        ' without a branch, leaves them all hidden.
        CType(mp.FindControl("pnlGroup_Filter_Transparent_"), Panel).Visible = False
        CType(mp.FindControl("pnlGroup_Filter_Rotation_"), Panel).Visible = False
        CType(mp.FindControl("pnlGroup_Filter_DropShadow_"), Panel).Visible = False
        CType(mp.FindControl("pnlGroup_Filter_Gradient_"), Panel).Visible = False
        CType(mp.FindControl("pnlGroup_Filter_Shadow_"), Panel).Visible = False
        ' Taken from the list's selected item, so only texts added in InitializeGroupTab can reach
        ' these branches.
        filter = ddl.SelectedItem.Text
        If filter <> "None" Then
            If filter = "Transparent" Then
                CType(mp.FindControl("pnlGroup_Filter_Transparent_"), Panel).Visible = True
                CType(mp.FindControl("txtGroup_Filter_Transparent_Opacity"), TextBox).Text = menu.GetGroupProperty(itemID, "Filter_Transparent_Opacity")
            ElseIf filter = "Rotation" Then
                CType(mp.FindControl("pnlGroup_Filter_Rotation_"), Panel).Visible = True
                ddl = CType(mp.FindControl("ddlGroup_Filter_Rotation_Rotation"), DropDownList)
                ddl.SelectedIndex = -1
                ddl.Items.FindByText(menu.GetGroupProperty(itemID, "Filter_Rotation_Rotation")).Selected = True
            ElseIf filter = "DropShadow" Then
                CType(mp.FindControl("pnlGroup_Filter_DropShadow_"), Panel).Visible = True
                CType(mp.FindControl("txtGroup_Filter_DropShadow_Color"), TextBox).Text = menu.GetGroupProperty(itemID, "Filter_DropShadow_Color")
                CType(mp.FindControl("txtGroup_Filter_DropShadow_OffsetX"), TextBox).Text = menu.GetGroupProperty(itemID, "Filter_DropShadow_OffsetX")
                CType(mp.FindControl("txtGroup_Filter_DropShadow_OffsetY"), TextBox).Text = menu.GetGroupProperty(itemID, "Filter_DropShadow_OffsetY")
            ElseIf filter = "Gradient" Then
                CType(mp.FindControl("pnlGroup_Filter_Gradient_"), Panel).Visible = True
                ddl = CType(mp.FindControl("ddlGroup_Filter_Gradient_GradientType"), DropDownList)
                ddl.SelectedIndex = -1
                ddl.Items.FindByText(menu.GetGroupProperty(itemID, "Filter_Gradient_GradientType")).Selected = True
                CType(mp.FindControl("txtGroup_Filter_Gradient_StartColor"), TextBox).Text = menu.GetGroupProperty(itemID, "Filter_Gradient_StartColor")
                CType(mp.FindControl("txtGroup_Filter_Gradient_EndColor"), TextBox).Text = menu.GetGroupProperty(itemID, "Filter_Gradient_EndColor")
            ElseIf filter = "Shadow" Then
                CType(mp.FindControl("pnlGroup_Filter_Shadow_"), Panel).Visible = True
                CType(mp.FindControl("txtGroup_Filter_Shadow_Direction"), TextBox).Text = menu.GetGroupProperty(itemID, "Filter_Shadow_Direction")
                CType(mp.FindControl("txtGroup_Filter_Shadow_Color"), TextBox).Text = menu.GetGroupProperty(itemID, "Filter_Shadow_Color")
                CType(mp.FindControl("txtGroup_Filter_Shadow_Strength"), TextBox).Text = menu.GetGroupProperty(itemID, "Filter_Shadow_Strength")
            End If
        End If

        ' Transition
        ddl = CType(mp.FindControl("ddlGroup_Transition"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetGroupProperty(itemID, "Transition")).Selected = True
        ' The six transition panels are hidden first. The branch below shows one of them and loads
        ' only that transition's fields.
        CType(mp.FindControl("pnlGroup_Transition_Fade_"), Panel).Visible = False
        CType(mp.FindControl("pnlGroup_Transition_GradientWipe_"), Panel).Visible = False
        CType(mp.FindControl("pnlGroup_Transition_Iris_"), Panel).Visible = False
        CType(mp.FindControl("pnlGroup_Transition_Pixelate_"), Panel).Visible = False
        CType(mp.FindControl("pnlGroup_Transition_RandomDissolve_"), Panel).Visible = False
        CType(mp.FindControl("pnlGroup_Transition_Wheel_"), Panel).Visible = False
        transition = ddl.SelectedItem.Text
        If transition <> "None" Then
            If transition = "Fade" Then
                CType(mp.FindControl("pnlGroup_Transition_Fade_"), Panel).Visible = True
                CType(mp.FindControl("txtGroup_Transition_Fade_Overlap"), TextBox).Text = menu.GetGroupProperty(itemID, "Transition_Fade_Overlap")
            ElseIf transition = "GradientWipe" Then
                CType(mp.FindControl("pnlGroup_Transition_GradientWipe_"), Panel).Visible = True
                CType(mp.FindControl("txtGroup_Transition_GradientWipe_GradientSize"), TextBox).Text = menu.GetGroupProperty(itemID, "Transition_GradientWipe_GradientSize")
                ' ddl is reused for the sub-option lists. The transition list itself is not read
                ' again after this point.
                ddl = CType(mp.FindControl("ddlGroup_Transition_GradientWipe_WipeStyle"), DropDownList)
                ddl.SelectedIndex = -1
                ddl.Items.FindByText(menu.GetGroupProperty(itemID, "Transition_GradientWipe_WipeStyle")).Selected = True
                ddl = CType(mp.FindControl("ddlGroup_Transition_GradientWipe_Motion"), DropDownList)
                ddl.SelectedIndex = -1
                ddl.Items.FindByText(menu.GetGroupProperty(itemID, "Transition_GradientWipe_Motion")).Selected = True
                CType(mp.FindControl("txtGroup_Transition_GradientWipe_Duration"), TextBox).Text = menu.GetGroupProperty(itemID, "Transition_GradientWipe_Duration")
            ElseIf transition = "Iris" Then
                CType(mp.FindControl("pnlGroup_Transition_Iris_"), Panel).Visible = True
                ddl = CType(mp.FindControl("ddlGroup_Transition_Iris_IrisStyle"), DropDownList)
                ddl.SelectedIndex = -1
                ddl.Items.FindByText(menu.GetGroupProperty(itemID, "Transition_Iris_IrisStyle")).Selected = True
                ddl = CType(mp.FindControl("ddlGroup_Transition_Iris_Motion"), DropDownList)
                ddl.SelectedIndex = -1
                ddl.Items.FindByText(menu.GetGroupProperty(itemID, "Transition_Iris_Motion")).Selected = True
            ElseIf transition = "Pixelate" Then
                CType(mp.FindControl("pnlGroup_Transition_Pixelate_"), Panel).Visible = True
                CType(mp.FindControl("txtGroup_Transition_Pixelate_MaxSquare"), TextBox).Text = menu.GetGroupProperty(itemID, "Transition_Pixelate_MaxSquare")
            ElseIf transition = "RandomDissolve" Then
                CType(mp.FindControl("pnlGroup_Transition_RandomDissolve_"), Panel).Visible = True
                CType(mp.FindControl("txtGroup_Transition_RandomDissolve_Duration"), TextBox).Text = menu.GetGroupProperty(itemID, "Transition_RandomDissolve_Duration")
            ElseIf transition = "Wheel" Then
                CType(mp.FindControl("pnlGroup_Transition_Wheel_"), Panel).Visible = True
                CType(mp.FindControl("txtGroup_Transition_Wheel_Spokes"), TextBox).Text = menu.GetGroupProperty(itemID, "Transition_Wheel_Spokes")
            End If
        End If

        ' These offsets, classes and sizes are loaded for every group, whatever the filter,
        ' transition or scrolling settings.
        CType(mp.FindControl("txtGroup_OffsetX"), TextBox).Text = menu.GetGroupProperty(itemID, "OffsetX")
        CType(mp.FindControl("txtGroup_OffsetY"), TextBox).Text = menu.GetGroupProperty(itemID, "OffsetY")
        CType(mp.FindControl("txtGroup_GroupCssClass"), TextBox).Text = menu.GetGroupProperty(itemID, "GroupCssClass")
        CType(mp.FindControl("txtGroup_DefaultItemCssClass"), TextBox).Text = menu.GetGroupProperty(itemID, "DefaultItemCssClass")
        CType(mp.FindControl("txtGroup_DefaultItemOverCssClass"), TextBox).Text = menu.GetGroupProperty(itemID, "DefaultItemOverCssClass")
        CType(mp.FindControl("txtGroup_DefaultItemSelectCssClass"), TextBox).Text = menu.GetGroupProperty(itemID, "DefaultItemSelectCssClass")
        CType(mp.FindControl("txtGroup_DefaultItemOnPathCssClass"), TextBox).Text = menu.GetGroupProperty(itemID, "DefaultItemOnPathCssClass")
        CType(mp.FindControl("txtGroup_DefaultItemWidth"), TextBox).Text = menu.GetGroupProperty(itemID, "DefaultItemWidth")
        CType(mp.FindControl("txtGroup_DefaultItemHeight"), TextBox).Text = menu.GetGroupProperty(itemID, "DefaultItemHeight")

        ddl = CType(mp.FindControl("ddlGroup_DefaultItemNowrap"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetGroupProperty(itemID, "DefaultItemNowrap")).Selected = True
        CType(mp.FindControl("txtGroup_DefaultLeftIconWidth"), TextBox).Text = menu.GetGroupProperty(itemID, "DefaultLeftIconWidth")
        CType(mp.FindControl("txtGroup_DefaultLeftIconHeight"), TextBox).Text = menu.GetGroupProperty(itemID, "DefaultLeftIconHeight")
        CType(mp.FindControl("txtGroup_DefaultRightIconWidth"), TextBox).Text = menu.GetGroupProperty(itemID, "DefaultRightIconWidth")
        CType(mp.FindControl("txtGroup_DefaultRightIconHeight"), TextBox).Text = menu.GetGroupProperty(itemID, "DefaultRightIconHeight")
        CType(mp.FindControl("txtGroup_DisabledItemCssClass"), TextBox).Text = menu.GetGroupProperty(itemID, "DisabledItemCssClass")
    End Sub

    ''' <summary>
    ''' The item's Type decides which panels are visible. Text shows the two text panels and item
    ''' CSS. Image adds the image panel. Separator shows only the separator panel. ServerControl
    ''' shows its own panel and item CSS. Any other Type leaves the panels as they were. Fields are
    ''' then filled only for the panels that are now visible.
    ''' </summary>
    Private Sub LoadItemProperties(ByVal itemID As String)
        CType(mp.FindControl("txtItem_Caption"), TextBox).Text = menu.GetItemProperty(itemID, "Caption")
        Dim ddl As DropDownList = CType(mp.FindControl("ddlItem_Type"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetItemProperty(itemID, "Type")).Selected = True
        CType(mp.FindControl("txtItem_AllowedUsers"), TextBox).Text = menu.GetItemProperty(itemID, "AllowedUsers")
        ddl = CType(mp.FindControl("ddlItem_ItemNowrap"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetItemProperty(itemID, "ItemNowrap")).Selected = True

        Dim itemType As String = menu.GetItemProperty(itemID, "Type")
        Dim separatorHeight As String
        Dim separatorWidth As String
        If itemType = "Text" Then
            CType(mp.FindControl("pnlItem_Text1"), Panel).Visible = True
            CType(mp.FindControl("pnlItem_Text2"), Panel).Visible = True
            CType(mp.FindControl("pnlItem_Image"), Panel).Visible = False
            CType(mp.FindControl("pnlItem_Separator"), Panel).Visible = False
            CType(mp.FindControl("pnlItem_ServerControl"), Panel).Visible = False
            CType(mp.FindControl("pnlItem_ItemCss"), Panel).Visible = True
        ElseIf itemType = "Image" Then
            CType(mp.FindControl("pnlItem_Text1"), Panel).Visible = True
            CType(mp.FindControl("pnlItem_Text2"), Panel).Visible = True
            CType(mp.FindControl("pnlItem_Image"), Panel).Visible = True
            CType(mp.FindControl("pnlItem_Separator"), Panel).Visible = False
            CType(mp.FindControl("pnlItem_ServerControl"), Panel).Visible = False
            CType(mp.FindControl("pnlItem_ItemCss"), Panel).Visible = True
        ElseIf itemType = "Separator" Then
            CType(mp.FindControl("pnlItem_Text1"), Panel).Visible = False
            CType(mp.FindControl("pnlItem_Text2"), Panel).Visible = False
            CType(mp.FindControl("pnlItem_Image"), Panel).Visible = False
            CType(mp.FindControl("pnlItem_Separator"), Panel).Visible = True
            CType(mp.FindControl("pnlItem_ServerControl"), Panel).Visible = False
            CType(mp.FindControl("pnlItem_ItemCss"), Panel).Visible = False
        ElseIf itemType = "ServerControl" Then
            CType(mp.FindControl("pnlItem_Text1"), Panel).Visible = False
            CType(mp.FindControl("pnlItem_Text2"), Panel).Visible = False
            CType(mp.FindControl("pnlItem_Image"), Panel).Visible = False
            CType(mp.FindControl("pnlItem_Separator"), Panel).Visible = False
            CType(mp.FindControl("pnlItem_ServerControl"), Panel).Visible = True
            CType(mp.FindControl("pnlItem_ItemCss"), Panel).Visible = True
        End If
        ' Visibility, just set above, gates which properties are read. Fields in hidden panels
        ' keep whatever text they last held.
        If CType(mp.FindControl("pnlItem_ServerControl"), Panel).Visible = True Then
            CType(mp.FindControl("txtItem_ServerControlID"), TextBox).Text = menu.GetItemProperty(itemID, "ServerControlID")
        End If

        If CType(mp.FindControl("pnlItem_Text1"), Panel).Visible = True Then
            CType(mp.FindControl("txtItem_HotKey"), TextBox).Text = menu.GetItemProperty(itemID, "HotKey")
            CType(mp.FindControl("txtItem_ClientCall"), TextBox).Text = menu.GetItemProperty(itemID, "ClientCall")
            CType(mp.FindControl("txtItem_PostBackValue"), TextBox).Text = menu.GetItemProperty(itemID, "PostBackValue")
            CType(mp.FindControl("txtItem_URL"), TextBox).Text = menu.GetItemProperty(itemID, "URL")
            CType(mp.FindControl("txtItem_Target"), TextBox).Text = menu.GetItemProperty(itemID, "Target")
        End If
        If CType(mp.FindControl("pnlItem_ItemCss"), Panel).Visible = True Then
            CType(mp.FindControl("txtItem_ItemCssClass"), TextBox).Text = menu.GetItemProperty(itemID, "ItemCssClass")
            CType(mp.FindControl("txtItem_ItemOverCssClass"), TextBox).Text = menu.GetItemProperty(itemID, "ItemOverCssClass")
        End If
        ' For Text and Image items this block sets the same two CSS fields again, followed by the
        ' remaining text, icon and Enabled fields.
        If CType(mp.FindControl("pnlItem_Text1"), Panel).Visible = True Then
            CType(mp.FindControl("txtItem_ItemCssClass"), TextBox).Text = menu.GetItemProperty(itemID, "ItemCssClass")
            CType(mp.FindControl("txtItem_ItemOverCssClass"), TextBox).Text = menu.GetItemProperty(itemID, "ItemOverCssClass")
            CType(mp.FindControl("txtItem_ItemSelectCssClass"), TextBox).Text = menu.GetItemProperty(itemID, "ItemSelectCssClass")
            CType(mp.FindControl("txtItem_ItemOnPathCssClass"), TextBox).Text = menu.GetItemProperty(itemID, "ItemOnPathCssClass")
            CType(mp.FindControl("txtItem_ItemWidth"), TextBox).Text = menu.GetItemProperty(itemID, "ItemWidth")
            CType(mp.FindControl("txtItem_ItemHeight"), TextBox).Text = menu.GetItemProperty(itemID, "ItemHeight")
            CType(mp.FindControl("txtItem_ItemToolTip"), TextBox).Text = menu.GetItemProperty(itemID, "ItemToolTip")
            CType(mp.FindControl("txtItem_ItemStatus"), TextBox).Text = menu.GetItemProperty(itemID, "ItemStatus")
            CType(mp.FindControl("txtItem_ItemOverClientCall"), TextBox).Text = menu.GetItemProperty(itemID, "ItemOverClientCall")
            CType(mp.FindControl("txtItem_ItemOutClientCall"), TextBox).Text = menu.GetItemProperty(itemID, "ItemOutClientCall")
            CType(mp.FindControl("txtItem_LeftIcon"), TextBox).Text = menu.GetItemProperty(itemID, "LeftIcon")
            CType(mp.FindControl("txtItem_LeftIconOver"), TextBox).Text = menu.GetItemProperty(itemID, "LeftIconOver")
            CType(mp.FindControl("txtItem_LeftIconWidth"), TextBox).Text = menu.GetItemProperty(itemID, "LeftIconWidth")
            CType(mp.FindControl("txtItem_LeftIconHeight"), TextBox).Text = menu.GetItemProperty(itemID, "LeftIconHeight")
            CType(mp.FindControl("txtItem_RightIcon"), TextBox).Text = menu.GetItemProperty(itemID, "RightIcon")
            CType(mp.FindControl("txtItem_RightIconOver"), TextBox).Text = menu.GetItemProperty(itemID, "RightIconOver")
            CType(mp.FindControl("txtItem_RightIconWidth"), TextBox).Text = menu.GetItemProperty(itemID, "RightIconWidth")
            CType(mp.FindControl("txtItem_RightIconHeight"), TextBox).Text = menu.GetItemProperty(itemID, "RightIconHeight")
            ddl = CType(mp.FindControl("ddlItem_Enabled"), DropDownList)
            ddl.SelectedIndex = -1
            ddl.Items.FindByText(menu.GetItemProperty(itemID, "Enabled")).Selected = True
        End If

        If CType(mp.FindControl("pnlItem_Image"), Panel).Visible = True Then
            CType(mp.FindControl("txtItem_ImagePath"), TextBox).Text = menu.GetItemProperty(itemID, "ImagePath")
            CType(mp.FindControl("txtItem_ImageOverPath"), TextBox).Text = menu.GetItemProperty(itemID, "ImageOverPath")
            CType(mp.FindControl("txtItem_ImageToolTip"), TextBox).Text = menu.GetItemProperty(itemID, "ImageToolTip")
            CType(mp.FindControl("txtItem_ImageWidth"), TextBox).Text = menu.GetItemProperty(itemID, "ImageWidth")
            CType(mp.FindControl("txtItem_ImageHeight"), TextBox).Text = menu.GetItemProperty(itemID, "ImageHeight")
        End If

        ' Empty separator sizes get defaults based on the menu-level Layout, not the group's.
        ' Horizontal gives width 1 and height 20; anything else gives width 100 and height 1.
        ' Example: a separator with no sizes in a vertical menu shows 100 by 1. These defaults
        ' only fill the textboxes and are not written into menu here.
        If CType(mp.FindControl("pnlItem_Separator"), Panel).Visible = True Then
            CType(mp.FindControl("txtItem_SeparatorImage"), TextBox).Text = menu.GetItemProperty(itemID, "SeparatorImage")
            CType(mp.FindControl("txtItem_SeparatorCssClass"), TextBox).Text = menu.GetItemProperty(itemID, "SeparatorCssClass")
            separatorWidth = menu.GetItemProperty(itemID, "SeparatorWidth")
            separatorHeight = menu.GetItemProperty(itemID, "SeparatorHeight")
            If menu.GetMenuProperty("Layout") = "Horizontal" Then
                If separatorWidth = "" Then
                    separatorWidth = "1"
                End If
                If separatorHeight = "" Then
                    separatorHeight = "20"
                End If
            Else
                If separatorWidth = "" Then
                    separatorWidth = "100"
                End If
                If separatorHeight = "" Then
                    separatorHeight = "1"
                End If
            End If
            CType(mp.FindControl("txtItem_SeparatorWidth"), TextBox).Text = separatorWidth
            CType(mp.FindControl("txtItem_SeparatorHeight"), TextBox).Text = separatorHeight
        End If
        ' Visible is loaded for every item type.
        ddl = CType(mp.FindControl("ddlItem_Visible"), DropDownList)
        ddl.SelectedIndex = -1
        ddl.Items.FindByText(menu.GetItemProperty(itemID, "Visible")).Selected = True
    End Sub

    ''' <summary>
    ''' Adds a child under the selected item, or under the root. With txtItemCount "7" the new item
    ''' is Item8 and the counter becomes "8". The new item becomes the selection, so after
    ''' RefreshPage its properties are shown. ServerControl and Separator items are refused because
    ''' they cannot hold children.
    ''' </summary>
    Private Sub ibAddItem_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibAddItem.Click
        Dim itemID, itemName, itemType, parentItemID As String
        itemType = menu.GetItemProperty(selectedItemID, "Type")
        If itemType = "ServerControl" Then
            lblStatus.Text = "ServerControl can't have items."
        ElseIf itemType = "Separator" Then
            lblStatus.Text = "Separator can't have items."
        Else
            txtItemCount.Text = CStr(CInt(txtItemCount.Text) + 1)
            parentItemID = selectedItemID
            itemID = "Item" & txtItemCount.Text
            itemName = "New Item"
            menu.AddNewItem(parentItemID, itemID, itemName)
            selectedItemID = itemID
            RefreshPage()
        End If
    End Sub

    ''' <summary>
    ''' The root is recognized by node index "0". For any other node, the selection moves to the
    ''' deleted node's parent before the removal, so RefreshPage reselects a node that still exists.
    ''' For a first-level item, the parent is the root.
    ''' </summary>
    Private Sub ibDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibDelete.Click
        If tv.SelectedNodeIndex = "0" Then
            lblStatus.Text = "Menu root can't be removed."
        Else
            Dim removeItemID As String = selectedItemID
            selectedItemID = CType(CType(tv.GetNodeFromIndex(tv.SelectedNodeIndex), Microsoft.Web.UI.WebControls.TreeNode).Parent, Microsoft.Web.UI.WebControls.TreeNode).ID
            menu.RemoveItem(removeItemID)
            RefreshPage()
        End If
    End Sub

    ''' <summary>
    ''' menu.MoveUp reports whether the item moved. The page refreshes only on success.
    ''' selectedItemID is unchanged, so the moved item stays selected after the rebuild.
    ''' </summary>
    Private Sub ibMoveUp_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibMoveUp.Click
        Dim movedOK As Boolean
        If tv.SelectedNodeIndex = "0" Then
            lblStatus.Text = "Menu root can't move up."
        Else
            movedOK = menu.MoveUp(selectedItemID)
            If movedOK = False Then
                lblStatus.Text = "Item can't move up."
            Else
                RefreshPage()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of ibMoveUp_Click for moving down within the same group.
    ''' </summary>
    Private Sub ibMoveDown_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibMoveDown.Click
        Dim movedOK As Boolean
        If tv.SelectedNodeIndex = "0" Then
            lblStatus.Text = "Menu root can't move down."
        Else
            movedOK = menu.MoveDown(selectedItemID)
            If movedOK = False Then
                lblStatus.Text = "Item can't move down."
            Else
                RefreshPage()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Separators are refused here before menu.MoveLeft is asked. The other checks match the up and
    ''' down moves.
    ''' </summary>
    Private Sub ibMoveLeft_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibMoveLeft.Click
        Dim movedOK As Boolean
        If tv.SelectedNodeIndex = "0" Then
            lblStatus.Text = "Menu root can't move left."
        Else
            Dim selectedItemType As String = menu.GetItemProperty(selectedItemID, "Type")
            If selectedItemType = "Separator" Then
                lblStatus.Text = "Separator can't move left."
            Else
                movedOK = menu.MoveLeft(selectedItemID)
                If movedOK = False Then
                    lblStatus.Text = "Item can't move left."
                Else
                    RefreshPage()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same checks as ibMoveLeft_Click; menu.MoveRight decides whether the item can move.
    ''' </summary>
    Private Sub ibMoveRight_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibMoveRight.Click
        Dim movedOK As Boolean
        If tv.SelectedNodeIndex = "0" Then
            lblStatus.Text = "Menu root can't move right."
        Else
            Dim selectedItemType As String = menu.GetItemProperty(selectedItemID, "Type")
            If selectedItemType = "Separator" Then
                lblStatus.Text = "Separator can't move right."
            Else
                movedOK = menu.MoveRight(selectedItemID)
                If movedOK = False Then
                    lblStatus.Text = "Item can't move right."
                Else
                    RefreshPage()
                End If
            End If
        End If
    End Sub

	''' <summary>
	''' A selection change only re-chooses the tab. The tree and selectedItemID were already
	''' refreshed in Page_Load.
	''' </summary>
	Private Sub tv_SelectedIndexChange(ByVal sender As Object, ByVal e As Microsoft.Web.UI.WebControls.TreeViewSelectEventArgs) Handles tv.SelectedIndexChange
		RefreshTabs()
	End Sub

    ''' <summary>
    ''' The CSS text for the new file is loaded before the property is stored. RefreshPage then
    ''' raises the modified flag if the XML changed.
    ''' </summary>
    Public Sub txtMenu_CssFile_OnTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String
        txt = (CType(sender, TextBox)).Text
        InitializeMenuCssText(txt)
        menu.SetMenuProperty("CssFile", txt)
        RefreshPage()
    End Sub

    ''' <summary>
    ''' Shared handler for menu-tab textboxes. The property name is derived from the sender's ID by
    ''' SetMenuProperty.
    ''' </summary>
    Public Sub Menu_OnTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlID As String
        Dim txt As String
        controlID = CType(sender, TextBox).ID
        txt = (CType(sender, TextBox)).Text
        SetMenuProperty(controlID, txt)
    End Sub

    ''' <summary>
    ''' Shared handler for menu-tab dropdowns that need no panel changes.
    ''' </summary>
    Public Sub Menu_OnSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlID As String
        Dim txt As String
        controlID = CType(sender, DropDownList).ID
        txt = (CType(sender, DropDownList)).SelectedItem.Text
        SetMenuProperty(controlID, txt)
    End Sub

    ''' <summary>
    ''' The property name is the control ID without its first 8 characters, so the prefixes
    ''' "txtMenu_" and "ddlMenu_" both work. Example: "txtMenu_HideTimeout" becomes "HideTimeout"
    ''' and "ddlMenu_Layout" becomes "Layout". A control wired to these handlers must keep an
    ''' 8-character prefix.
    ''' </summary>
    Private Sub SetMenuProperty(ByVal controlID As String, ByVal value As String)
        Dim menuPropertyName As String
        menuPropertyName = Right(controlID, Len(controlID) - 8)
        menu.SetMenuProperty(menuPropertyName, value)
        SaveMenuXml()
    End Sub

    ''' <summary>
    ''' Shared handler for group-tab textboxes. The value goes to the group owned by selectedItemID.
    ''' </summary>
    Public Sub Group_OnTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlID As String
        Dim txt As String
        controlID = CType(sender, TextBox).ID
        txt = (CType(sender, TextBox)).Text
        SetGroupProperty(controlID, txt)
    End Sub

    ''' <summary>
    ''' After storing ContextMenu, the whole menu tab is reloaded so the context-menu panel shows or
    ''' hides to match.
    ''' </summary>
    Public Sub ddlMenu_ContextMenu_OnSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlID As String
        Dim txt As String
        controlID = CType(sender, DropDownList).ID
        txt = (CType(sender, DropDownList)).SelectedItem.Text
        SetMenuProperty(controlID, txt)
        LoadMenuProperties()
    End Sub

    ''' <summary>
    ''' Layout also decides which scroll fields LoadGroupProperties shows, so the group tab is
    ''' reloaded after the change.
    ''' </summary>
    Public Sub ddlGroup_Layout_OnSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlID As String
        Dim txt As String
        controlID = CType(sender, DropDownList).ID
        txt = (CType(sender, DropDownList)).SelectedItem.Text
        SetGroupProperty(controlID, txt)
        LoadGroupProperties(selectedItemID)
    End Sub

    ''' <summary>
    ''' Reloads the group tab so the scroll panel follows the new Scrolling value.
    ''' </summary>
    Public Sub ddlGroup_Scrolling_OnSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlID As String
        Dim txt As String
        controlID = CType(sender, DropDownList).ID
        txt = (CType(sender, DropDownList)).SelectedItem.Text
        SetGroupProperty(controlID, txt)
        LoadGroupProperties(selectedItemID)
    End Sub

    ''' <summary>
    ''' Reloads the group tab so only the chosen filter's panel and fields are shown.
    ''' </summary>
    Public Sub ddlGroup_Filter_OnSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlID As String
        Dim txt As String
        controlID = CType(sender, DropDownList).ID
        txt = (CType(sender, DropDownList)).SelectedItem.Text
        SetGroupProperty(controlID, txt)
        LoadGroupProperties(selectedItemID)
    End Sub

    ''' <summary>
    ''' Reloads the group tab so only the chosen transition's panel and fields are shown.
    ''' </summary>
    Public Sub ddlGroup_Transition_OnSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlID As String
        Dim txt As String
        controlID = CType(sender, DropDownList).ID
        txt = (CType(sender, DropDownList)).SelectedItem.Text
        SetGroupProperty(controlID, txt)
        LoadGroupProperties(selectedItemID)
    End Sub

    Public Sub Group_OnSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlID As String
        Dim txt As String
        controlID = CType(sender, DropDownList).ID
        txt = (CType(sender, DropDownList)).SelectedItem.Text
        SetGroupProperty(controlID, txt)
    End Sub

    ''' <summary>
    ''' The prefix here is 9 characters, matching "txtGroup_" and "ddlGroup_". Example:
    ''' "ddlGroup_Filter_Rotation_Rotation" becomes "Filter_Rotation_Rotation", which is the key
    ''' LoadGroupProperties reads. Group properties are keyed by the owning item's ID.
    ''' </summary>
    Private Sub SetGroupProperty(ByVal controlID As String, ByVal value As String)
        Dim groupPropertyName As String
        groupPropertyName = Right(controlID, Len(controlID) - 9)
        menu.SetGroupProperty(selectedItemID, groupPropertyName, value)
        SaveMenuXml()
    End Sub

    ''' <summary>
    ''' The tree is rebuilt from the changed XML so the node text is refreshed. selectedItemID keeps
    ''' the same node selected.
    ''' </summary>
    Public Sub txtItem_Caption_OnTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlID As String
        Dim txt As String
        controlID = CType(sender, TextBox).ID
        txt = (CType(sender, TextBox)).Text
        SetItemProperty(controlID, txt)
        LoadMenuIntoTreeView()
    End Sub

    Public Sub Item_OnTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlID As String
        Dim txt As String
        controlID = CType(sender, TextBox).ID
        txt = CType(sender, TextBox).Text
        SetItemProperty(controlID, txt)
    End Sub

    ''' <summary>
    ''' Changing an item that has children to ServerControl or Separator is refused. The list is
    ''' reset to index 0 ("Text") on screen, but the stored Type is left as it was. Any other change
    ''' is stored, and the item tab is reloaded so its panels match the new type.
    ''' </summary>
    Public Sub ddlItemType_OnSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlID, itemType As String
        controlID = CType(sender, DropDownList).ID
        itemType = CType(sender, DropDownList).SelectedItem.Text
        Dim nbOfSub As Integer = tv.GetNodeFromIndex(tv.SelectedNodeIndex).Nodes.Count
        If itemType = "ServerControl" And nbOfSub > 0 Then
            lblStatus.Text = "ServerControl can't have items."
            CType(sender, DropDownList).SelectedIndex = 0
        ElseIf itemType = "Separator" And nbOfSub > 0 Then
            lblStatus.Text = "Separator can't have items."
            CType(sender, DropDownList).SelectedIndex = 0
        Else
            SetItemProperty(controlID, itemType)
            LoadItemProperties(selectedItemID)
        End If
    End Sub

    ''' <summary>
    ''' Shared handler for item-tab dropdowns other than Type.
    ''' </summary>
    Public Sub Item_OnSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlID As String
        Dim txt As String
        controlID = CType(sender, DropDownList).ID
        txt = (CType(sender, DropDownList)).SelectedItem.Text
        SetItemProperty(controlID, txt)
    End Sub

    ''' <summary>
    ''' Uses the same 8-character prefix rule as SetMenuProperty, for "txtItem_" and "ddlItem_".
    ''' Example: "ddlItem_Type" becomes "Type".
    ''' </summary>
    Private Sub SetItemProperty(ByVal controlID As String, ByVal value As String)
        Dim itemPropertyName As String
        itemPropertyName = Right(controlID, Len(controlID) - 8)
        menu.SetItemProperty(selectedItemID, itemPropertyName, value)
        SaveMenuXml()
    End Sub

    Private Sub ibNewMenu_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibNewMenu.Click
        LoadBlankMenu()
    End Sub

    ''' <summary>
    ''' Only existing files inside the menu folder are loaded. The steps follow LoadBlankMenu: clear
    ''' the CSS text, select the root, refresh, then fill the menu tab, which also reads the CSS
    ''' file. The item counter is then set past the loaded IDs and the modified flag is hidden last.
    ''' Any failure in these steps shows a single load-error message.
    ''' </summary>
    Private Sub LoadMenuFromFile()
        Dim menuFile As String
        menuFile = BrowseText.Value
        If menuFile = "" Then
            lblStatus.Text = "Enter filename (e.g. C:\Menu.xml) in the 'Menu Source XML File' textbox."
        Else
            If File.Exists(menuFile) AndAlso InMenuFolder(menuFile) Then
                Try
                    menu.Load(menuFile)
                    txtMenuCss.Text = ""
                    selectedItemID = MENU_ROOT_ITEM_ID
                    RefreshPage()
                    LoadMenuProperties()
                    ' Without this step, new items would restart at Item1 and could repeat IDs
                    ' already in the loaded menu.
                    txtItemCount.Text = GetHighestItemID()
                    lblMenuModified.Visible = False
                Catch
                    lblStatus.Text = "Menu XML file cannot be loaded."
                End Try
            Else
                lblStatus.Text = "Menu XML file not found."
            End If
        End If
    End Sub

    Private Sub ibOpenMenu_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibOpenMenu.Click
        LoadMenuFromFile()
    End Sub

    ''' <summary>
    ''' Paths outside the menu folder are refused by raising UnauthorizedAccessException, which
    ''' shares the write-permission message with real permission failures from Save. ChangeCssFile
    ''' runs before Save so a cssFile request value for a not-yet-existing file is written into the
    ''' saved XML. The CSS text is saved afterwards.
    ''' </summary>
    Private Sub ibSaveMenu_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibSaveMenu.Click
        Dim menuFile As String
        menuFile = BrowseText.Value
        If menuFile = "" Then
            lblStatus.Text = "Enter filename (e.g. C:\Menu.xml) in the 'Menu Source XML File' textbox."
        Else
            Try
                If Not InMenuFolder(menuFile) Then Throw New UnauthorizedAccessException
                ChangeCssFile(menuFile)
                menu.Save(menuFile)
                SaveCssFile()
                lblMenuModified.Visible = False
            Catch ex1 As UnauthorizedAccessException
                lblStatus.Text = "<A HREF=""Documents/FAQ.htm#Q4"" target=""_blank""><font color=red>Menu XML file cannot be saved. Click here to see FAQ about ASPNET write permissions.</font></A>"
            Catch ex2 As Exception
                lblStatus.Text = "Menu XML file cannot be saved."
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A cssFile request value becomes the CssFile property only for a database save or a menu file
    ''' not yet on disk. The literal "null" means no value. RefreshPage raises the modified flag, so
    ''' the flag is cleared again afterwards.
    ''' </summary>
    Private Sub ChangeCssFile(ByVal menuFile As String)
        'if DB is used, menuFile will be "_DB_"
        If menuFile = "_DB_" OrElse Not File.Exists(menuFile) Then
            If Not Request.Item("cssFile") Is Nothing Then
                Dim fl As String = Request.Item("cssFile")
                If fl <> "null" Then
                    menu.SetMenuProperty("CssFile", fl)
                    CType(mp.FindControl("txtMenu_CssFile"), TextBox).Text = fl
                    RefreshPage()
                    lblMenuModified.Visible = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Connection strings not listed in configuration are refused by throwing. The menu row, its
    ''' groups and its items (ordered by ParentItemID, then SortOrder) are read into one DataSet and
    ''' bound to um, and um's resulting MenuSourceXml becomes the editor's menu. The remaining steps
    ''' match LoadMenuFromFile. Any exception's message is shown as the status.
    ''' </summary>
    Private Sub LoadMenuFromDatabase()
        Dim connStr As String
        Dim menuIdStr As String
        connStr = txtConnStr.Text
        If connStr <> "" Then
            menuIdStr = txtMenuID.Text
            If menuIdStr <> "" Then
                Try
                    If Not ConnStrListed(connStr) Then Throw New UnauthorizedAccessException("Connection String is not listed in Web.config.")
                    Dim adptMenu, adptGrp, adptItm As OleDb.OleDbDataAdapter
                    adptMenu = New OleDb.OleDbDataAdapter("SELECT * FROM UltimateMenu WHERE (ID = ?)", connStr)
                    ' OleDb binds "?" placeholders by position, so the "@ID" name serves only as a
                    ' label.
                    adptMenu.SelectCommand.Parameters.AddWithValue("@ID", menuIdStr)
                    adptGrp = New OleDb.OleDbDataAdapter("SELECT * FROM UltimateMenuGroup WHERE (MenuID = ?)", connStr)
                    adptGrp.SelectCommand.Parameters.AddWithValue("@MenuID", menuIdStr)
                    adptItm = New OleDb.OleDbDataAdapter("SELECT * FROM UltimateMenuItem WHERE (MenuID = ?) ORDER BY ParentItemID, SortOrder", connStr)
                    adptItm.SelectCommand.Parameters.AddWithValue("@MenuID", menuIdStr)

                    Dim ds As New DataSet("UltimateMenu")
                    ' Each table is filled under a fixed name in one DataSet, which is what um
                    ' receives as its DataSource.
                    adptMenu.Fill(ds, "UltimateMenu")
                    adptGrp.Fill(ds, "UltimateMenuGroup")
                    adptItm.Fill(ds, "UltimateMenuItem")

                    um.DataSource = ds
                    um.DataBind()

                    menu.LoadXml(um.MenuSourceXml)
                    txtMenuCss.Text = ""
                    selectedItemID = MENU_ROOT_ITEM_ID
                    RefreshPage()
                    LoadMenuProperties()
                    txtItemCount.Text = GetHighestItemID()
                    lblMenuModified.Visible = False
                Catch ex As Exception
                    lblStatus.Text = ex.Message
                End Try
            Else
                lblStatus.Text = "MenuID must be provided."
            End If
        Else
            lblStatus.Text = "Connection String must be provided."
        End If
    End Sub

    Private Sub ibOpenDB_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibOpenDB.Click
        LoadMenuFromDatabase()
    End Sub

    ''' <summary>
    ''' Replaces the stored menu with the current one. All rows for the menu ID are deleted, the
    ''' menu row is inserted from the Menu element's attributes, and the item tree is then written.
    ''' CSS is saved after the database work. Any exception, including an unlisted connection
    ''' string, shows its message and leaves the modified flag as it was.
    ''' </summary>
    Private Sub ibSaveDB_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibSaveDB.Click
        Dim connStr, menuIdStr As String
        connStr = txtConnStr.Text
        If connStr <> "" Then
            menuIdStr = txtMenuID.Text
            If menuIdStr <> "" Then
                Try
                    If Not ConnStrListed(connStr) Then Throw New UnauthorizedAccessException("Connection String is not listed in Web.config.")
                    Dim xmlDoc As New XmlDocument
                    Dim menuNode As XmlNode
                    Dim groupNode As XmlNode
                    ' Passing "_DB_" skips the file-existence test, so a cssFile request value, if
                    ' present, is applied before the XML is read.
                    ChangeCssFile("_DB_")
                    xmlDoc.LoadXml(menu.GetMenu())
                    menuNode = xmlDoc.DocumentElement
                    If Not menuNode Is Nothing Then
                        ' one transaction: a failed insert leaves the stored menu as it was
                        Using scope As New Transactions.TransactionScope
                            DeleteMenuFromDB(menuIdStr, connStr)
                            SaveMenuToDB(menuNode, menuIdStr, connStr)
                            groupNode = menuNode.FirstChild
                            If Not groupNode Is Nothing Then
                                ' "MenuRoot" is the ParentItemID stored for first-level items.
                                SaveItemsToDB(groupNode, menuIdStr, "MenuRoot", connStr)
                            End If
                            scope.Complete()
                        End Using
                    End If
                    SaveCssFile()
                    lblMenuModified.Visible = False
                Catch ex As Exception
                    lblStatus.Text = ex.Message
                End Try
            Else
                lblStatus.Text = "MenuID must be provided."
            End If
        Else
            lblStatus.Text = "Connection String must be provided."
        End If
    End Sub

    ''' <summary>
    ''' Walks one group's items in document order, numbering SortOrder from 1. An item with children
    ''' has its group saved first to obtain the generated group ID, then the item is saved with that
    ''' GroupID, then its children are saved with the item's ID as parent. Example: top group [A, B
    ''' holding C] gives A (1, MenuRoot), Group1, B (2, GroupID Group1), C (1, parent B).
    ''' </summary>
    Private Sub SaveItemsToDB(ByRef groupNode As XmlNode, ByVal menuIdStr As String, ByVal parentItemIdStr As String, ByVal connString As String)
        Dim itemNode As XmlNode
        Dim groupIdStr As String
        Dim sortOrder As Integer = 1
        For Each itemNode In groupNode.ChildNodes()
            If itemNode.HasChildNodes Then
                groupIdStr = SaveGroupToDB(itemNode.FirstChild, menuIdStr, connString)
                SaveItemToDB(itemNode, groupIdStr, menuIdStr, parentItemIdStr, CStr(sortOrder), connString)
                ' An item with children must carry an ID attribute, or .Value is read from Nothing
                ' and throws.
                SaveItemsToDB(itemNode.FirstChild, menuIdStr, itemNode.Attributes("ID").Value, connString)
            Else
                SaveItemToDB(itemNode, "", menuIdStr, parentItemIdStr, CStr(sortOrder), connString)
            End If
            sortOrder = sortOrder + 1
        Next
    End Sub

    ''' <summary>
    ''' Deletes the menu, group and item rows for the menu ID on one connection. Finally closes it
    ''' even when a delete fails.
    ''' </summary>
    Private Sub DeleteMenuFromDB(ByVal menuIdStr As String, ByVal connString As String)
        Dim cnnMenu As OleDbConnection = New OleDbConnection(connString)
        Dim cmdMenu, cmdGrp, cmdItm As OleDbCommand
        cmdMenu = New OleDbCommand("DELETE FROM UltimateMenu WHERE (ID = ?)", cnnMenu)
        cmdMenu.Parameters.AddWithValue("@ID", menuIdStr)
        cmdGrp = New OleDbCommand("DELETE FROM UltimateMenuGroup WHERE (MenuID = ?)", cnnMenu)
        cmdGrp.Parameters.AddWithValue("@MenuID", menuIdStr)
        cmdItm = New OleDbCommand("DELETE FROM UltimateMenuItem WHERE (MenuID = ?)", cnnMenu)
        cmdItm.Parameters.AddWithValue("@MenuID", menuIdStr)
        cnnMenu.Open()
        Try
            cmdMenu.ExecuteNonQuery()
            cmdGrp.ExecuteNonQuery()
            cmdItm.ExecuteNonQuery()
        Finally
            cnnMenu.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Columns are the Menu element's attribute names in brackets, and values are quoted strings
    ''' with single quotes doubled, with ID put first. Example: Layout="Horizontal" gives
    ''' [ID],[Layout] and 'M1','Horizontal'. Every attribute name must be a column of the menu
    ''' table. With no attributes, Left receives -1 and throws.
    ''' </summary>
    Private Sub SaveMenuToDB(ByRef menuNode As XmlNode, ByVal menuIdStr As String, ByVal connString As String)
        Dim xmlAttr As XmlAttribute
        Dim fieldStr As String
        Dim valueStr As String
        For Each xmlAttr In menuNode.Attributes
            fieldStr = fieldStr & "[" & xmlAttr.Name & "],"
            valueStr = valueStr & "'" & Replace(xmlAttr.Value, "'", "''") & "',"
        Next
        fieldStr = "[ID]," & Left(fieldStr, Len(fieldStr) - 1)
        valueStr = "'" & Replace(menuIdStr, "'", "''") & "'," & Left(valueStr, Len(valueStr) - 1)
        ' ConvertXML entity-encodes &, double quotes, < and > across the whole value list. Stored
        ' values therefore hold those characters in escaped form, while the single quotes that
        ' delimit the values pass through.
        valueStr = ConvertXML(valueStr)

        Dim cnnMenu As OleDbConnection = New OleDbConnection(connString)
        Dim cmdMenu As OleDbCommand
        cmdMenu = New OleDbCommand("INSERT INTO UltimateMenu (" & fieldStr & ") values (" & valueStr & ")", cnnMenu)
        cnnMenu.Open()
        Try
            cmdMenu.ExecuteNonQuery()
        Finally
            cnnMenu.Close()
        End Try
    End Sub

    ''' <summary>
    ''' A group row is inserted only when the group element has attributes. Its ID is "Group" plus
    ''' the per-instance counter, so the first group saved is Group1. Columns are ID, MenuID, then
    ''' the attributes. With no attributes, nothing is inserted and the function returns Nothing, so
    ''' the owning item is saved without a GroupID.
    ''' </summary>
    Private Function SaveGroupToDB(ByRef groupNode As XmlNode, ByVal menuIdStr As String, ByVal connString As String) As String
        Dim xmlAttr As XmlAttribute
        Dim fieldStr As String
        Dim valueStr As String
        Dim groupIdStr As String
        For Each xmlAttr In groupNode.Attributes
            fieldStr = fieldStr & "[" & xmlAttr.Name & "],"
            valueStr = valueStr & "'" & Replace(xmlAttr.Value, "'", "''") & "',"
        Next
        If fieldStr <> "" Then
            groupCount = groupCount + 1
            groupIdStr = "Group" & groupCount
            fieldStr = "[MenuID]," & fieldStr
            valueStr = "'" & Replace(menuIdStr, "'", "''") & "'," & valueStr
            fieldStr = "[ID]," & Left(fieldStr, Len(fieldStr) - 1)
            ' The generated group ID contains no quotes, so it is inserted without escaping.
            valueStr = "'" & groupIdStr & "'," & Left(valueStr, Len(valueStr) - 1)
            valueStr = ConvertXML(valueStr)

            Dim cnnGrp As OleDbConnection = New OleDbConnection(connString)
            Dim cmdGrp As OleDbCommand
            cmdGrp = New OleDbCommand("INSERT INTO UltimateMenuGroup (" & fieldStr & ") values (" & valueStr & ")", cnnGrp)
            cnnGrp.Open()
            Try
                cmdGrp.ExecuteNonQuery()
            Finally
                cnnGrp.Close()
            End Try
        End If
        Return groupIdStr
    End Function

    ''' <summary>
    ''' Each prefix is added in front of the previous ones, so the final column order is
    ''' ParentItemID, SortOrder, MenuID, the optional GroupID, then the attributes. Example:
    ''' ID=Item3 Caption=Home under MenuRoot at position 2 of menu M1 gives
    ''' 'MenuRoot','2','M1','Item3','Home'. The prefixes are added before the trailing comma is
    ''' trimmed, so an item with no attributes still works.
    ''' </summary>
    Private Sub SaveItemToDB(ByRef itemNode As XmlNode, ByVal groupIdStr As String, ByVal menuIdStr As String, ByVal parentItemIdStr As String, ByVal sortOrderStr As String, ByVal connString As String)
        Dim xmlAttr As XmlAttribute
        Dim fieldStr As String
        Dim valueStr As String
        For Each xmlAttr In itemNode.Attributes
            fieldStr = fieldStr & "[" & xmlAttr.Name & "],"
            valueStr = valueStr & "'" & Replace(xmlAttr.Value, "'", "''") & "',"
        Next
        If groupIdStr <> "" Then
            fieldStr = "[GroupID]," & fieldStr
            valueStr = "'" & groupIdStr & "'," & valueStr
        End If
        fieldStr = "[MenuID]," & fieldStr
        valueStr = "'" & Replace(menuIdStr, "'", "''") & "'," & valueStr
        fieldStr = "[SortOrder]," & fieldStr
        valueStr = "'" & sortOrderStr & "'," & valueStr
        fieldStr = "[ParentItemID]," & Left(fieldStr, Len(fieldStr) - 1)
        valueStr = "'" & Replace(parentItemIdStr, "'", "''") & "'," & Left(valueStr, Len(valueStr) - 1)
        valueStr = ConvertXML(valueStr)

        Dim cnnItm As OleDbConnection = New OleDbConnection(connString)
        Dim cmdItm As OleDbCommand
        cmdItm = New OleDbCommand("INSERT INTO UltimateMenuItem (" & fieldStr & ") values (" & valueStr & ")", cnnItm)
        cnnItm.Open()
        Try
            cmdItm.ExecuteNonQuery()
        Finally
            cnnItm.Close()
        End Try
    End Sub

    ' True when the file lies inside the folder that the MenuFolder setting names
    Private Function InMenuFolder(ByVal fileName As String) As Boolean
        ' The configured folder is normalized and a separator appended before the prefix test.
        ' Example: a MenuFolder of C:\Menus\ accepts C:\Menus\a.xml but rejects C:\MenusOld\a.xml.
        ' Because GetFullPath resolves ".." segments first, C:\Menus\..\x.xml is rejected.
        Dim folder As String = Path.GetFullPath(ConfigurationManager.AppSettings.Item("MenuFolder")).TrimEnd(Path.DirectorySeparatorChar)
        Return Path.GetFullPath(fileName).StartsWith(folder & Path.DirectorySeparatorChar, StringComparison.Ordinal)
    End Function

    ' True when the connectionStrings section of Web.config lists the connection string
    Private Function ConnStrListed(ByVal connStr As String) As Boolean
        ' The comparison is exact and case-sensitive against every listed entry, including entries
        ' inherited from machine-level configuration.
        For Each listed As ConnectionStringSettings In ConfigurationManager.ConnectionStrings
            If listed.ConnectionString = connStr Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Function ConvertXML(ByVal oldStr As String) As String
        Dim newStr As String
        newStr = oldStr
        ' & is replaced first so the entities produced by the later replacements are not escaped
        ' again. For example, a<b becomes a&lt;b, not a&amp;lt;b.
        newStr = Replace(newStr, "&", "&amp;")
        newStr = Replace(newStr, """", "&quot;")
        newStr = Replace(newStr, "<", "&lt;")
        newStr = Replace(newStr, ">", "&gt;")
        Return newStr
    End Function

    ''' <summary>
    ''' Writes txtMenuCss to the file named by CssFile. If the mapped path exists inside the menu
    ''' folder, that file is overwritten. Otherwise only the file name part of CssFile is kept and
    ''' placed in BrowseText's folder. Example: C:\Menus\Top.xml with css/menu.css writes
    ''' C:\Menus\menu.css. If BrowseText has no backslash, nothing is written and no message is
    ''' shown.
    ''' </summary>
    Private Sub SaveCssFile()
        Dim cssFile, menuFile As String
        Dim ind As Integer
        cssFile = menu.GetMenuProperty("CssFile")
        ' Both empty means there is nothing to save. Text without a CssFile name only prompts the
        ' user for a name.
        If (cssFile = "" And txtMenuCss.Text = "") Then
            ' do nothing if both CssFile property and CssFile text are empty
        ElseIf cssFile = "" And txtMenuCss.Text <> "" Then
            lblStatus.Text = "Enter MenuCssFile."
        Else
            Try
                Dim sw As StreamWriter
                If File.Exists(MapPath(cssFile)) Then
                    ' An existing file outside the menu folder is refused by throwing, and the
                    ' Catch then shows the write-permission message.
                    If Not InMenuFolder(MapPath(cssFile)) Then Throw New UnauthorizedAccessException
                    sw = New StreamWriter(MapPath(cssFile))
                    sw.Write(txtMenuCss.Text)
                    sw.Close()
                Else 'file does not exist
                    menuFile = BrowseText.Value
                    ind = menuFile.LastIndexOf("\")
                    If ind > -1 Then
                        'get just file part of cssFile
                        Dim i As Integer = cssFile.LastIndexOf("\")
                        If i = -1 Then
                            i = cssFile.LastIndexOf("/")
                        End If
                        If i > -1 Then
                            cssFile = cssFile.Substring(i + 1)
                        End If

                        cssFile = menuFile.Substring(0, ind + 1) & cssFile
                        If Not InMenuFolder(cssFile) Then Throw New UnauthorizedAccessException
                        sw = New StreamWriter(cssFile)
                        sw.Write(txtMenuCss.Text)
                        sw.Close()
                    End If
                End If
            Catch ex As Exception
                lblStatus.Text = "<A HREF=""Documents/FAQ.htm#Q4"" target=""_blank""><font color=red>Menu CSS file cannot be saved. Click here to see FAQ about ASPNET write permissions.</font></A>"
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the largest n among item IDs of the form "Item" &amp; n, or "0" when none match. The
    ''' loaders use it to seed txtItemCount.
    ''' </summary>
    Private Function GetHighestItemID() As String
        Dim xmlDoc As New XmlDocument
        Dim itemIDInt As Integer = 0
        Dim rootNode As XmlNode
        xmlDoc.LoadXml(menu.GetMenu())
        rootNode = xmlDoc.DocumentElement.FirstChild
        If Not rootNode Is Nothing Then
            FindHighestItemID(rootNode, itemIDInt)
        End If
        Return CStr(itemIDInt)
    End Function

    Private Sub FindHighestItemID(ByVal groupNode As XmlNode, ByRef highestItemID As Integer)
        Dim groupNodes As XmlNodeList
        Dim listCount As Integer
        Dim i As Integer
        Dim itemNode As XmlNode
        Dim itemID As String
        Dim itemIDInt As Integer
        groupNodes = groupNode.ChildNodes
        listCount = groupNodes.Count
        For i = 0 To listCount - 1
            itemNode = groupNodes.Item(i)
            itemID = menu.GetItemID(itemNode)
            ' The prefix is matched case-insensitively, and Len > 4 rules out a bare "Item".
            ' Example: IDs Item3, item12 and Home give 12. A suffix too large for CInt throws
            ' OverflowException, which the loaders' Catch reports.
            If Len(itemID) > 4 AndAlso (LCase(Left(itemID, 4)) = "item" And IsNumeric(Right(itemID, Len(itemID) - 4))) Then
                itemIDInt = CInt(Right(itemID, Len(itemID) - 4))
                If itemIDInt > highestItemID Then
                    highestItemID = itemIDInt
                End If
            End If
            If itemNode.HasChildNodes Then
                ' Descends through each item's first child, as LoadGroup does, so the search
                ' covers the same items the tree shows.
                FindHighestItemID(itemNode.FirstChild, highestItemID)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Editing the CSS marks the menu as unsaved without changing the menu XML.
    ''' </summary>
    Private Sub txtMenuCss_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMenuCss.TextChanged
        lblMenuModified.Visible = True
    End Sub

    ''' <summary>
    ''' The postback itself re-renders the preview; Page_PreRender assigns the same CSS text again
    ''' afterwards.
    ''' </summary>
    Private Sub ibRefreshMenu_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibRefreshMenu.Click
        um.MenuCssText = txtMenuCss.Text
    End Sub

    ''' <summary>
    ''' Casts e to MenuClickEventArgs to read the PostBackValue of the preview item that was
    ''' clicked.
    ''' </summary>
    Private Sub um_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles um.Click
        lblStatus.Text = "PostBackValue: " + CType(e, Karamasoft.WebControls.MenuClickEventArgs).PostBackValue
    End Sub

End Class
