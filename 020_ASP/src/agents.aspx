<%@ Page Language="vb" AutoEventWireup="false" CodeFile="agents.aspx.vb" Inherits="editor_system_agents" MasterPageFile="~/editor/builder/mp_editor.master" ValidateRequestMode="Disabled" %>
<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" Runat="Server">

    <asp:HiddenField ID="hid_showPasswords" runat="server" />
    <table cellpadding="0" cellspacing="0" class="holderContent">
        <tr>
            <td><telerik:RadGrid ID="rGrid" runat="server" /></td>
        </tr>
    </table>

</asp:Content>
