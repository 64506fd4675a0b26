<%@ Page Title="" Language="VB" MasterPageFile="~/editor/builder/mp_popup.master" AutoEventWireup="false" CodeFile="logsPoll.aspx.vb" Inherits="editor_licensing_logsPoll" ValidateRequest="false" %>

<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" runat="Server">
    <telerik:RadGrid ID="rGrid" runat="server" />
</asp:Content>
