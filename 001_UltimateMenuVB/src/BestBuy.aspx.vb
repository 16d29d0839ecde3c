Imports System
Imports System.IO
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Xml
Public Class BestBuy
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents umBB As Karamasoft.WebControls.UltimateMenu
    Protected WithEvents imgBottom As System.Web.UI.HtmlControls.HtmlImage
    Protected WithEvents rowContent As System.Web.UI.HtmlControls.HtmlTableRow

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub umBB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles umBB.Click
        ' get path to the XML
        Dim xmlSource As String = Page.MapPath("BestBuy.aspx")
        ' Swaps the page file name at the end of the mapped path for the XML name, so the XML must
        ' sit beside the page. For example, ...\Demo\BestBuy.aspx becomes ...\Demo\BestBuy.xml.
        xmlSource = Left(xmlSource, Len(xmlSource) - Len("BestBuy.aspx")) & "BestBuy.xml"

        ' get the XML ready
        Dim xmlMenuSource As New XmlDocument
        ' The document is reloaded from the file on every click, so only the item clicked this
        ' time differs from the file.
        xmlMenuSource.Load(xmlSource)

        ' the clicked item can be retrieved via PostBackValue event argument
        Dim clickedItemCaption As String = CType(e, Karamasoft.WebControls.MenuClickEventArgs).PostBackValue

        ' modify the page depending on the clicked item
        Select Case clickedItemCaption
            ' Any other caption leaves the images and colour alone, but the menu source is still
            ' reassigned below.
            Case "Computers"
                imgBottom.Src = "BestBuy_BottomComp.gif"
                rowContent.BgColor = "#CC3333"
                SetItemAttribute(xmlMenuSource, clickedItemCaption, "ImagePath", "BestBuy_Comp_Over.gif")
            Case "Music"
                imgBottom.Src = "BestBuy_BottomMusic.gif"
                rowContent.BgColor = "#FF6600"
                SetItemAttribute(xmlMenuSource, clickedItemCaption, "ImagePath", "BestBuy_Music_Over.gif")
            Case "Electronics"
                imgBottom.Src = "BestBuy_BottomElec.gif"
                rowContent.BgColor = "#319C31"
                SetItemAttribute(xmlMenuSource, clickedItemCaption, "ImagePath", "BestBuy_Elec_Over.gif")
        End Select

        ' apply changes to the menu
        umBB.MenuSourceXml = xmlMenuSource.OuterXml
    End Sub

    ''' <summary>
    ''' Sets one attribute on the first Item whose Caption equals caption. The caption must not
    ''' contain a double quote. With no match, item is Nothing and SetAttribute throws.
    ''' </summary>
    Private Sub SetItemAttribute(ByRef menu As XmlDocument, ByVal caption As String, _
                                    ByVal attribName As String, ByVal attribValue As String)
        Dim xPathQuery As String = "//Item [@Caption=""" & caption & """]"
        Dim item As XmlElement

        item = CType(menu.DocumentElement.SelectSingleNode(xPathQuery), XmlElement)
        item.SetAttribute(attribName, attribValue)
    End Sub
End Class
