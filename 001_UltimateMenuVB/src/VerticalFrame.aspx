<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.VerticalFrame" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Vertical frame</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umVF" runat="server" MenuSource="Frames.xml" />
</form>
</body>
</html>
