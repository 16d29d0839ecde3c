<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.HorizontalFrame" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Horizontal frame</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umHF" runat="server" MenuSource="Frames.xml" />
</form>
</body>
</html>
