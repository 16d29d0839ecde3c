Imports System
Imports System.Data
Public Class DataBinding
    Inherits System.Web.UI.Page

    Protected WithEvents umDB As Karamasoft.WebControls.UltimateMenu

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

    ''' <summary>
    ''' Runs on every request, postbacks included, so the menu is rebuilt from DataBinding.xml each
    ''' time.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' get path to the XML with data for the menu
        Dim xmlSource As String = Page.MapPath("DataBinding.aspx")
        ' Swaps the page file name at the end of the mapped path, so the XML must sit beside the
        ' page.
        xmlSource = xmlSource.Substring(0, xmlSource.Length - "DataBinding.aspx".Length) & "DataBinding.xml"

        ' get the XML into the dataset
        Dim ds As New DataSet("DataBinding")
        ds.ReadXml(xmlSource)

        ' set menu source
        umDB.DataSource = ds

        ' bind everything
        umDB.DataBind()
    End Sub

End Class
