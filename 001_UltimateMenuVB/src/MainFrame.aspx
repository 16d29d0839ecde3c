<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.MainFrame" %>
<html>
<head><title>Main frame</title></head>
<body>
<p>Pages picked in the menus open in this frame.</p>
</body>
</html>
