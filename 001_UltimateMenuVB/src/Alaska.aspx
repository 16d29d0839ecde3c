<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.Alaska" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Alaska</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umAA" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
