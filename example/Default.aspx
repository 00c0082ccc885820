<%@ Page Inherits="DrareRen.DefaultPage" %>
<%@ Register TagPrefix="drr" Namespace="DrareRen" Assembly="DrareRen" %>
<html>
<head>
    <title>DrareRen example</title>
</head>
<body>
    <form id="Form" runat="server">
        <asp:DataGrid ID="Grid" runat="server" AutoGenerateColumns="False">
            <Columns>
                <drr:TextEditColumn HeaderText="Name" DataField="Name" InterfacePageName="Pick.aspx" />
                <drr:DatePickerColumn HeaderText="Date" DataField="When" Format="DDMMYYYY" DelimiterChar="." />
                <drr:NumericColumn HeaderText="Amount" DataField="Amount" DefaultValue="0" />
                <drr:TextFractionsColumn HeaderText="Code" DataField="Code" DelimiterChar="-" />
                <drr:DropDownColumn HeaderText="Colour" DataField="Colour" />
                <drr:ComboBoxColumn HeaderText="City" DataField="City" DisplayMember="Name" ValueMember="Id" InterfacePageName="Pick.aspx" />
                <asp:EditCommandColumn EditText="Edit" UpdateText="Update" CancelText="Cancel" />
            </Columns>
        </asp:DataGrid>
        <asp:Button ID="Save" runat="server" Text="Save" />
    </form>
</body>
</html>
