' Shows employee rows from Employees.xml in a DataGrid and lets two menus post back to change it:
' umDM narrows the rows by department and umSM recolors parts of the grid. Page_Load binds the
' full list, sorted by department, only on the first request. umDM_Click copies the posted value
' into txtDepartment and passes it to FilterDataGrid, which reads the XML file again on every
' call. umSM_Click passes its value to StyleDataGrid, which changes one color on one grid style
' per click.
Imports System
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Public Class ContextMenuSource
    Inherits System.Web.UI.Page

    Protected WithEvents txtDepartment As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Style menu; each item's PostBackValue must equal one of the Case strings in StyleDataGrid to
    ''' have any effect.
    ''' </summary>
    Protected WithEvents umSM As Karamasoft.WebControls.UltimateMenu
    Protected WithEvents dgEmployee As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Department menu; its PostBackValue is either ALL or a department prefix used by
    ''' FilterDataGrid.
    ''' </summary>
    Protected WithEvents umDM As Karamasoft.WebControls.UltimateMenu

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
        ' Postbacks skip this block, so after the first request only the menu handlers rebind the
        ' grid.
        If (Not Page.IsPostBack) Then
            ' get path to the XML with data for grid view
            Dim xmlSource As String = Page.MapPath("ContextMenuSource.aspx")
            ' Turns the page's physical path into the path of Employees.xml in the same folder by
            ' cutting off the page name, e.g. D:\web\ContextMenuSource.aspx becomes
            ' D:\web\Employees.xml.
            xmlSource = xmlSource.Substring(0, xmlSource.Length - "ContextMenuSource.aspx".Length) & "Employees.xml"

            ' get the XML into the dataset
            Dim ds As New DataSet
            ' The XML must produce a table named Employee with a Department column, or the lines
            ' below fail.
            ds.ReadXml(xmlSource)

            ' create dataview
            Dim dv As DataView

            ' retrieve the default view
            dv = ds.Tables("Employee").DefaultView
            ' Ascending sort on Department, the same order FilterDataGrid uses, so the grid looks
            ' alike before and after filtering.
            dv.Sort = "Department"

            ' fill in grid
            dgEmployee.DataSource = dv
            dgEmployee.DataBind()
        End If
    End Sub

    Private Sub umDM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles umDM.Click
        ' selected department can be retrieved via PostBackValue event argument
        txtDepartment.Text = CType(e, Karamasoft.WebControls.MenuClickEventArgs).PostBackValue
        ' The text box and the filter use the same posted value, so the box always shows what the
        ' grid was filtered by.
        FilterDataGrid(txtDepartment.Text)
    End Sub

    ''' <summary>
    ''' Rebuilds the DataSet from disk instead of reusing the one from Page_Load, since that one
    ''' does not outlive the first request.
    ''' </summary>
    Private Sub FilterDataGrid(ByVal department As String)
        ' get path to the XML with data for grid view
        Dim xmlSource As String = Page.MapPath("ContextMenuSource.aspx")
        xmlSource = xmlSource.Substring(0, xmlSource.Length - "ContextMenuSource.aspx".Length) & "Employees.xml"

        ' get the XML into the dataset
        Dim ds As New DataSet
        ds.ReadXml(xmlSource)

        ' create dataview
        Dim dv As DataView

        ' retrieve the default view or filtered table depending on department
        If (department = "ALL") Then
            ' Only the exact, case-sensitive value ALL shows every row.
            dv = ds.Tables("Employee").DefaultView
            dv.Sort = "Department"
        Else
            ' Prefix match: a value of Sal keeps rows whose Department starts with Sal, such as
            ' Sales. Single quotes are doubled so a value like R&D's becomes 'R&D''s%' inside the
            ' filter expression. An empty value gives LIKE '%', which keeps every row whose
            ' Department is not null.
            dv = New DataView(ds.Tables("Employee"), "Department LIKE '" & Replace(department, "'", "''") & "%'", _
                "Department", DataViewRowState.CurrentRows)
        End If

        ' fill in grid
        dgEmployee.DataSource = dv
        dgEmployee.DataBind()
    End Sub

    Private Sub umSM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles umSM.Click
        ' selected style can be retrieved via PostBackValue event argument
        Dim gridStyle As String = CType(e, Karamasoft.WebControls.MenuClickEventArgs).PostBackValue
        ' Styling does not rebind the grid; it only changes style properties on whatever the grid
        ' currently holds.
        StyleDataGrid(gridStyle)
    End Sub

    Private Sub StyleDataGrid(ByVal gridStyle As String)
        ' Strings must match exactly, including spaces and case; any other value falls through and
        ' changes nothing.
        Select Case gridStyle
            ' set of cases for style
            Case "HeaderStyle - BackColor - Black"
                dgEmployee.HeaderStyle.BackColor = Color.Black
            Case "HeaderStyle - BackColor - White"
                dgEmployee.HeaderStyle.BackColor = Color.White
            Case "HeaderStyle - BackColor - DarkBlue"
                dgEmployee.HeaderStyle.BackColor = Color.DarkBlue
            Case "HeaderStyle - BackColor - Orange"
                dgEmployee.HeaderStyle.BackColor = Color.Orange
            Case "HeaderStyle - BackColor - Gainsboro"
                dgEmployee.HeaderStyle.BackColor = Color.Gainsboro

            Case "HeaderStyle - ForeColor - Black"
                dgEmployee.HeaderStyle.ForeColor = Color.Black
            Case "HeaderStyle - ForeColor - White"
                dgEmployee.HeaderStyle.ForeColor = Color.White
            Case "HeaderStyle - ForeColor - DarkBlue"
                dgEmployee.HeaderStyle.ForeColor = Color.DarkBlue
            Case "HeaderStyle - ForeColor - Orange"
                dgEmployee.HeaderStyle.ForeColor = Color.Orange
            Case "HeaderStyle - ForeColor - Gainsboro"
                dgEmployee.HeaderStyle.ForeColor = Color.Gainsboro

            Case "ItemStyle - BackColor - Black"
                dgEmployee.ItemStyle.BackColor = Color.Black
            Case "ItemStyle - BackColor - White"
                dgEmployee.ItemStyle.BackColor = Color.White
            Case "ItemStyle - BackColor - DarkBlue"
                dgEmployee.ItemStyle.BackColor = Color.DarkBlue
            Case "ItemStyle - BackColor - Orange"
                dgEmployee.ItemStyle.BackColor = Color.Orange
            Case "ItemStyle - BackColor - Gainsboro"
                dgEmployee.ItemStyle.BackColor = Color.Gainsboro

            Case "ItemStyle - ForeColor - Black"
                dgEmployee.ItemStyle.ForeColor = Color.Black
            Case "ItemStyle - ForeColor - White"
                dgEmployee.ItemStyle.ForeColor = Color.White
            Case "ItemStyle - ForeColor - DarkBlue"
                dgEmployee.ItemStyle.ForeColor = Color.DarkBlue
            Case "ItemStyle - ForeColor - Orange"
                dgEmployee.ItemStyle.ForeColor = Color.Orange
            Case "ItemStyle - ForeColor - Gainsboro"
                dgEmployee.ItemStyle.ForeColor = Color.Gainsboro

            Case "AlternatingItemStyle - BackColor - Black"
                dgEmployee.AlternatingItemStyle.BackColor = Color.Black
            Case "AlternatingItemStyle - BackColor - White"
                dgEmployee.AlternatingItemStyle.BackColor = Color.White
            Case "AlternatingItemStyle - BackColor - DarkBlue"
                dgEmployee.AlternatingItemStyle.BackColor = Color.DarkBlue
            Case "AlternatingItemStyle - BackColor - Orange"
                dgEmployee.AlternatingItemStyle.BackColor = Color.Orange
            Case "AlternatingItemStyle - BackColor - Gainsboro"
                dgEmployee.AlternatingItemStyle.BackColor = Color.Gainsboro

            Case "AlternatingItemStyle - ForeColor - Black"
                dgEmployee.AlternatingItemStyle.ForeColor = Color.Black
            Case "AlternatingItemStyle - ForeColor - White"
                dgEmployee.AlternatingItemStyle.ForeColor = Color.White
            Case "AlternatingItemStyle - ForeColor - DarkBlue"
                dgEmployee.AlternatingItemStyle.ForeColor = Color.DarkBlue
            Case "AlternatingItemStyle - ForeColor - Orange"
                dgEmployee.AlternatingItemStyle.ForeColor = Color.Orange
            Case "AlternatingItemStyle - ForeColor - Gainsboro"
                dgEmployee.AlternatingItemStyle.ForeColor = Color.Gainsboro
        End Select
    End Sub

End Class
