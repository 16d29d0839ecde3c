<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.MS" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Look 6</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umMS" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
