<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.HotKey" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Hot keys</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umHK" runat="server" MenuSource="PostBackMenu.xml" />
<p><span id="lblPostBackValue" runat="server" /></p>
</form>
</body>
</html>
