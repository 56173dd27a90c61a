<%@ Page AutoEventWireup="false" CodeBehind="signin.aspx.vb" Inherits="signin" %>
<!DOCTYPE html>
<html>
<head><title>Sign In</title></head>
<body><p><asp:Label ID="Message" runat="server" /></p></body>
</html>
