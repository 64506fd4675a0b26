<%@ Page Language="vb" AutoEventWireup="false" CodeFile="importExport.aspx.vb" Inherits="editor_system_importExport" validateRequest="false" MasterPageFile="~/editor/builder/mp_editor.master" %>

<asp:Content ContentPlaceholderID="cph_01" runat="server">
    
<div class="div_masterHolder">

    <div class="div_holder">
        <table cellpadding="2" cellspacing="0" style="width:100%">
            <tr>
                <td colspan="4"><asp:Label ID="lbl_Export" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:CheckBox ID="cBox_Agents" runat="server" /></td>
                <td><asp:CheckBox ID="cBox_Schemes" runat="server" /></td>
                <td><asp:CheckBox ID="cBox_ParamsError" runat="server" /></td>
                <td><asp:CheckBox ID="cBox_Messages" runat="server" /></td>
            </tr>
            <tr>
                <td colspan="4"><asp:ImageButton ID="btn_Export" runat="server" /></td>
            </tr>
        </table>
    </div>
    <div ID="div_import" runat="server" class="div_holder">
        <table cellpadding="2" cellspacing="0" style="width:100%">
            <tr>
                <td><asp:Label ID="lbl_Import" runat="server" /></td>
            </tr>
            <tr>
                <td><input ID="upl_Import" type="file" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:ImageButton ID="btn_Import" runat="server" /></td>
            </tr>
        </table>
    </div>
    <div ID="div_primary" runat="server" class="div_holder">
        <table cellpadding="2" cellspacing="0" style="width:100%">
            <tr>
                <td><asp:Label ID="info_AutobackupPrimary" runat="server" /></td>
                <td></td>
            </tr>
            <tr>
                <td><asp:ImageButton ID="btn_ImportFromPrimary" runat="server" /></td>
                <td><asp:ImageButton ID="btn_ExportToPrimary" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="lbl_ImportFromPrimary" runat="server" /></td>
                <td><asp:Label ID="lbl_ExportToPrimary" runat="server" /></td>
            </tr>
        </table>
    </div>
    <div ID="div_fallback" runat="server" class="div_holder">
        <table cellpadding="2" cellspacing="0" style="width:100%">
            <tr>
                <td><asp:Label ID="info_AutobackupFallback" runat="server" /></td>
                <td></td>
            </tr>
            <tr>
                <td><asp:ImageButton ID="btn_ImportFromFallback" runat="server" /></td>
                <td><asp:ImageButton ID="btn_ExportToFallback" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="lbl_ImportFromFallback" runat="server" /></td>
                <td><asp:Label ID="lbl_ExportToFallback" runat="server" /></td>
            </tr>
        </table>
    </div>
    
</div>

</asp:Content>
