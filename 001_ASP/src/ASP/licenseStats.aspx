<%@ Page Title="" Language="VB" MasterPageFile="~/editor/builder/mp_popup.master" AutoEventWireup="false" CodeFile="licenseStats.aspx.vb" Inherits="editor_licensing_licenseStats" ValidateRequestMode="Disabled" %>

<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" runat="Server">
    <asp:HiddenField ID="hid_dateStart" runat="server" />
    <asp:HiddenField ID="hid_dateEnd" runat="server" />
    <div id="div_rangeSlider" runat="server" class="div_rangeSlider" />
    <div id="div_schemes" runat="server" class="div_schemes clearfix">
        <telerik:RadComboBox ID="cmb_schemes" runat="server" />
    </div>
    <div id="div_stats" runat="server" style="width:90%; height:800px; margin:0 auto;" />
</asp:Content>
