<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.ServerControl" %>
<%@ Register TagPrefix="um" Namespace="Karamasoft.WebControls" Assembly="MenuControl" %>
<html>
<head><title>Server controls</title></head>
<body>
<form id="Form1" runat="server">
<um:UltimateMenu id="umSC" runat="server" MenuSource="server_control.xml">
  <asp:CheckBox id="cbMath" runat="server" Text="Math" AutoPostBack="True" OnCheckedChanged="CheckSelection" />
  <asp:CheckBox id="cbHistory" runat="server" Text="History" AutoPostBack="True" OnCheckedChanged="CheckSelection" />
  <asp:CheckBox id="cbOptional" runat="server" AutoPostBack="True" OnCheckedChanged="CheckSelection" />
  <asp:TextBox id="txtOptional" runat="server" Text="Art" AutoPostBack="True" OnTextChanged="GetOptionalCourse" />
</um:UltimateMenu>
<p><asp:Label id="lblSelection" runat="server" /></p>
</form>
</body>
</html>
