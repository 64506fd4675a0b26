<%@ Page Language="vb" AutoEventWireup="false" CodeFile="contacts.aspx.vb" Inherits="editor_phone_params_contacts" MasterPageFile="~/editor/builder/mp_popup.master" ValidateRequest="false" %>
<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" runat="Server">

<asp:HiddenField ID="hid_SchemeGUID" runat="server" />
<asp:HiddenField ID="hid_AlphaIndex" runat="server" />
<asp:HiddenField ID="hid_AccountGUID" runat="server" />

<table cellspacing="0" cellpadding="0" class="holderContent">
    <tr>
        <td>
            <table cellpadding="0" cellspacing="0" style="width:100%">
                <tr>
                    <td style="vertical-align:bottom">
                        <telerik:RadTabStrip ID="rTabStrip" runat="server">
                            <Tabs>
                                <telerik:RadTab Text="Groups" PageViewID="rPageViewID_Groups" runat="server" />
                                <telerik:RadTab Text="Contacts" PageViewID="rPageViewID_Contacts" runat="server" />
                            </Tabs>
                        </telerik:RadTabStrip>
                    </td>
                    <td style="text-align:right">
                        <table cellpadding="0" cellspacing="0" align="right">
                            <tr>
                                <td style="padding-right:32px">
                                    <table id="tbl_export" cellpadding="0" cellspacing="0" runat="server">
                                        <tr>
                                            <td style="padding-right:4px"><asp:Label ID="lbl_exportFormat" runat="server" /></td>
                                            <td style="padding-right:4px"><asp:DropDownList ID="dd_exportFormat" runat="server" /></td>
                                            <td><asp:ImageButton ID="btn_export" runat="server" /></td>
                                        </tr>
                                    </table>
                                    <table id="tbl_import" cellpadding="0" cellspacing="0" runat="server">
                                        <tr>
                                            <td style="padding-right:4px"><asp:Label ID="lbl_file" runat="server" /></td>
                                            <td style="padding-right:4px"><asp:FileUpload ID="file_import" runat="server" /></td>
                                            <td style="padding-right:4px"><asp:CheckBox ID="cBox_overwrite" runat="server" /></td>
                                            <td style="padding-right:4px"><asp:Label ID="lbl_importFormat" runat="server" /></td>
                                            <td style="padding-right:4px"><asp:DropDownList ID="dd_importFormat" runat="server" /></td>
                                            <td><asp:ImageButton ID="btn_import" runat="server" /></td>
                                        </tr>
                                    </table>
                                </td>
                                <td style="padding-right:4px"><asp:Image ID="img_export" runat="server" /></td>
                                <td style="padding-right:4px"><asp:Image ID="img_import" runat="server" /></td>
                            </tr>
                        </table>
                    </td>
                </tr>
            </table>

        </td>
    </tr>
    <tr>
        <td>
            <telerik:RadMultiPage ID="rMultiPage" runat="server">
                <telerik:RadPageView ID="rPageViewID_Groups" runat="server">
                    <telerik:RadGrid ID="gGrid" runat="server" />
                </telerik:RadPageView>
                <telerik:RadPageView ID="rPageViewID_Contacts" runat="server">
                    <table cellpadding="5" cellspacing="0" class="filterBox">
                        <tr>
                            <td><asp:Label ID="lbl_filter" runat="server" /></td>
                            <td><asp:DropDownList ID="dd_filter" runat="server" /></td>
                            <td><asp:TextBox ID="tBox_filter" runat="server" /></td>
                            <td><asp:Label ID="lbl_filterGroup" runat="server" /></td>
                            <td><asp:DropDownList ID="dd_filterGroup" runat="server" /></td>
                            <td><asp:ImageButton ID="btn_setFilter" runat="server" /></td>
                            <td><asp:ImageButton ID="btn_clearFilter" runat="server" /></td>
                        </tr>
                    </table>
                    <telerik:RadGrid ID="cGrid" runat="server" />
                </telerik:RadPageView>
            </telerik:RadMultiPage>
        </td>
    </tr>
</table>

</asp:Content>
