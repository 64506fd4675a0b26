' Shows a live chart of incoming polls for one scheme and refreshes it in the browser.
' Initialisation loads the session data, checks page rights, reads the scheme id from the sid
' query value, loads the localised period labels and emits the chart script. Both Init handlers
' call it, and a flag makes it run once, whichever handler fires first. The period radio list and
' two hidden fields carry the scheme id and the chosen period to the polling handler. The Kendo
' stock chart reads that handler's JSON again on every period click and every 30 seconds.
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports AutoprovLibs.v2

Partial Class editor_stats_statsPolling
    Inherits System.Web.UI.UserControl

#Region "Enumerations"
    ''' <summary>
    ''' Each value is the span in hours. It becomes the radio item's value and then the period
    ''' parameter sent to the handler; for example, ThreeDays sends 72.
    ''' </summary>
    Private Enum Period
        Hour = 1
        ThreeHours = 3
        SixHours = 6
        TwelveHours = 12
        Day = 24
        ThreeDays = 72
        Week = 168
    End Enum
#End Region ' /Enumerations

#Region "Properties"
    Protected vars As SessionVars

    ''' <summary>
    ''' Guards _initPage against a second call, since both the control's Init and rad_period's Init
    ''' call it.
    ''' </summary>
    Private pPageInitialized As Boolean = False
    Private pXlicense As HelpersAutoprov.XLicense.Lic

    Private pRightShow As Boolean

    ''' <summary>
    ''' Localised captions for the radio items. LoadLabels fills them before rad_period_Init adds
    ''' the items.
    ''' </summary>
    Dim pt_period_hour As String
    Dim pt_period_threeHours As String
    Dim pt_period_sixHours As String
    Dim pt_period_twelveHours As String
    Dim pt_period_day As String
    Dim pt_period_threeDays As String
    Dim pt_period_week As String
#End Region ' /Properties


