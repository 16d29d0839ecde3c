<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.FedEx" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Look 3</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umFE" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
