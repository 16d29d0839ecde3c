Imports System
Imports Karamasoft.WebControls

Public Class HighlightPath
	Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    Protected WithEvents umHP As Karamasoft.WebControls.UltimateMenu
	Protected WithEvents lblPostBackValue As System.Web.UI.HtmlControls.HtmlGenericControl

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

#End Region

	''' <summary>
	''' Runs on every request, first load and postback alike, so the label is rewritten each time.
	''' </summary>
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'Put user code to initialize the page here
		lblPostBackValue.InnerHtml = "GetNavigationPath("":"", True) returns """ & umHP.GetNavigationPath(":", True, False, "") & """"

	End Sub

End Class
