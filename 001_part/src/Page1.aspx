<%@ Page Inherits="Page1" %>
<html>
<body>
    <form id="form1" runat="server">
        <asp:HyperLink ID="HyperLink1" runat="server" NavigateUrl="Default.aspx">Default.aspx</asp:HyperLink>
        <asp:HyperLink ID="HyperLink2" runat="server" NavigateUrl="Page.aspx">Page.aspx</asp:HyperLink>
    </form>
</body>
</html>
