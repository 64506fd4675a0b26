<%@ Page Language="VB" AutoEventWireup="false" CodeFile="calculation.aspx.vb" Inherits="temp_dev_calculation" ValidateRequestMode="Disabled" %>

<%@ Register TagPrefix="telerik" Namespace="Telerik.Web.UI" Assembly="Telerik.Web.UI" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title></title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="sm" runat="server" />
        <table>
            <tr>
                <td>Profil:</td>
                <td>Artikel:</td>
                <td>&nbsp;</td>
            </tr>
            <tr>
                <td><telerik:RadComboBox ID="cmb_customers" runat="server" /></td>
                <td><telerik:RadComboBox ID="cmb_schemes" runat="server" /></td>
                <td><asp:Button ID="btn_get" runat="server" Text="Abrechnung" /></td>
            </tr>
        </table>

        <asp:Table ID="tbl_pdfResults" runat="server" EnableViewState="True" />
    </form>
</body>
</html>
