' Shows a stacked column chart of outgoing license counts per day, split by licensing scheme. On
' the server the page checks the session, fills the scheme combo and builds three client script
' blocks that use the controls' ClientIDs. In the browser, picking a scheme adds a removable tag
' to div_schemes, and moving the date slider writes into the two hidden date fields. Both actions
' call rebindDataSource, which re-reads the shared Kendo data source from licenseStats.ashx using
' the current tags and dates. The chart then draws one stacked series per returned SchemeGUID.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Telerik.Web.UI
Imports HelpersObnorelPublic
Imports System.Text


Partial Class editor_licensing_licenseStats : Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Session state object read from Session("SessionVariables"); InitPage sends the user to the
    ''' error page if it is missing or has an empty agent GUID.
    ''' </summary>
    Protected vars As SessionVars
    ''' <summary>
    ''' Both cmb_schemes_Init and Page_Init call InitPage, and a child control's Init fires before
    ''' the page's, so this flag makes the session check run once per request.
    ''' </summary>
    Private pageInitialized As Boolean = False

    Private Sub InitPage()
        If Not pageInitialized Then
            pageInitialized = True
            ' A failed cast is swallowed and leaves vars Nothing, so the check below still
            ' redirects.
            Try
                vars = CType(Session("SessionVariables"), SessionVars)
            Catch
            End Try
            If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")
        End If
    End Sub

    Protected Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        InitPage()

        Scripts.RegisterFileHeader(Page, "~/js/kendo.all.min.js", False)
        Styles.RegisterStyleFile(Page, Consts.URLs.CSS.kendoCommon, False)
        Styles.RegisterStyleFile(Page, Consts.URLs.CSS.kendoSilver, False)
        Scripts.RegisterFileHeader(Page, "~/js/jQAllRangeSliders-min.js", False)
        Styles.RegisterStyleFile(Page, Consts.URLs.CSS.jQRangeSliders, False)
        ' LoadJS_Slider also sets the hidden date fields, so the first chart read already uses the
        ' slider's default range.
        LoadJS()
        LoadJS_Slider()
        LoadJS_Chart()
    End Sub

    Protected Sub cmb_schemes_Init(sender As Object, e As System.EventArgs) Handles cmb_schemes.Init
        InitPage()
        With cmb_schemes
            .Label = "Schemes:"
            ' Each row supplies a SchemeGUID value and a Description text; the client tags and
            ' getSchemeDesc both rely on these two fields.
            .DataSource = Queries2.Licensing.Stats.GetSchemes()
            .DataValueField = "SchemeGUID"
            .DataTextField = "Description"
            .DataBind()

            ' This name must match the JavaScript function built in LoadJS.
            .OnClientSelectedIndexChanging = "cmb_schemes_OnClientSelectedIndexChanging"

            ' The blank item is inserted after DataBind so the bind does not remove it; the client
            ' handler returns early on its empty value.
            .Items.Insert(0, New Telerik.Web.UI.RadComboBoxItem("", ""))
        End With
    End Sub

    Private Sub LoadJS()
        Dim js As New StringBuilder, nl As String = Environment.NewLine
        ' Adds the chosen scheme as a tag instead of keeping a combo selection, so several schemes
        ' can be charted at once.
        js.Append(nl & "function cmb_schemes_OnClientSelectedIndexChanging(sender, eventArgs) {")
        js.Append(nl & "        var schemeGUID = eventArgs.get_item().get_value();")
        js.Append(nl & "        if ( schemeGUID=='' ) return;")
        js.Append(nl & "        var schemeExists = false;")
        ' Skips a scheme whose GUID is already present as a data-scheme-guid tag, so no duplicate
        ' tags are created.
        js.AppendFormat(nl & "  $('#{0} .div_scheme').each(function(){{", div_schemes.ClientID)
        js.Append(nl & "            if ( $(this).attr('data-scheme-guid')==schemeGUID ) {schemeExists=true; return};")
        js.Append(nl & "        });")
        js.Append(nl & "        if ( schemeExists ) return;")
        js.Append(nl & "        var schemeDesc = eventArgs.get_item().get_text();")
        js.Append(nl & "        var divRemove = $('<div/>')")
        js.Append(nl & "                            .addClass('div_remove')")
        ' The remove button deletes its parent tag and re-reads the data, so that scheme drops out
        ' of the next request.
        js.Append(nl & "                            .click(function(){ $(this).parent().remove(); rebindDataSource(); })")
        js.Append(nl & "        var divScheme = $('<div/>')")
        js.Append(nl & "                            .addClass('div_scheme')")
        js.Append(nl & "                            .html(schemeDesc)")
        js.Append(nl & "                            .attr('data-scheme-guid', schemeGUID)")
        js.Append(nl & "                            .append(divRemove)")
        ' Tags go into div_schemes, the same container the data source scans to build its schemes
        ' parameter.
        js.AppendFormat(nl & "                      .appendTo($('#{0}'));", div_schemes.ClientID)
        js.Append(nl & "        rebindDataSource();")
        js.Append(nl & "}")

        Scripts.RegisterBlockHeader(js.ToString, "js_editor_licensing_licenseStats")
    End Sub

    Private Sub LoadJS_Slider()
        Dim js As New StringBuilder, nl As String = Environment.NewLine
        ' The slider bounds run from the first day of the same month one year ago to today; the
        ' default selection is the last month.
        Dim oneYearAgo As DateTime = Today.AddYears(-1), currentDay As DateTime = Today
        Dim thDateStart As DateTime = Today.AddMonths(-1), thDateEnd As DateTime = Today
        ' Dates are stored in MySQL form on the server, while the slider later writes its own
        ' yyyy-m-d form into the same fields.
        hid_dateStart.Value = Common.MySqlDate(thDateStart, False)
        hid_dateEnd.Value = Common.MySqlDate(thDateEnd, False)

        js.Append(nl & "$(function(){")
        js.AppendFormat(nl & "  $('#{0}').dateRangeSlider({{", div_rangeSlider.ClientID)
        js.Append(nl & "            bounds:{")
        ' JavaScript Date months are zero-based, so .NET month 3 (March) is written as 2.
        js.AppendFormat(nl & "          min: new Date({0}, {1}, {2}),", oneYearAgo.Year, oneYearAgo.Month - 1, 1)
        js.AppendFormat(nl & "          max: new Date({0}, {1}, {2})", currentDay.Year, currentDay.Month - 1, currentDay.Day)
        js.Append(nl & "            },")
        js.Append(nl & "            defaultValues:{")
        js.AppendFormat(nl & "          min: new Date({0}, {1}, {2}),", thDateStart.Year, thDateStart.Month - 1, thDateStart.Day)
        js.AppendFormat(nl & "          max: new Date({0}, {1}, {2})", thDateEnd.Year, thDateEnd.Month - 1, thDateEnd.Day)
        js.Append(nl & "            },")
        js.Append(nl & "            step:{")
        js.Append(nl & "                days: 1")
        js.Append(nl & "            },")
        ' Slider labels read day.month.year without padding.
        js.Append(nl & "            formatter:function(val){")
        js.Append(nl & "                var days = val.getDate(), month = val.getMonth()+1, year = val.getFullYear();")
        js.Append(nl & "                return days +'.'+ month +'.'+ year;")
        js.Append(nl & "            }")
        js.Append(nl & "        });")
        ' After a range change, both ends go into the hidden fields that the data source reads,
        ' and then the chart is reloaded.
        js.AppendFormat(nl & "  $('#{0}').on('valuesChanged', function(e,data) {{", div_rangeSlider.ClientID)
        js.AppendFormat(nl & "      $('#{0}').val(formatDate(data.values.min));", hid_dateStart.ClientID)
        js.AppendFormat(nl & "      $('#{0}').val(formatDate(data.values.max));", hid_dateEnd.ClientID)
        js.Append(nl & "            rebindDataSource();")
        js.Append(nl & "        });")
        js.Append(nl & "});")
        js.Append(nl & "function formatDate(date) {")
        ' getMonth is zero-based, so 1 is added; the 5th of March comes out as year-3-5 with no
        ' zero padding.
        js.Append(nl & "    return date.getFullYear() +'-'+ parseInt(date.getMonth()+1) +'-'+ date.getDate();")
        js.Append(nl & "}")

        Scripts.RegisterBlockHeader(js.ToString, "js_editor_licensing_licenseStats_slider")
    End Sub

    Private Sub LoadJS_Chart()
        Dim js As New StringBuilder, nl As String = Environment.NewLine
        ' Re-reads the shared data source and repaints the chart. It needs the chart created by
        ' creatChart to exist, so it only works after DOM ready.
        js.Append(nl & "function rebindDataSource() {")
        js.AppendFormat(nl & "  $('#{0}').data('kendoChart').dataSource.read();", div_stats.ClientID)
        js.AppendFormat(nl & "  $('#{0}').data('kendoChart').redraw();", div_stats.ClientID)
        js.AppendFormat(nl & "  $('#{0}').data('kendoChart').refresh();", div_stats.ClientID)
        js.Append(nl & "}")

        ' The colour list is applied to the chart in dataBound.
        js.Append(nl & "availColors = ['crimson', 'steelblue', 'hotpink', 'dodgerblue', 'coral', 'skyblue', 'darkkhaki', 'cadetblue', 'darkorchid', 'darkturquoise', 'forestgreen', '', '', '', '', '', ''];")

        js.Append(nl & "var dataSource = new kendo.data.DataSource({")
        js.Append(nl & "    transport: {")
        js.Append(nl & "        read: {")
        js.Append(nl & "            dataType: 'json',")
        js.Append(nl & "            cache: false,")
        ' The handler URL is resolved on the server against this page's location.
        js.AppendFormat(nl & "      url: '{0}',", ResolveUrl("../../handlers/licensing/licenseStats.ashx"))
        js.Append(nl & "            data: {")
        ' These parameters are functions, so each read sends the current tags and dates. The
        ' scheme GUIDs are joined with ';', and no tags give an empty string.
        js.Append(nl & "                schemes: function() {")
        js.Append(nl & "                    var schemes = [];")
        js.AppendFormat(nl & "              $('#{0} .div_scheme').each(function(){{ schemes.push($(this).attr('data-scheme-guid')) }});", div_schemes.ClientID)
        js.Append(nl & "                    return schemes.join(';')")
        js.Append(nl & "                },")
        js.AppendFormat(nl & "          date_start: function() {{ return $('#{0}').val() }},", hid_dateStart.ClientID)
        js.AppendFormat(nl & "          date_end: function() {{ return $('#{0}').val() }}", hid_dateEnd.ClientID)
        js.Append(nl & "            }")
        js.Append(nl & "        }")
        js.Append(nl & "    },")
        ' Grouping by SchemeGUID gives one series per scheme, which the column defaults stack day
        ' by day.
        js.Append(nl & "    group: {")
        js.Append(nl & "        field: 'SchemeGUID',")
        js.Append(nl & "        name: 'SchemeDescription'")
        js.Append(nl & "    },")
        js.Append(nl & "    schema: {")
        js.Append(nl & "        model: {")
        js.Append(nl & "            fields: {")
        ' LicenseDay is parsed as a date so the category axis can bucket by day.
        js.Append(nl & "                LicenseDay: {")
        js.Append(nl & "                    type: 'date'")
        js.Append(nl & "                }")
        js.Append(nl & "            }")
        js.Append(nl & "        }")
        js.Append(nl & "    }")
        js.Append(nl & "});")

        js.Append(nl & "function dataBound(e) {")
        js.AppendFormat(nl & "  var chart = $('#{0}').data('kendoChart');", div_stats.ClientID)
        ' Shows one axis label per 30 rows of data. For example, 90 rows gives step 3, while 20
        ' rows gives parseInt(0.67) = 0, raised to 1.
        js.Append(nl & "        chart.options.categoryAxis.labels.step = Math.max(1, parseInt(e.sender.dataSource._data.length / 30 ));")
        js.Append(nl & "        var series = e.sender.options.series;")
        js.Append(nl & "        e.sender.options.seriesColors = availColors;")
        js.Append(nl & "}")

        ' Turns a SchemeGUID into the combo item's text, or '???' when the combo or a matching
        ' item is not found.
        js.Append(nl & "function getSchemeDesc(value) {")
        js.AppendFormat(nl & "  var cmb = $find('{0}');", cmb_schemes.ClientID)
        js.Append(nl & "        if (cmb) {")
        js.Append(nl & "            var item = cmb.findItemByValue(value);")
        js.Append(nl & "            if (item) {")
        js.Append(nl & "                return item.get_text();")
        js.Append(nl & "            }")
        js.Append(nl & "        }")
        js.Append(nl & "        return '???'")
        js.Append(nl & "}")

        ' Builds the chart on div_stats and binds it to the shared dataSource, so reads triggered
        ' by tags or the slider redraw it.
        js.Append(nl & "function creatChart() {")
        js.AppendFormat(nl & "  $('#{0}').kendoChart({{", div_stats.ClientID)
        js.Append(nl & "            seriesDefaults: {")
        js.Append(nl & "                type: 'column',")
        js.Append(nl & "                stack: true,")
        js.Append(nl & "                missingValues: 'gap'")
        js.Append(nl & "            },")
        js.Append(nl & "            series: [")
        ' group.value is the SchemeGUID from the grouping, so each legend entry shows the scheme's
        ' description.
        js.Append(nl & "                {field: 'LicenseCounter', groupNameTemplate: '#= getSchemeDesc(group.value) #'}")
        js.Append(nl & "            ],")
        js.Append(nl & "            valueAxis: {")
        js.Append(nl & "                labels: { format:'{0}', skip:1, step:2 }")
        js.Append(nl & "            },")
        js.Append(nl & "            categoryAxis: {")
        js.Append(nl & "                field: 'LicenseDay',")
        js.Append(nl & "                baseUnit: 'days',")
        js.Append(nl & "                labels: { format: 'dd.MM.yyyy', rotation:-60 },")
        js.Append(nl & "                crosshair: { visible:true }")
        js.Append(nl & "            },")
        js.Append(nl & "            tooltip: {")
        js.Append(nl & "                visible: true,")
        js.Append(nl & "                shared: false,")
        js.Append(nl & "                template: '#= series.name #: #= value #'")
        js.Append(nl & "            },")
        js.Append(nl & "            title: { text: 'Outgoing licenses' },")
        js.Append(nl & "            legend: { position: 'bottom' },")
        js.Append(nl & "            dataSource: dataSource,")
        js.Append(nl & "            dataBound: dataBound")
        js.Append(nl & "        });")
        js.Append(nl & "}")
        ' The chart is created on DOM ready; the slider and tag handlers reach it later through
        ' data('kendoChart').
        js.Append(nl & "$(function(){")
        js.Append(nl & "    creatChart();")
        js.Append(nl & "});")

        Scripts.RegisterBlockHeader(js.ToString, "js_editor_licensing_licenseStats_chart")
    End Sub

End Class
