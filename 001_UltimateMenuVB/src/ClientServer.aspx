<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.ClientServer" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Client and server</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umCS" runat="server" MenuSource="PostBackMenu.xml" />
<p><span id="lblPostBackValue" runat="server" /></p>
</form>
</body>
</html>
