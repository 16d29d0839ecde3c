<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.AllVertical" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>All vertical</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umAV" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
