<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.OpenOnClick" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Open on click</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umOC" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
