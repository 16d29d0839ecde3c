<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.ScrollVertical" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Scroll vertical</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umSV" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
