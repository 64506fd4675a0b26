<%@ Page Title="" Language="vb" AutoEventWireup="false" ValidateRequest="false" MasterPageFile="~/editor/builder/mp_editor.master" CodeFile="kendoSchemes.aspx.vb" Inherits="temp_dev_schemes_kendoSchemes" %>

<asp:Content ID="Content1" ContentPlaceHolderID="cph_01" runat="server">

    <script src="../../js/kendo.all.min.js"></script>
    <link href="../../skins/kendo/kendo.common.min.css" rel="stylesheet" />
    <link href="../../skins/kendo/kendo.silver.min.css" rel="stylesheet" />

    <style>
        .k-grid-header th.k-header, .k-grid td, .k-filter-row th { border-style:none !important; }
        .k-grid-toolbar:after { content:none !important; }
        .k-filter-row { background:silver !important; }
        .k-filter-row .k-input { background:white !important; }
        .k-grid .k-button { min-width:0 !important; line-height:0px !important; padding: 2px 4px !important; }
        .k-edit, k-save, k-cancel, k-delete { margin:0 !important; }
        .k-link:link, .k-link:active, .k-link:visited { color:red !important; text-decoration:underline !important; }
        .k-link:hover { color:red !important; text-decoration:none !important; }
        .k-grid-cell-center { text-align:center; }
        .k-grid-cell-right { text-align:right; }
    </style>

    <script>
        var dataSource = new kendo.data.DataSource({
            transport: {
                read: { cache:false, dataType:'json', url:'../../handlers/schemes/getSchemes.ashx' }
            },
            parameterMap: function (data, operation) {
                if (operation !== 'read' && data) return JSON.stringify(data.models);
            },
            schema: {
                model: {
                    id: 'GUID',
                    fields: {
                        GUID: { type: 'string' },
                        active: { type: 'boolean' },
                        brandId: { type: 'integer' },
                        Description: { type: 'string' },
                        disablePoll: { type: 'boolean' },
                        pollTimer: { type: 'integer' },
                        priorPoll: { type: 'boolean' },
                        pollIndex: { type: 'integer' },
                        maxLicences: { type: 'integer' },
                        validUntil: { type: 'date' },
                        fetchUrlSequence: { type: 'integer' },
                    }
                }
            },
            pageSize: 20
        });

        var arrBrands = new Array();
        arrBrands.push({ value: 20, name: 'NinjaE'  });
        arrBrands.push({ value: 100, name: 'Juggler' });

        var arrPollIndexes = new Array();
        arrPollIndexes.push({ value: -1, name: 'NotSet' });
        arrPollIndexes.push({ value: 1, name: 'Online' });
        arrPollIndexes.push({ value: 2, name: 'Offline' });

        var arrFetchURLs = new Array();
        arrFetchURLs.push({ value: 0, name: 'PrimaryServer' });
        arrFetchURLs.push({ value: 1, name: 'FullbackServer' });
        
        function GetNameFromArray(arr, value) {
            for (var i = 0; i < arr.length; i++) if (arr[i].value == value) return arr[i].name;
        }

        function GetCheckbox(value) {
            return '<input type="checkbox" {0} disabled="disabled" />'.format(value?'checked="checked"':'');
        }

        function FormatDate(date) {
            return new Date(date).getFullYear() == 1899 ? '~' : kendo.toString(new Date(date), 'dd-MM-yyyy');
        }

        function GetIcon(type, guid, desc) {
            var icon = '';
            switch (type) {
                case 0: icon = 'edit'; break;
                case 1: icon = 'params'; break;
                case 2: icon = 'paramsEditor'; break;
                case 3: icon = 'accounts'; break;
                case 4: icon = 'logs'; break;
                case 5: icon = 'contacts'; break;
                case 6: icon = 'stats'; break;
                case 7: icon = 'folder'; break;
                case 8: icon = 'setup'; break;
            }
            return '<img src="../../skins/default/images/ico16_{0}.png" class="scheme-edit" data-type="{1}" data-guid="{2}" data-desc="{3}">'.format(icon, type, kendo.htmlEncode(guid), kendo.htmlEncode(desc));
        }

        function GetPostBackIcon(type, guid, desc) {
            var icon = '';
            switch (type) {
                case 0: icon = 'export'; break;
                case 1: icon = 'reload'; break;
            }
            return '<img src="../../skins/default/images/ico16_{0}.png" class="scheme-postback" data-type="{1}" data-guid="{2}" data-desc="{3}">'.format(icon, type, kendo.htmlEncode(guid), kendo.htmlEncode(desc));
        }

        $(function () {

            $('#ctl00_cph_01_div_schemes').on('click', '.scheme-edit', function (e) {
                showDetails($(this).attr('data-type'), $(this).attr('data-guid'), $(this).attr('data-desc'));
            });

            $('#ctl00_cph_01_div_schemes').on('click', '.scheme-postback', function (e) {
                $('#ctl00_cph_01_hid_postbackType').val( $(this).attr('data-type') );
                $('#ctl00_cph_01_hid_schemeGUID').val( $(this).attr('data-guid') );
                $('#ctl00_cph_01_hid_description').val( $(this).attr('data-desc') );
                $('#ctl00_cph_01_btn_postbackAction').click();
            });

            $('#ctl00_cph_01_div_schemes').kendoGrid({
                dataSource: dataSource,
                columns: [
                    { field: '', title: ' ', width: 23, template: '#= GetIcon(0, GUID, Description) #' },
                    { field: '', title: ' ', width: 23, template: '#= GetIcon(1, GUID, Description) #' },
                    { field: '', title: ' ', width: 23, template: '#= GetIcon(2, GUID, Description) #' },
                    { field: '', title: ' ', width: 23, template: '#= GetIcon(3, GUID, Description) #' },
                    { field: '', title: ' ', width: 23, template: '#= GetIcon(5, GUID, Description) #' },
                    { field: '', title: ' ', width: 23, template: '#= GetIcon(4, GUID, Description) #' },
                    { field: '', title: ' ', width: 23, template: '#= GetIcon(7, GUID, Description) #' },
                    { field: '', title: ' ', width: 23, template: '#= GetIcon(8, GUID, Description) #' },
                    { field: '', title: ' ', width: 23, template: '#= GetIcon(6, GUID, Description) #' },
                    { field: 'active', title: 'Aktive', width: 50, template: '#= GetCheckbox(active) #', attributes: { class: 'k-grid-cell-center' } },
                    { field: 'brandId', title: 'Brand', width: 50, template: '#= GetNameFromArray(arrBrands, brandId) #' },
                    { field: 'Description', title: 'Bezeichnung' },
                    { field: 'disablePoll', title: 'Poll', width: 35, template: '#= GetCheckbox(!disablePoll) #', attributes: { class: 'k-grid-cell-center' } },
                    { field: 'pollTimer', title: 'Intervall', width: 55, template: '#= pollTimer #"', attributes: { class: 'k-grid-cell-right' } },
                    { field: 'priorPoll', title: 'Bevorzugt', width: 65, template: '#= GetCheckbox(priorPoll) #', attributes: { class: 'k-grid-cell-center' } },
                    { field: 'pollIndex', title: 'Status', width: 65, template: '#= GetNameFromArray(arrPollIndexes, pollIndex) #' },
                    { field: '', title: ' ', width: 23, template: '#= GetPostBackIcon(1, GUID, "") #' },
                    { field: 'maxLicences', title: 'Max.Liz.', width: 55, attributes: { class: 'k-grid-cell-right' } },
                    { field: 'validUntil', title: 'Gültig bis', width: 75, template: '#= FormatDate(validUntil) #' },
                    { field: 'fetchUrlSequence', title: 'Fetch URLs', template: '#= GetNameFromArray(arrFetchURLs, fetchUrlSequence) #' },
                    { field: '', title: ' ', width: 23, template: '#= GetPostBackIcon(0, GUID, Description) #' }
                ],
                pageable: {
                    pageSizes: [20, 50, 100],
                    previousNext: false,
                    refresh: true,

                }
            });

            var grid = $('#ctl00_cph_01_div_schemes');
            grid.find('.k-grid-pager').insertBefore(grid.children('.k-grid-content'));

        });
    </script>

    <div id="div_schemes" runat="server"></div>
    <asp:HiddenField ID="hid_postbackType" runat="server" />
    <asp:HiddenField ID="hid_schemeGUID" runat="server" />
    <asp:HiddenField ID="hid_description" runat="server" />
    <asp:Button ID="btn_postbackAction" runat="server" style="display:none" />

</asp:Content>
