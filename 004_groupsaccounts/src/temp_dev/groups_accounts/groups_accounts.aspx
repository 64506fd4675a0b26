<%@ Page Language="VB" AutoEventWireup="false" CodeFile="groups_accounts.aspx.vb" Inherits="temp_dev_groups_accounts_groups_accounts" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title></title>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="sm" runat="server"></asp:ScriptManager>
    <asp:HiddenField ID="hid_schemeGUID" runat="server" />
    <asp:HiddenField ID="hid_groupGUID" runat="server" />
    <telerik:RadGrid ID="rGrid" runat="server" Width="1200px">
        </telerik:RadGrid>
    </form>
</body>
</html>
