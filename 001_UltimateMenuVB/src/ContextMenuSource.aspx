<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.ContextMenuSource" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Grid menus</title></head>
<body>
<form id="Form1" runat="server">
<p>Department: <asp:TextBox id="txtDepartment" runat="server" /></p>
<um:UltimateMenu id="umDM" runat="server" MenuSource="Departments.xml" />
<p>Grid style:</p>
<um:UltimateMenu id="umSM" runat="server" MenuSource="GridStyles.xml" />
<asp:DataGrid id="dgEmployee" runat="server" />
</form>
</body>
</html>
