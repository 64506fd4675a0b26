<%@ Page Language="VB" AutoEventWireup="false" CodeFile="cmd.aspx.vb" Inherits="editor_builder_cmd" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title></title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:TextBox ID="tbox_cmd" runat="server"></asp:TextBox>
        <asp:Button ID="btn_cmd" runat="server" />
        <div id="div_results" runat="server"></div>
    </form>
</body>
</html>
