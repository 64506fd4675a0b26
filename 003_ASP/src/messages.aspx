<%@ Page Language="VB" MasterPageFile="~/editor/builder/mp_editor.master" AutoEventWireup="false" CodeFile="messages.aspx.vb" Inherits="editor_phone_params_messages" ValidateRequest="false" %>

<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" runat="Server">
<table cellpadding="0" cellspacing="0" class="holderContent">
    <tr>
        <td><telerik:RadGrid ID="rGrid" runat="server" /></td>
    </tr>
</table>
</asp:Content>
