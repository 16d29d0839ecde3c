<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.FilterTransition" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Transitions</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umFT" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
