<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.MouseOver" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Mouse over</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umMO" runat="server" MenuSource="PostBackMenu.xml" />
<p><span id="lblPostBackValue" runat="server" /></p>
</form>
</body>
</html>
