<%@ Page Language="vb" AutoEventWireup="false" ValidateRequest="false" MasterPageFile="~/editor/builder/mp_editor.master" CodeBehind="schemes.aspx.vb" Inherits="ASP.editor_phone_params_schemes_aspx" %>

<%@ Register Src="~/editor/builder/alphaIndex.ascx" TagName="alphaIndex" TagPrefix="cc2" %>

<asp:Content ID="c_01" runat="server" ContentPlaceHolderID="cph_01">

<asp:HiddenField ID="hid_schemeGUID" runat="server" />
<asp:HiddenField ID="hid_AlphaIndex" runat="server" />
<asp:HiddenField ID="hid_AgentGUID" runat="server" />
<asp:HiddenField ID="hid_ExportSchemeGUID" runat="server" />

<table cellpadding="0" cellspacing="0" class="holderContent">
    <tr>
        <td style="padding-bottom:3px;">
            <table cellpadding="0" cellspacing="0" style="width:100%">
                <tr>
                    <td><cc2:alphaIndex ID="alphaIndex" runat="server" /></td>
                    <td style="text-align:right" runat="server" id="td_forSuperAdmin">
                        <table cellpadding="0" cellspacing="0" align="right">
                            <tr>
                                <td style="padding-right:10px" runat="server" id="td_brands"><asp:ImageButton ID="btn_Brands" runat="server" /></td>
                                <td runat="server" id="td_agents"><asp:DropDownList ID="dd_Agents" runat="server" /></td>
                            </tr>
                        </table>
                    </td>
                </tr>
            </table>
        </td>
    </tr>
    <tr>
        <td><telerik:RadGrid ID="rGrid" runat="server" /></td>
    </tr>
</table>

<table runat="server" id="tbl_DuplicateScheme" cellpadding="0" cellspacing="0" style="display:none">
    <tr>
        <td runat="server" id="td_DuplicateSchemeDesc"></td>
    </tr>
    <tr>
        <td><asp:RadioButtonList ID="rad_DuplicateScheme" runat="server" /></td>
    </tr>
    <tr>
        <td style="text-align:right"><asp:ImageButton ID="btn_DuplicateScheme" runat="server" /></td>
    </tr>
</table>

</asp:Content>
