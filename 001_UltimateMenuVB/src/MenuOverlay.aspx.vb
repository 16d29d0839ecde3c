Imports System

Public Class MenuOverlay
	Inherits System.Web.UI.Page
	
#Region " Web Form Designer Generated Code "
    
	Protected WithEvents umMO As Karamasoft.WebControls.UltimateMenu
	Protected WithEvents ddl As System.Web.UI.WebControls.DropDownList
	
	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub
	
	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub
	
#End Region
	
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'Put user code to initialize the page here
		If Page.IsPostBack = False Then
			ddl.Items.Add("MenuOverlay On")
			ddl.Items.Add("MenuOverlay Off")
		End If
	End Sub
	
	Private Sub ddl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddl.SelectedIndexChanged
		
		' Matches on the exact text added in Page_Load; any other text turns the overlay off.
		If ddl.SelectedItem.Text = "MenuOverlay On" Then
			umMO.MenuOverlay = "True"
		Else
			umMO.MenuOverlay = "False"
		End If
		
	End Sub
	
End Class
