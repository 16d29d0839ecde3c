Imports System
Imports System.Xml
Imports System.Web.UI

Public Class MenuTimeout
	Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    Protected WithEvents txtHideTimeout As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnUpdateTimeout As System.Web.UI.WebControls.Button
	Protected WithEvents umMT As Karamasoft.WebControls.UltimateMenu
	Protected WithEvents txtShowTimeout As System.Web.UI.WebControls.TextBox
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


	Private Sub btnUpdateTimeout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateTimeout.Click
		
		Dim xdoc As Xml.XmlDocument = New XmlDocument()
		' With no resolver, Load does not fetch external DTDs or entities named in the file.
		xdoc.XmlResolver = Nothing
		Dim sXmlFilePath As String
		sXmlFilePath = Page.MapPath("MenuTimeout.aspx")
		' Strips the page file name from the mapped path to get its folder, e.g.
		' ...\Misc\MenuTimeout.aspx becomes ...\Misc\MenuTimeout.xml.
		sXmlFilePath = Microsoft.VisualBasic.Left(sXmlFilePath, Microsoft.VisualBasic.Len(sXmlFilePath) - Microsoft.VisualBasic.Len("MenuTimeout.aspx")) & "MenuTimeout.xml"
		xdoc.Load(sXmlFilePath)
		' Values are copied as typed with no numeric check; empty text writes an empty attribute.
		xdoc.DocumentElement.SetAttribute("HideTimeout", txtHideTimeout.Text)
		xdoc.DocumentElement.SetAttribute("ShowTimeout", txtShowTimeout.Text)
		' The file on disk is not written back; the new timeouts reach the menu only through this
		' property.
		umMT.MenuSourceXml = xdoc.OuterXml
		
	End Sub
End Class
