<%@ Page AutoEventWireup="false" CodeBehind="ImportVendor.aspx.vb" Inherits="Inventory_ImportVendor" %>
<!DOCTYPE html>
<html>
<head><title>Import Vendor</title></head>
<body>
    <form id="form1" runat="server">
        <asp:FileUpload ID="FileUpload1" runat="server" />
        <asp:Button ID="btnUpload" runat="server" Text="Upload" />
        <asp:GridView ID="GridView1" runat="server" />
        <pre id="myTable" runat="server"></pre>
    </form>
</body>
</html>
