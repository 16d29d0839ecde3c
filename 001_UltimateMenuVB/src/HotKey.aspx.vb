Imports System
Imports Karamasoft.WebControls

Public Class HotKey
	Inherits System.Web.UI.Page
	
#Region " Web Form Designer Generated Code "
	
	Protected WithEvents lblPostBackValue As System.Web.UI.HtmlControls.HtmlGenericControl
	Protected WithEvents umHK As Karamasoft.WebControls.UltimateMenu
	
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
	End Sub
	
	''' <summary>
	''' Runs on a menu click postback; CType throws InvalidCastException unless e is a
	''' MenuClickEventArgs.
	''' </summary>
	Private Sub umHK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles umHK.Click
		
		' InnerText HTML-encodes, so any markup in PostBackValue shows as plain text.
		lblPostBackValue.InnerText = "PostBackValue: " & CType(e, MenuClickEventArgs).PostBackValue
		
	End Sub
	
End Class
