<%@ page title="" language="VB" masterpagefile="~/editor/builder/mp_popup.master" autoeventwireup="false" inherits="editor_phone_params_paramsEditor" validaterequest="false" EnableTheming="true" %>
<%@ Register Src="~/editor/phone_params/paramsEditorGroup.ascx" TagPrefix="uc1" TagName="paramsEditorGroup" %>

<asp:content id="Content1" contentplaceholderid="cph_01" runat="Server">

<asp:HiddenField ID="hid_SchemeGUID" runat="server" />
<asp:HiddenField ID="hid_MaxProxies" runat="server" />
<asp:HiddenField ID="hid_MaxProxiesTemplate" runat="server" />
<asp:HiddenField ID="hid_ParamsGUID" runat="server" />

<table cellpadding="0" cellspacing="0" class="holderContent">
    <tr>
        <td style="vertical-align:bottom"><telerik:RadTabStrip ID="rStrip" runat="server" /></td>
        <td style="text-align:right;"><asp:ImageButton ID="btn_Save" runat="server" /><asp:Image ID="img_loading" runat="server" /></td>
    </tr>
</table>
<telerik:RadMultiPage ID="rMultiPage" runat="server" />
				    
</asp:content>
