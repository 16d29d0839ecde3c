<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.ItemStatus" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Item status</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umIS" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
