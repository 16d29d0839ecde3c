<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.MenuOverlay" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Overlay</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umMO" runat="server" MenuSource="Menu.xml" />
<p><asp:DropDownList id="ddl" runat="server" AutoPostBack="True" /></p>
</form>
</body>
</html>
