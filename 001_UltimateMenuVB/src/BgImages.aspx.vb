''' <summary>
''' Code-behind with no server-side behaviour of its own.
''' </summary>
Public Class BgImages
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The field name must match the menu's ID in the markup, or it stays Nothing.
    ''' </summary>
    Protected WithEvents umBI As Karamasoft.WebControls.UltimateMenu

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

End Class
