<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.Duke" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Look 2</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umDU" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
