<%@ Control Language="VB" AutoEventWireup="false" CodeFile="API_IP_Restriction.ascx.vb" Inherits="editor_licensing_API_IP_Restriction" %>

<style type="text/css">
    .uc_form_wrapper { margin:10px; display:table; }
    .uc_form_wrapper > div { display:table-row; }
    .uc_form_wrapper > div > * { display:table-cell; padding:5px; }
    .div_ipAddresses, .div_schemes { display:inline-block; }
    .div_add_ipAddress, .div_add_schemes { display:none; }
    .btn_action { vertical-align: middle; cursor: pointer; }
    .btn_cancel { background:salmon; color: firebrick; padding: 1px 8px; border:solid 1px firebrick; }

    /* avoid schemes styling from common.css */
    .div_schemes { margin:0; }
    .div_schemes > div { float:none; }
    /* ************************************* */
</style>

<asp:HiddenField ID="hid_ipAddresses" runat="server" />
<asp:HiddenField ID="hid_schemes" runat="server" />

<div class="uc_form_wrapper">
    <div>
        <asp:Label ID="lit_Description" runat="server" />
        <asp:TextBox ID="tbox_Description" runat="server" />
    </div>
    <div>
        <asp:Label ID="lit_ipAddresses" runat="server" />
        <div>
            <div ID="div_ipAddresses" runat="server" class="div_ipAddresses"></div>
            <asp:Image ID="img_add_ipAddress" runat="server" CssClass="btn_action" />
            <div ID="div_add_ipAddress" runat="server" class="div_add_ipAddress">
                <asp:TextBox ID="tbox_ipAddress" runat="server" />
                <asp:Image ID="btn_add_ipAddress" runat="server" CssClass="btn_action" /> 
                <asp:Image ID="btn_cancelAdd_ipAddress" runat="server" CssClass="btn_action cancel" />
            </div>
        </div>
    </div>
    <div>
        <asp:Label ID="lit_schemes" runat="server" />
        <div>
            <div ID="div_schemes" runat="server" class="div_schemes"></div>
            <asp:Image ID="img_add_scheme" runat="server" CssClass="btn_action" />
            <div ID="div_add_schemes" runat="server" class="div_add_schemes">
                <telerik:RadComboBox ID="cmb_schemes" runat="server" />
                <asp:Image ID="btn_add_scheme" runat="server" CssClass="btn_action" /> 
                <asp:Image ID="btn_cancelAdd_scheme" runat="server" CssClass="btn_action cancel" />
            </div>
        </div>
    </div>
    <div>
        <div><asp:Button ID="btn_save" runat="server" /></div>
        <div><asp:Button ID="btn_cancel" runat="server" CssClass="btn_cancel" /></div>
    </div>
</div>
