<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.DataBinding" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Data binding</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umDB" runat="server" />
</form>
</body>
</html>
