<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.Fidelity" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Look 4</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umFI" runat="server" MenuSource="Menu.xml" />
</form>
</body>
</html>
