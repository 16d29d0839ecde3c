<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.Lufthansa" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Look 5</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umLU" runat="server" MenuSource="Menu.xml" />
<asp:Label id="lblSelection" runat="server" />
</form>
</body>
</html>
