<%@ Control Language="VB" AutoEventWireup="false" Inherits="editor_stats_statsPolling" %>

<link href="../../skins/kendo/kendo.dataviz.min.css" rel="stylesheet" />
<link href="../../skins/kendo/kendo.dataviz.default.min.css" rel="stylesheet" />

<asp:HiddenField ID="hid_schemeGUID" runat="server" />
<asp:HiddenField ID="hid_period" runat="server" />
<div id="div_stats" runat="server" style="width:90%; height:400px; margin:0 auto;" />
<div>
    <div>
        <asp:Label runat="server" ID="lbl_maxLicenses" /><asp:Label runat="server" ID="val_maxLicenses" />
        <br />
        <asp:Label runat="server" ID="lbl_period" />
        <asp:RadioButtonList runat="server" ID="rad_period" />
    </div>
    <div>
        <div id="div_grid" runat="server" />
    </div>
    <div>
        <asp:ImageButton runat="server" ID="btn_export" />
    </div>
</div>
