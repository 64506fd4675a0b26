<%@ Page Title="" Language="VB" MasterPageFile="~/editor/builder/mp_editor.master" AutoEventWireup="false" CodeFile="settings.aspx.vb" Inherits="editor_system_settings" ValidateRequest="false" %>

<asp:Content ID="cnt_01" ContentPlaceHolderID="cph_01" Runat="Server">

    <style type="text/css">
        .bg_database { background:url(../../skins/default/dev/bg_db.png) 50% 50px no-repeat; }
        .div_setting_group { display:inline-block; min-width:300px; margin:20px; padding:20px 20px 0 20px; border:solid 1px dodgerblue; -webkit-border-radius:7px; -moz-border-radius:7px; border-radius:7px;  }
        .div_db_connection_action       { margin:0 -20px; }
        .div_db_connection_button       { padding:10px; text-align:center; cursor:pointer; }
        .div_db_connection_check        { background:lightgreen; }
        .div_db_connection_check:hover  { background:mediumseagreen; color:white; }
        .div_db_connection_save         { background:dodgerblue; }
        .div_db_connection_save:hover   { background:steelblue; color:white; }
        .div_db_connection_button_disabled, .div_db_connection_button_disabled:hover { color:gray; background:darkgray; cursor:not-allowed; }
    </style>

    <asp:HiddenField id="hid_db_connectoion_types" runat="server" />

    <div id="div_db_connection" runat="server" class="div_setting_group bg_database">

        <div id="div_db_connectoion_types" runat="server">
            <asp:Label ID="lbl_db_connectoion_types" ApplyStyleSheetSkin="true" runat="server" /><asp:DropDownList ID="dd_db_connectoion_types" ApplyStyleSheetSkin="true" runat="server" />
        </div>

        <div id="div_db_connection_mysql" runat="server">
            <p><asp:Label id="lbl_db_connection_mysql_host"     ApplyStyleSheetSkin="true" runat="server" /><br /><asp:TextBox ID="tbox_db_connection_mysql_host"     ApplyStyleSheetSkin="true" runat="server" /></p>
            <p><asp:Label id="lbl_db_connection_mysql_port"     ApplyStyleSheetSkin="true" runat="server" /><br /><asp:TextBox ID="tbox_db_connection_mysql_port"     ApplyStyleSheetSkin="true" runat="server" /></p>
            <p><asp:Label id="lbl_db_connection_mysql_database" ApplyStyleSheetSkin="true" runat="server" /><br /><asp:TextBox ID="tbox_db_connection_mysql_database" ApplyStyleSheetSkin="true" runat="server" /></p>
            <p><asp:Label id="lbl_db_connection_mysql_user"     ApplyStyleSheetSkin="true" runat="server" /><br /><asp:TextBox ID="tbox_db_connection_mysql_user"     ApplyStyleSheetSkin="true" runat="server" /></p>
            <p><asp:Label id="lbl_db_connection_mysql_password" ApplyStyleSheetSkin="true" runat="server" /><br /><asp:TextBox ID="tbox_db_connection_mysql_password" ApplyStyleSheetSkin="true" runat="server" /></p>
            <p><asp:Label id="lbl_db_connection_mysql_timeout"  ApplyStyleSheetSkin="true" runat="server" /><br /><asp:TextBox ID="tbox_db_connection_mysql_timeout"  ApplyStyleSheetSkin="true" runat="server" /></p>

        </div>
        
        <div id="div_db_connection_mssql" runat="server">MS-SQL</div>
        <div id="div_db_connection_sqlite" runat="server">SQLite</div>
        <div id="div_db_connection_oledb" runat="server">OleDB</div>

        <div id="div_db_connection_action" runat="server" class="div_db_connection_action">
            <div id="div_db_connection_check" runat="server" class="div_db_connection_button div_db_connection_check"></div>
            <div id="div_db_connection_save" runat="server" class="div_db_connection_button div_db_connection_save"></div>
        </div>

    </div>

</asp:Content>
