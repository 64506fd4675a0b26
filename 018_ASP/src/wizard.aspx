<%@ Register src="../system/dbConnection.ascx" TagPrefix="ObnorelPublic" TagName="dbConnection" %>
<%@ Page Language="vb" ValidateRequest="false" AutoEventWireup="false" MasterPageFile="~/editor/builder/mp_wizard.master" CodeFile="wizard.aspx.vb" Inherits="editor_wizard_wizard" %>

<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" Runat="Server">

        <asp:HiddenField ID="hid_dbType" runat="server" />
                
        <table id="tbl_holder" runat="server" style="width:100%; margin-top:120px;" cellspacing="0" cellpadding="5">
            <tr>
                <td><div id="div_wizardHolder" class="wizardBox" runat="server"></div></td>
            </tr>
        </table> 
    
        <table id="tbl_save" runat="server" align="center" style="margin:10px 0px;" cellspacing="0" cellpadding="0">
            <tr>
                <td style="text-align:center"><asp:Button ID="btn_save" runat="server" /></td>
            </tr>
        </table>

</asp:Content>
