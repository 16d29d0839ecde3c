<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.SubmenuAlign" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Submenu align</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umSA" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
