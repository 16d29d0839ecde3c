<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.BMW" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Look 1</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umBMW" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
