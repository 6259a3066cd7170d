<%@ Page AutoEventWireup="false" Inherits="vbExceptionSnippet.ErrorEvents" %>
<html>
<head><title>ErrorEvents</title></head>
<body>
    <form id="Form1" method="post" runat="server">
        <asp:Literal id="litError" runat="server" />
        <asp:Button id="butError" runat="server" Text="Raise Error" />
    </form>
</body>
</html>
