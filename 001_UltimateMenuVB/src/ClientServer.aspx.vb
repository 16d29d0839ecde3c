Public Class ClientServer
    Inherits System.Web.UI.Page

    Protected WithEvents lblPostBackValue As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents umCS As Karamasoft.WebControls.UltimateMenu

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub umCS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles umCS.Click
        ' Shows the value the clicked item posts back. The cast assumes Click always passes
        ' MenuClickEventArgs, otherwise it throws InvalidCastException.
        Me.lblPostBackValue.InnerText = "PostBackValue: " & CType(e, Karamasoft.WebControls.MenuClickEventArgs).PostBackValue
    End Sub

End Class
