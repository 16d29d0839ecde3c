<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.MTV" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Look 7</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umMT" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
