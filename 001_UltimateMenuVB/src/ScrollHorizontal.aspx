<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.ScrollHorizontal" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Scroll horizontal</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umSH" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
