<%@ Page Title="Untitled Page" Language="VB" MasterPageFile="~/editor/builder/mp_popup.master" AutoEventWireup="false" CodeBehind="logsScheme.aspx.vb" Inherits="editor_logs_logsScheme" ValidateRequestMode="Disabled" %>
<%@ Register Src="~/editor/logs/logsUC.ascx" TagName="logsUC" TagPrefix="uc1" %>

<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" Runat="Server">
    <asp:HiddenField ID="hid_SchemeGUID" runat="server" />
    <uc1:logsUC ID="Logs1" runat="server" />
</asp:Content>
