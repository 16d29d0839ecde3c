<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.AllImages" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Images</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umAI" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
