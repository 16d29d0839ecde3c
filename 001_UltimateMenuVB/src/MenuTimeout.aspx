<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.MenuTimeout" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Timeouts</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umMT" runat="server" MenuSource="MenuTimeout.xml" />
<p>Hide timeout (ms): <asp:TextBox id="txtHideTimeout" runat="server" />
Show timeout (ms): <asp:TextBox id="txtShowTimeout" runat="server" />
<asp:Button id="btnUpdateTimeout" runat="server" Text="Update" /></p>
</form>
</body>
</html>
