' Page code for the stats scheme page that builds a Kendo column chart script bound to div_chart,
' the div the page places in the master's cph_01 placeholder. The script declares a data source
' whose model treats InvoiceDay as a date. On document ready it draws stacked per-day columns of
' paid and open net totals with a shared tooltip, and it registers the script in the page header.
Partial Public Class editor_stats_statsScheme
    Inherits System.Web.UI.Page

#Region "Properties"

#End Region ' /Properties

#Region "Event Handlers"


#End Region ' /Event Handlers

#Region "Helper Functions"
    ''' <summary>
    ''' Each appended line starts with a newline so the emitted script stays readable. The chart is
    ''' created inside a document-ready function so div_chart exists when the code runs.
    ''' </summary>
    Private Sub LoadJS_KendoChart()
        Dim sBuilder As New Text.StringBuilder
        Dim sNL As String = Environment.NewLine

        sBuilder.Append(sNL & "var dataSource = new kendo.data.DataSource({")
        sBuilder.Append(sNL & "    transport: {")
        sBuilder.Append(sNL & "    },")
        sBuilder.Append(sNL & "    schema: {")
        sBuilder.Append(sNL & "        model: {")
        sBuilder.Append(sNL & "            fields: {")
        sBuilder.Append(sNL & "                InvoiceDay: {")
        sBuilder.Append(sNL & "                    type: 'date'")
        sBuilder.Append(sNL & "                }")
        sBuilder.Append(sNL & "            }")
        sBuilder.Append(sNL & "        }")
        sBuilder.Append(sNL & "    }")
        sBuilder.Append(sNL & "});")

        sBuilder.Append(sNL & "function dataBound(e) {")
        sBuilder.Append(sNL & "}")

        sBuilder.Append(sNL & "$(function(){")
        ' Only this line uses AppendFormat, so only its braces are doubled.
        sBuilder.AppendFormat(sNL & "  $('#{0}').kendoChart({{", div_chart.ClientID)
        sBuilder.Append(sNL & "            seriesDefaults: {")
        sBuilder.Append(sNL & "                type: 'column',")
        sBuilder.Append(sNL & "                stack: true,")
        sBuilder.Append(sNL & "                style: 'smooth'")
        sBuilder.Append(sNL & "            },")
        sBuilder.Append(sNL & "            series: [")
        sBuilder.Append(sNL & "                {field: 'TotalNetPaid',         name: 'Total net paid',     color:'limegreen'},")
        sBuilder.Append(sNL & "                {field: 'TotalNetOpen',         name: 'Total net open',     color:'crimson'}")
        sBuilder.Append(sNL & "            ],")
        sBuilder.Append(sNL & "            valueAxis: {")
        ' Added with Append rather than AppendFormat, so {0} reaches the script unchanged as
        ' Kendo's value placeholder.
        sBuilder.Append(sNL & "                labels: { format:'€{0}' }")
        sBuilder.Append(sNL & "            },")
        sBuilder.Append(sNL & "            categoryAxis: {")
        sBuilder.Append(sNL & "                field: 'InvoiceDay',")
        ' With baseUnit days, InvoiceDay values from the same day fall into one category, and
        ' stack places both series in one column per day.
        sBuilder.Append(sNL & "                baseUnit: 'days',")
        sBuilder.Append(sNL & "                labels: { format: 'dd.MM.yyyy', rotation:-60 },")
        sBuilder.Append(sNL & "                crosshair: { visible:true }")
        sBuilder.Append(sNL & "            },")
        sBuilder.Append(sNL & "            tooltip: {")
        sBuilder.Append(sNL & "                visible: true,")
        ' N0 shows tooltip values with no decimals.
        sBuilder.Append(sNL & "                format: 'N0',")
        sBuilder.Append(sNL & "                shared: true")
        sBuilder.Append(sNL & "            },")
        sBuilder.Append(sNL & "            title: { text: 'Sales and turnovers' },")
        sBuilder.Append(sNL & "            legend: { position: 'bottom' },")
        sBuilder.Append(sNL & "            dataSource: dataSource,")
        sBuilder.Append(sNL & "            dataBound: dataBound")
        sBuilder.Append(sNL & "        });")
        sBuilder.Append(sNL & "});")

        HelpersObnorelPublic.Scripts.RegisterBlockHeader(sBuilder.ToString, "js_pages_builder_welcome")

    End Sub
#End Region ' /Helper Functions

End Class
