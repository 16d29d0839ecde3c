<%@ Page Language="C#" AutoEventWireup="false" Inherits="UltimateMenuVB.Frames" %>
<html>
<head><title>Frames</title></head>
<frameset rows="60,*">
  <frame name="top" src="HorizontalFrame.aspx" />
  <frameset cols="180,*">
    <frame name="left" src="VerticalFrame.aspx" />
    <frame name="main" src="MainFrame.aspx" />
  </frameset>
</frameset>
</html>
