<%@ Page Inherits="DrareRen.DatePickerObject" %>
<html>
<head>
    <title>Date</title>
    <base target="_self" />
</head>
<body>
    <form id="DatePickerForm" runat="server">
        <asp:Calendar ID="Calendar1" runat="server" />
    </form>
</body>
</html>
