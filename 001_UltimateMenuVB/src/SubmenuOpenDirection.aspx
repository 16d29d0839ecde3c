<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.SubmenuOpenDirection" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Submenu direction</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umSOD" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
