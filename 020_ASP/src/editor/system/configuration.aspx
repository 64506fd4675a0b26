<%@ Page Language="VB" MasterPageFile="~/editor/builder/mp_editor.master" AutoEventWireup="false" CodeFile="configuration.aspx.vb" Inherits="editor_system_configuration" validateRequest="False" ValidateRequestMode="Disabled" %>

<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" Runat="Server">

<asp:HiddenField ID="hid_configGUID" runat="server" />

<table id="tbl_config" runat="server" cellpadding="1" cellspacing="0">
    <tr>
        <td><asp:Label ID="lbl_AprTemplatePath" runat="server" /></td>
        <td></td>
        <td><asp:TextBox ID="tBox_AprTemplatePath" runat="server" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_DownloadContentType" runat="server" /></td>
        <td></td>
        <td><asp:TextBox ID="tBox_DownloadContentType" runat="server" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_DownloadFileName" runat="server" /></td>
        <td></td>
        <td><asp:TextBox ID="tBox_DownloadFileName" runat="server" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_UseCryptedParams" runat="server" /></td>
        <td></td>
        <td><asp:CheckBox ID="cBox_UseCryptedParams" runat="server" /></td>
    </tr>
    <tr id="tr_autobackup" runat="server">
        <td><asp:Label ID="lbl_autobackup" runat="server" /></td>
        <td></td>
        <td>
		    <table cellpadding="0" cellspacing="0">
		        <tr>
		            <td><asp:CheckBox ID="cBox_autobackup" runat="server" /></td>
                    <td><asp:TextBox ID="tBox_autobackup" runat="server" /></td>
                    <td style="padding-left:4px">minutes</td>
		        </tr>
		    </table>
        </td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_LogoBig" runat="server" /></td>
        <td><asp:ImageButton ID="img_RemoveLogoBig" runat="server" /></td>
        <td><asp:FileUpload ID="upl_LogoBig" runat="server" /></td>
    </tr>
    <tr>
        <td></td>
        <td></td>
        <td><asp:ImageButton ID="btn_save" runat="server" /></td>
    </tr>
</table>

</asp:Content>
