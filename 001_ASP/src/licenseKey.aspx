<%@ Page Title="" Language="VB" AutoEventWireup="false" Inherits="editor_licensing_licenseKey" CodeFile="licenseKey.aspx.vb" MasterPageFile="~/editor/builder/mp_popup.master" ValidateRequest="false" EnableSessionState="true" EnableViewState="true" %>
    
<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" Runat="Server">
    <asp:HiddenField runat="server" id="hid_GUID" />
    <asp:HiddenField runat="server" id="hid_update" />
    <asp:HiddenField runat="server" id="hid_BrandID" />
    <asp:HiddenField runat="server" id="hid_LicenseDate" />
    <table cellpadding="1" cellspacing="0" style="float:left;">
        <tr>
            <td><asp:Label ID="lbl_customerNumber" runat="server" /></td>
            <td><asp:Label ID="val_customerNumber" runat="server" /></td>
            <td></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_invoiceNumber" runat="server" /></td>
            <td><asp:Label ID="val_invoiceNumber" runat="server" /></td>
            <td></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_licenseKey" runat="server" /></td>
            <td><asp:Label ID="val_licenseKey" runat="server" /></td>
            <td><asp:ImageButton ID="btn_generateCode" runat="server" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_licenseDate" runat="server" /></td>
            <td><asp:TextBox ID="tbox_licenseDate" runat="server" /></td>
            <td></td>
        </tr> 
        <tr>
            <td><asp:Label ID="lbl_licenseCounter" runat="server" /></td>
            <td><asp:TextBox ID="tbox_licenseCounter" runat="server" /></td>
            <td></td>
        </tr>
        <tr>
            <td></td>
            <td><asp:ImageButton id="btn_save" runat="server" /></td>
            <td></td>
        </tr>
    </table>
    <div style="float:left; margin-left:32px;">
        <asp:Label ID="lbl_params" runat="server" />
        <br />
        <asp:TextBox id="tbox_params" runat="server" />
    </div>
</asp:Content>
