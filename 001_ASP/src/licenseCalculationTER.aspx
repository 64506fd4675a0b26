<%@ Page Title="" Language="VB" MasterPageFile="~/editor/builder/mp_editor.master" AutoEventWireup="false" CodeFile="licenseCalculationTER.aspx.vb" Inherits="editor_licensing_licenseCalculationTER" ValidateRequest="false" %>

<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" Runat="Server">

    <table class="tbl_header">
        <tr>
            <td>Profil:</td>
            <td>Artikel:</td>
            <td>Lizenzenpreis:</td>
            <td>&nbsp;</td>
        </tr>
        <tr>
            <td><telerik:RadComboBox ID="cmb_customers" runat="server"></telerik:RadComboBox></td>
            <td><telerik:RadComboBox ID="cmb_schemes" runat="server"></telerik:RadComboBox></td>
            <td><asp:Button ID="btn_get" runat="server" Text="Abrechnung" /></td>
        </tr>
    </table>
    
    <div id="div_results" runat="server" style="width:120px; height:120px;">
        <asp:Table ID="tbl_pdfResults" EnableViewState="true" runat="server" />
    </div>

    <div id="div_licenseCalculation_console" class="div_licenseCalculation_console" runat="server"></div>

</asp:Content>
