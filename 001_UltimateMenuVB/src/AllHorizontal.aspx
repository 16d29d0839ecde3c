<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.AllHorizontal" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>All horizontal</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umAH" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