#Region "Event Handlers"
    Protected Sub _initPage()
        If pPageInitialized = False Then
            pPageInitialized = True
            vars = CType(Session("SessionVariables"), SessionVars)
            ' OrElse keeps the GUID check from running when there are no session variables at all.
            If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")

            With vars.agent
                pRightShow = True
                HelpersObnorelPublic.PageRights.HasPageRights(vars.agent, pRightShow, 0, "You are not allowed to see this page!")
                pXlicense = CType(Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
            End With

            ' The sid value is kept in a hidden field so the script can send it back with each
            ' data request, and so LoadJS_Chart can look up the scheme.
            hid_schemeGUID.Value = Request.QueryString("sid")

            HelpersObnorelPublic.Scripts.RegisterFileHeader(Page, "~/js/kendo.all.min.js", False)
            HelpersObnorelPublic.Styles.RegisterStyleFile(Page, Consts.URLs.CSS.kendoCommon, False)
            HelpersObnorelPublic.Styles.RegisterStyleFile(Page, Consts.URLs.CSS.kendoSilver, False)

            ' Labels must be loaded before the radio items are built, which is why this call sits
            ' inside the run-once block.
            LoadLabels()

            LoadJS_Chart()


        End If
    End Sub


    Private Sub editor_stats_statsPolling_Init(sender As Object, e As EventArgs) Handles Me.Init
        _initPage()
    End Sub

    Private Sub LoadLabels()
        Dim manager As System.Resources.ResourceManager = HelpersObnorelPublic.Resources.GetResourceManager(vars.Language)
        Dim sRes As String
        Dim sResName As String = "editor_stats_statsPolling"
        Dim sTextID As String = ""

        sRes = HelpersObnorelPublic.Resources.GetString(manager, sResName, sTextID, 1, False)
        HelpersObnorelPublic.Resources.GetControlString(manager, sResName, sTextID, True, lbl_period)
        HelpersObnorelPublic.Resources.GetControlString(manager, sResName, sTextID, True, lbl_maxLicenses)

        ' Resource numbers 11 to 17 follow the enum order, from Hour to Week.
        pt_period_hour = HelpersObnorelPublic.Resources.GetString(manager, sResName, sTextID, 11, True)
        pt_period_threeHours = HelpersObnorelPublic.Resources.GetString(manager, sResName, sTextID, 12, True)
        pt_period_sixHours = HelpersObnorelPublic.Resources.GetString(manager, sResName, sTextID, 13, True)
        pt_period_twelveHours = HelpersObnorelPublic.Resources.GetString(manager, sResName, sTextID, 14, True)
        pt_period_day = HelpersObnorelPublic.Resources.GetString(manager, sResName, sTextID, 15, True)
        pt_period_threeDays = HelpersObnorelPublic.Resources.GetString(manager, sResName, sTextID, 16, True)
        pt_period_week = HelpersObnorelPublic.Resources.GetString(manager, sResName, sTextID, 17, True)
    End Sub

    ''' <summary>
    ''' Child controls raise Init before their parent does, so this handler can run before
    ''' editor_stats_statsPolling_Init; calling _initPage here makes sure the period captions exist
    ''' before they are used.
    ''' </summary>
    Private Sub rad_period_Init(sender As Object, e As EventArgs) Handles rad_period.Init
        _initPage()

        With rad_period
            ' With view state off, the items are not restored on postback; they are rebuilt here
            ' on every request, and the default selection is set again each time.
            .EnableViewState = False
            .CellPadding = 0
            .CellSpacing = 0

            .Items.Add(New ListItem(pt_period_hour, Period.Hour))
            .Items.Add(New ListItem(pt_period_threeHours, Period.ThreeHours))
            .Items.Add(New ListItem(pt_period_sixHours, Period.SixHours))
            .Items.Add(New ListItem(pt_period_twelveHours, Period.TwelveHours))
            .Items.Add(New ListItem(pt_period_day, Period.Day))
            .Items.Add(New ListItem(pt_period_threeDays, Period.ThreeDays))
            .Items.Add(New ListItem(pt_period_week, Period.Week))


            .Items(0).Selected = True
            ' Keeps the hidden field in step with the preselected item, so the first data request
            ' asks for one hour.
            hid_period.Value = Period.Hour
        End With
    End Sub
#End Region ' /Event Handlers

#Region "Helper Functions"
    Private Sub LoadJS_Chart()
        Dim jsb As New StringBuilder
        Dim sNL As String = Environment.NewLine
        Dim interval As Integer
        Dim cScheme As AutoprovLibs.v2.Structures.DB.Scheme

        ' The default poll interval is 300 seconds. A scheme's pollTimer replaces it only when the
        ' scheme exists and the value is at least 10, so a pollTimer of 5 still gives 300 and a
        ' pollTimer of 60 gives 60.
        interval = 5 * 60
        cScheme = Queries.Scheme.GetScheme(hid_schemeGUID.Value, False, False)
        If cScheme IsNot Nothing AndAlso cScheme.pollTimer >= 10 Then
            interval = cScheme.pollTimer
        End If

        jsb.Append(sNL & "function rebindDataSource() {")
        ' Doubled braces in AppendFormat strings produce literal braces in the emitted script;
        ' single braces mark format placeholders.
        jsb.AppendFormat(sNL & "  $('#{0}').data('kendoStockChart').dataSource.read();", div_stats.ClientID)
        jsb.AppendFormat(sNL & "  $('#{0}').data('kendoStockChart').redraw();", div_stats.ClientID)
        jsb.AppendFormat(sNL & "  $('#{0}').data('kendoStockChart').refresh();", div_stats.ClientID)
        jsb.Append(sNL & "}")

        jsb.Append(sNL & "var dataSource = new kendo.data.DataSource({")
        jsb.Append(sNL & "    transport: {")
        jsb.Append(sNL & "        read: {")
        jsb.Append(sNL & "            dataType: 'json',")
        ' With cache false, jQuery adds a timestamp to the request, so each refresh fetches fresh
        ' data instead of a cached reply.
        jsb.Append(sNL & "            cache: false,")
        jsb.AppendFormat(sNL & "      url: '{0}',", ResolveUrl("~/handlers/stats/polling.ashx"))
        jsb.Append(sNL & "            data: {")
        ' sid and period are functions, so their values are read from the hidden fields at each
        ' request and a period change takes effect without rebuilding the data source; interval is
        ' fixed when the page is rendered.
        jsb.AppendFormat(sNL & "          sid: function(){{ return $('#{0}').val() }},", hid_schemeGUID.ClientID)
        jsb.AppendFormat(sNL & "          period: function(){{ return $('#{0}').val() }},", hid_period.ClientID)
        jsb.AppendFormat(sNL & "          interval: {0}", interval)
        jsb.Append(sNL & "            }")
        jsb.Append(sNL & "        }")
        jsb.Append(sNL & "    },")

        jsb.Append(sNL & "    schema: {")
        jsb.Append(sNL & "        model: {")
        jsb.Append(sNL & "            fields: {")
        ' Declaring TimeSlice as a date lets the stock chart use it as its date field on the main
        ' chart and in the navigator.
        jsb.Append(sNL & "                TimeSlice: { type: 'date' }")
        jsb.Append(sNL & "            }")
        jsb.Append(sNL & "        }")
        jsb.Append(sNL & "    }")
        jsb.Append(sNL & "});")

        jsb.Append(sNL & "function dataBound(e) {")
        jsb.Append(sNL & "}")

        jsb.Append(sNL & "function creatChart() {")
        jsb.AppendFormat(sNL & "  $('#{0}').kendoStockChart({{", div_stats.ClientID)
        jsb.Append(sNL & "            dataSource: dataSource,")
        jsb.Append(sNL & "            dataBound: dataBound,")
        jsb.Append(sNL & "            dateField: 'TimeSlice',")
        jsb.Append(sNL & "            title: { text: 'Incoming polls' },")
        jsb.Append(sNL & "            valueAxis: {")
        jsb.Append(sNL & "                labels: { template: '#= kendo.toString(value, \'00\') #' }")
        jsb.Append(sNL & "            },")
        jsb.Append(sNL & "            series: [")
        jsb.Append(sNL & "                { field:'PollCount', type:'area', stack:true, style:'step', color:'dodgerblue' }")
        jsb.Append(sNL & "            ],")
        jsb.Append(sNL & "            navigator: {")
        jsb.Append(sNL & "                dateField: 'TimeSlice',")
        jsb.Append(sNL & "                pane: { height: 200 },")
        jsb.Append(sNL & "                series: [")
        jsb.Append(sNL & "                    { field:'PollCount', type:'area', style:'step', color:'dodgerblue' }")
        jsb.Append(sNL & "                ],")
        jsb.Append(sNL & "                select: {")
        ' The navigator preselects the last three hours by the server's clock, written in a
        ' sortable date-time form the script can parse.
        jsb.AppendFormat(sNL & "              from:'{0}',", Format(Now.AddHours(-3), "yyyy-MM-ddTHH:mm"))
        jsb.AppendFormat(sNL & "              to:'{0}'", Format(Now, "yyyy-MM-ddTHH:mm"))
        jsb.Append(sNL & "                }")
        jsb.Append(sNL & "            }")
        jsb.Append(sNL & "        });")
        jsb.Append(sNL & "}")

        jsb.Append(sNL & "$(function(){")
        jsb.Append(sNL & "        creatChart();")
        ' Clicking any radio input copies its value into hid_period and reloads the data, so the
        ' chosen span is sent with the next request.
        jsb.AppendFormat(sNL & "  $('#{0} input').click(function(){{", rad_period.ClientID)
        jsb.AppendFormat(sNL & "      $('#{0}').val($(this).val());", hid_period.ClientID)
        jsb.Append(sNL & "            rebindDataSource();")
        jsb.Append(sNL & "        });")
        ' 30 * 1000 milliseconds, so the chart reloads every 30 seconds, whatever interval value
        ' is sent to the handler.
        jsb.AppendFormat(sNL & "  window.setInterval(function(){{ rebindDataSource() }}, {0});", 30 * 1000)

        jsb.Append(sNL & "});")

        HelpersObnorelPublic.Scripts.RegisterBlockHeader(jsb.ToString, "js_editor_stats_statsPolling_chart")
    End Sub

#End Region ' /Helper Functions

End Class
