<%@ Page Title="" Language="VB" AutoEventWireup="false" CodeFile="groups.v2.aspx.vb" Inherits="editor_phone_params_groups_v2" MasterPageFile="~/editor/builder/mp_popup2.master" %>

<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" runat="Server">

    <asp:HiddenField ID="hid_SchemeGUID" runat="server" />
    <asp:HiddenField ID="hid_AccountImportGroupGUID" runat="server" />

    <telerik:RadGrid runat="server" ID="rGrid" />

    <div id="div_import" runat="server" style="display:none;">
        <table id="tbl_import" runat="server" cellpadding="0" cellspacing="0">
            <tr>
                <td><asp:FileUpload ID="upl_import" runat="server" /></td>
                <td><asp:CheckBox ID="cBox_removeExisting" runat="server" /></td>
                <td><asp:ImageButton ID="btn_import" runat="server" /></td>
            </tr>
            <tr>
                <td colspan="3"><asp:Label ID="lbl_ImportAccountsInfo" runat="server" /></td>
            </tr>
        </table>
    </div>

</asp:Content>
