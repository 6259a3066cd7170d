<%@ Page AutoEventWireup="false" Inherits="vbExceptionSnippet.ExceptionBlock" %>
<html>
<head><title>ExceptionBlock</title></head>
<body>
    <form id="Form1" method="post" enctype="multipart/form-data" runat="server">
        <input type="file" id="filUpload" runat="server" />
        <asp:Button id="butUpload" runat="server" Text="Upload" />
        <asp:ListBox id="lstFiles" runat="server" />
        <asp:Literal id="litError" runat="server" />
    </form>
</body>
</html>
