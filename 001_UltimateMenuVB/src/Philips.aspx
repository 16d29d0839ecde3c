<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.Philips" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Look 8</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umPH" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
