<%@ Page Title="" Language="VB" MasterPageFile="~/editor/builder/mp_editor.master" AutoEventWireup="false" CodeFile="software.aspx.vb" Inherits="editor_system_software" ValidateRequest="false"%>

<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" Runat="Server">

<asp:HiddenField runat="server" ID="hid_brand0_SoftwareTemplatePath" />
<asp:HiddenField runat="server" ID="hid_brand1_SoftwareTemplatePath" />

<table cellpadding="0" cellspacing="0">
    
    <tr>
        <td style="vertical-align:top">
            <div class="div_panel">
                <telerik:radgrid runat="server" ID="rGrid_brand0" />
            </div>
        </td>
        <td id="td_01_brand1" runat="server" style="vertical-align:top">
            <div class="div_panel">
                <telerik:radgrid runat="server" ID="rGrid_brand1" />
              </div>
        </td>
    </tr>
    <tr>
        <td style="vertical-align:top">
            <div class="div_panel" id="div_updateSoftware" runat="server">
                <table cellpadding="0" cellspacing="0">
                    <tr>
                        <td><asp:Label runat="server" ID="lbl_brand0_DownloadInfo" /></td>
                    </tr>
                    <tr>
                        <td style="text-align:center"><asp:ImageButton runat="server" ID="btn_brand0_UpdateSoftware" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label runat="server" ID="lbl_brand0_alertUpdate" /></td>
                    </tr>
                </table>
            </div>
        </td>
        <td id="td_02_brand1" runat="server" style="vertical-align:top">
            <div class="div_panel" id="div1" runat="server">
                <table cellpadding="0" cellspacing="0">
                    <tr>
                        <td><asp:Label runat="server" ID="lbl_brand1_DownloadInfo" /></td>
                    </tr>
                    <tr>
                        <td style="text-align:center"><asp:ImageButton runat="server" ID="btn_brand1_UpdateSoftware" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label runat="server" ID="lbl_brand1_alertUpdate" /></td>
                    </tr>
                </table>
            </div>
        </td>
    </tr>
    <tr>
        <td><div class="div_panel" id="div_message_brand0" runat="server" style="display:none;" /></td>
        <td><div class="div_panel" id="div_message_brand1" runat="server" style="display:none;" /></td>
    </tr>
</table>

</asp:Content>
