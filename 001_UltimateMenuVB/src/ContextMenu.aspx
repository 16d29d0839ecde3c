<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.ContextMenu" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Context menu</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umCM" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
