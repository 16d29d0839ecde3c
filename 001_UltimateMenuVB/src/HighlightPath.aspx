<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.HighlightPath" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Highlight path</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umHP" runat="server" MenuSource="HighlightPath.xml" />
<p><span id="lblPostBackValue" runat="server" /></p>
</form>
</body>
</html>
