<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.BgImages" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Background images</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umBI" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
