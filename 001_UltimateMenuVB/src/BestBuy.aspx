<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.BestBuy" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Image swap</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umBB" runat="server" MenuSource="BestBuy.xml" />
<table>
  <tr id="rowContent" runat="server" bgcolor="#FFFFFF"><td>Pick a department in the menu.</td></tr>
</table>
<img id="imgBottom" runat="server" src="BestBuy_Bottom.gif" alt="" />
</form>
</body>
</html>
