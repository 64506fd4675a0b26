<%@ Page Title="" Language="VB" MasterPageFile="~/editor/builder/mp_editor.master" AutoEventWireup="false" CodeFile="licenseKeys.aspx.vb" Inherits="editor_licensing_licenseKeys" ValidateRequestMode="Disabled" %>

<%@ Register Assembly="Telerik.Web.UI" Namespace="Telerik.Web.UI" TagPrefix="telerik" %>

<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" Runat="Server">
    
<asp:HiddenField ID="hid_gridExpands" runat="server" />
<asp:HiddenField ID="hid_guid" runat="server" />

<div id="div_datePicker" runat="server" style="display:none">
    <telerik:RadCalendar runat="server" ID="rCal_ValidUntil" />
</div>

<div class="clearfix">
    <div id="div_filter" runat="server" class="div_filter clearfix">
        <div class="div_filter_block">
            <asp:Label ID="lbl_FilterSchemes" runat="server" />
            <asp:DropDownList runat="server" ID="dd_FilterSchemes" />
        </div>
        <div class="div_filter_block">
            <asp:Label id="lbl_FilterCustomerNumber" runat="server" />
            <asp:TextBox runat="server" ID="tBox_FilterCustomerNumber" />
            <span class="span_filter_result filter_result_CuNr" />
        </div>
        <div class="div_filter_block">
            <asp:Label id="lbl_FilterInvoiceNumber" runat="server" />
            <asp:TextBox runat="server" ID="tBox_FilterInvoiceNumber" />
            <span class="span_filter_result filter_result_InvNr" />
        </div>
        <div class="div_filter_block">
            <asp:Label id="lbl_FilterLicenseKey" runat="server" />
            <asp:TextBox runat="server" ID="tBox_FilterLicenseKey" />
            <span class="span_filter_result filter_result_LicenseKey" />
        </div>
        <div class="div_filter_block">
            <asp:Label id="lbl_FilterPhoneID" runat="server" />
            <asp:TextBox runat="server" ID="tBox_FilterPhoneID" />
            <span class="span_filter_result filter_result_PhoneId" />
        </div>
        <div class="div_filter_block">
            <asp:Label id="lbl_FilterTrialKeys" runat="server" />
            <asp:DropDownList runat="server" ID="dd_FilterTrialKeys" />
        </div>
        <div class="div_filter_block">
            <asp:Label id="lbl_FilterDeleted" runat="server" />
            <asp:DropDownList runat="server" ID="dd_FilterDeleted" />
        </div>
        <div class="div_filter_block">
            <asp:ImageButton id="btn_FilterSet" runat="server" />
            <asp:ImageButton id="btn_FilterClear" runat="server" />
        </div>
    </div>
    <div id="div_stats" runat="server" class="div_icon div_stats" />
    <div id="div_logs_poll" runat="server" class="div_icon div_logs_poll" />
</div>


<telerik:RadGrid runat="server" ID="rGrid" />

</asp:Content>
