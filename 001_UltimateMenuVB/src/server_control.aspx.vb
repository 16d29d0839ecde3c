Imports System.Web.UI

Public Class ServerControl
	Inherits System.Web.UI.Page
	
#Region " Web Form Designer Generated Code "
    
    Protected WithEvents umSC As Karamasoft.WebControls.UltimateMenu
	Protected WithEvents lblSelection As System.Web.UI.WebControls.Label
	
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
	''' Has no Handles clause, so it runs only when wired by name to a check box event; sender must
	''' be a CheckBox or the casts throw.
	''' </summary>
	Public Sub CheckSelection(ByVal sender As Object, ByVal e As System.EventArgs)
		
		Dim sCtlID As String
		Dim binChecked As Boolean
		Dim sCheckedText As String
		Dim coursetextbox As WebControls.TextBox
		
		sCtlID = CType(sender, WebControls.CheckBox).ID
		binChecked = CType(sender, WebControls.CheckBox).Checked
		
		If binChecked = True Then
			sCheckedText = " checked."
		Else
			sCheckedText = " unchecked."
		End If
		
		' The optional box takes its caption from the text box inside the menu, not from its own
		' Text.
		If sCtlID = "cbOptional" Then
			' txtOptional must sit inside umSC; FindControl returns Nothing if it is not found
			' there.
			coursetextbox = CType(umSC.FindControl("txtOptional"), WebControls.TextBox)
			lblSelection.Text = Server.HtmlEncode(coursetextbox.Text) & " is" & sCheckedText
		Else
			lblSelection.Text = (CType(sender, WebControls.CheckBox)).Text & " is" & sCheckedText
		End If
		
	End Sub
	
	''' <summary>
	''' Also wired by name; sender must be a TextBox. Empty text gives "Optional is set to ."
	''' </summary>
	Public Sub GetOptionalCourse(ByVal sender As Object, ByVal e As System.EventArgs)
		lblSelection.Text = "Optional is set to " & Server.HtmlEncode((CType(sender, WebControls.TextBox)).Text) & "."
	End Sub
	
End Class
