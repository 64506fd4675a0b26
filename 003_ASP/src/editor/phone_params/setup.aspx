<%@ Page Title="" Language="VB" MasterPageFile="~/editor/builder/mp_popup.master" AutoEventWireup="false" CodeFile="setup.aspx.vb" Inherits="editor_phone_params_setup" ValidateRequestMode="Disabled" %>

<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" Runat="Server">
    <style>
        hr { height:1px; border:none; border-top:dotted 1px dimgray; background:white; }
        .div_directSetup { display:table; }
        .div_directSetup > div { display:table-cell; vertical-align:middle; padding:4px; }
        .div_permalinks a > div { display:table; }
        .div_permalinks a > div > div { display:table-cell; vertical-align:middle; padding:4px; }
        .div_permalinks a > div > div:nth-child(2) { font-size:200%; text-transform:uppercase; }
        .div_createSetups { display:table; margin:4px; }
        .div_createSetups table { margin:10px auto; border:solid 1px steelblue; border-radius:5px;  border-collapse:unset; }
        .div_createSetups table:hover { background:gainsboro; }
        .div_createSetups table td { text-align:center; padding:10px 15px; }
        .div_permalinks { margin:4px; }
    </style>
    
    <div class="div_directSetup">
        <div><asp:Label ID="lbl_directSetup" runat="server" /></div>
        <div><asp:DropDownList ID="dd_directSetupTemplates" runat="server" /></div>
        <div><asp:ImageButton ID="btn_directSetupEXE" runat="server" /></div>
        <div><asp:ImageButton ID="btn_directSetupMSI" runat="server" /></div>
    </div>
        
    <hr />

    <div class="div_createSetups">
        <asp:Label ID="val_versionInfo" runat="server" />
        <div>
            <table>
                <tr>
                    <td>
                        <asp:Label ID="lbl_builtIt" runat="server" />
                        <br /><br />
                        <asp:ImageButton ID="btn_buildIt" runat="server" />
                    </td>
                </tr>
            </table>
        </div>
    </div>

    <hr />

    <div class="div_permalinks">
        <div id="div_permalinksText" runat="server" />
        <div id="div_permalink_exe" runat="server" />
        <div id="div_permalink_msi" runat="server" />
    </div>

</asp:Content>
