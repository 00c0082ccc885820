<%@ Page Inherits="DrareRen.PickPage" %>
<html>
<head>
    <title>Pick</title>
    <base target="_self" />
</head>
<body>
    <form id="Form" runat="server">
        <asp:ListBox ID="Values" runat="server" AutoPostBack="True" Rows="4" />
    </form>
</body>
</html>
