<%@ Page Title="Untitled Page" Language="VB" MasterPageFile="~/editor/builder/mp_editor.master" AutoEventWireup="false" CodeBehind="logs.aspx.vb" Inherits="editor_logs_logs" ValidateRequestMode="Disabled" %>
<%@ Register Src="~/editor/logs/logsUC.ascx" TagName="logsUC" TagPrefix="uc1" %>

<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" Runat="Server">
    <uc1:logsUC ID="Logs1" runat="server" />
</asp:Content>
