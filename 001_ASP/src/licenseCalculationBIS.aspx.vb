' Builds a page where a user picks a customer and one of its schemes, and the browser then lays
' out one cell per month, each linking to a PDF for that month. Initialization runs once from
' Init: it checks the session and page rights, runs DoCalculation, then LodJS. LodJS binds the
' customer list and emits script holding three shared client arrays: schemes, first entries and
' hard copies. LoadJS_AjaxHardCopies puts an ajax request inside the button handler; its response
' fills arrHardCopies and then calls doCalculation. doCalculation uses cached GUIDs first and asks
' a handler synchronously for any month still missing.
Imports HelpersAutoprov.Licensing
Imports AutoprovLibs.Auth
Imports HelpersAutoprov


Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data

Partial Class editor_licensing_licenseCalculationBIS
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Session object read from "SessionVariables"; its agent supplies both the identity check and
    ''' the rights checks.
    ''' </summary>
    Protected vars As SessionVars

    ''' <summary>
    ''' Guard so _initPage does its work only once per page instance.
    ''' </summary>
    Private pPageInitialized As Boolean = False
    Private pLicense As HelpersAutoprov.XLicense.Lic
    Private pIsWwwMyProvisioningSuperAdmin As Boolean = False
    Private pRightShow As Boolean = False, pRightEdit As Boolean = False

    Private Sub _initPage()
        If pPageInitialized Then Exit Sub Else pPageInitialized = True


        vars = Session("SessionVariables")
        ' Response.Redirect(url) ends the response by default, so nothing below runs without
        ' session variables and a non-empty agent GUID.
        If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")

        pLicense = Application("AppVarName_License")
        With vars.agent
            ' Both rights are ANDed with Licensing.Enabled, so disabled licensing leaves them
            ' False whatever the agent holds; VB's And still calls HasRight.
            pRightShow = pLicense.Licensing.Enabled And HelpersObnorelPublic.PageRights.HasRight(vars.agent, Enums.PageRights.SHOW_LICENSE_CALCULATION)
            pRightEdit = pLicense.Licensing.Enabled And HelpersObnorelPublic.PageRights.HasRight(vars.agent, Enums.PageRights.EDIT_LICENSE_CALCULATION)
            HelpersObnorelPublic.PageRights.HasPageRights(vars.agent, pRightShow, pRightEdit, "You are not allowed to see this page!")

            pIsWwwMyProvisioningSuperAdmin = HelpersAutoprov.Common.IsGlobalAldeVanSuperAdmin(pLicense.customerGUID, .AgentType)
        End With

        ' DoCalculation runs before LodJS, and both run during Init, so dd_customers is bound here
        ' on every request.
        DoCalculation()
        LodJS()
    End Sub
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        _initPage()
    End Sub


    'https://stackoverflow.com/questions/13837363/looping-through-months
    Private Class Structures


        ''' <summary>
        ''' Row shape for license history; GET_DATA_History builds its column list from these
        ''' property names, so renaming a property changes the SQL.
        ''' </summary>
        Public Class History
            Public Property RequestType As Enums.ServiceRequestType
            Public Property InvoiceNumber As String
            Public Property CustomerNumber As String
            Public Property Quantity As Integer
            Public Property LicenseKey As String
            Public Property CreatedDate As Date


            ''' <summary>
            ''' Filled by the query with the first day of CreatedDate's month, e.g. a row created on
            ''' the 17th of March gets the 1st of March.
            ''' </summary>
            Public Property RequestMonth As Date

        End Class

    End Class


    ''' <summary>
    ''' Reflection keeps the selected column names identical to the History property names that
    ''' DataTableToList fills.
    ''' </summary>
    Private Function GET_DATA_History(SchemeGUID As String) As List(Of Structures.History)
        Dim dtResult As DataTable

        With GetType(Structures.History)
            Dim tblname As String = DB.GetTableName(AutoprovConsts.dbTables.Licensing)
            Dim flds As String = ""
            flds &= .GetProperty("RequestType").Name & ", "
            flds &= .GetProperty("InvoiceNumber").Name & ", "
            flds &= .GetProperty("CustomerNumber").Name & ", "
            flds &= .GetProperty("Quantity").Name & ", "
            flds &= .GetProperty("LicenseKey").Name & ", "
            flds &= .GetProperty("CreatedDate").Name & ", "
            ' Rebuilds year, month and day 01 as text and parses it back into a date, which
            ' truncates CreatedDate to its month.
            flds &= "STR_TO_DATE(CONCAT(YEAR(" & .GetProperty("CreatedDate").Name & "), '-', MONTH(" & .GetProperty("CreatedDate").Name & "), '-01'), '%Y-%m-%d') AS " & .GetProperty("RequestMonth").Name



            ' Nothing becomes an empty string; backslashes and single quotes are doubled before
            ' the value goes between quotes.
            Dim safeSchemeGUID As String = If(SchemeGUID, "").Replace("\", "\\").Replace("'", "''")
            Dim where As String = String.Format("SchemeGUID='{0}'", safeSchemeGUID)
            ' Sorted ascending on CreatedDate, which DoCalculation relies on when it reads hist(0)
            ' as the earliest row.
            dtResult = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(tblname, flds, .GetProperty("CreatedDate").Name, HelpersObnorelPublic.SQL2.OrderBY.ASC, where, 0)
        End With

        Return HelpersObnorelPublic.Data.DataTableToList(Of Structures.History)(dtResult)

    End Function


    Private Sub DoCalculation()

        Dim SchemeGUID As String = "973d69c961174d7796d2042fb6ada20c"

        Dim hist As List(Of Structures.History) = GET_DATA_History(SchemeGUID)
        ' With no history rows there is no first date, so the method stops.
        If hist.Count = 0 Then
            Exit Sub
        End If
        Dim firstDate As Date = hist(0).CreatedDate
        ' One second before the first of the current month, e.g. any day in May gives the last
        ' second of April 30.
        Dim lastDate As Date = New DateTime(Today.Year, Today.Month, 1).AddSeconds(-1)


        ' Groups rows by RequestMonth and keeps one month value per group, giving the distinct
        ' months that have history.
        Dim arrMonthsWithHistory As New ArrayList(hist.GroupBy(Function(g) g.RequestMonth).Select(Function(y) y.FirstOrDefault()).Select(Function(z) z.RequestMonth).ToArray())


        Dim startMonth As Integer, endMonth As Integer
        For year As Integer = firstDate.Year To lastDate.Year
            ' The first year starts at firstDate's month and the last year stops at lastDate's
            ' month, e.g. October of year Y to April of Y+2 gives 10–12, then 1–12, then 1–4.
            startMonth = IIf(year = firstDate.Year, firstDate.Month, 1)
            endMonth = IIf(year = lastDate.Year, lastDate.Month, 12)
        Next

    End Sub
    Private Sub LodJS()

        Dim js As New Text.StringBuilder
        Dim nl As String = Environment.NewLine

        '----------------------------------------------------------------------------------------------------------
        'CUSTOMER_SCHEMES
        '----------------------------------------------------------------------------------------------------------
        Dim readError As Exception = Nothing
        ' The XML definition is read from the application data folder; a read failure lands in
        ' readError.
        Dim fileName As String = "extern_scheme_definitions.xml"
        Dim strPath As String = IO.Path.Combine(Consts.ConfigManager.APP_DATA_FOLDER, fileName)

        Dim xmlExternSchemesDefinition As String = HelpersObnorelPublic.InOut.ReadTextData(strPath, readError)

        Dim xmlError As Exception = Nothing
        ' Deserializes the XML using "extern_schemes" as the root element name.
        Dim externSchemesDefinition As AutoprovLibs.v2.Structures.ExternSchemesDefinition = HelpersObnorelPublic.Data.XMLtoGeneric(Of AutoprovLibs.v2.Structures.ExternSchemesDefinition)( _
            xmlExternSchemesDefinition, _
            "extern_schemes", _
            xmlError
        )


        With dd_customers
            .DataSource = AutoprovLibs.v2.Queries.Licensing.GetRequestCustomers()
            .DataTextField = "Company"
            .DataValueField = "GUID"
            .DataBind()
            ' The blank first item makes an empty selection possible, which the client click check
            ' rejects with "Select a customer first!".
            .Items.Insert(0, New ListItem("", ""))
        End With


        ' Starts empty; the hard-copies ajax response fills it and get_guid_from_array reads it.
        js.Append(nl & "var arrHardCopies = new Array();")

        js.Append(nl & "var arrSchemes = new Array();")
        For Each customer As AutoprovLibs.v2.Structures.ExternSchemesDefinition.Customer In externSchemesDefinition.Customers
            For Each scheme As AutoprovLibs.v2.Structures.ExternSchemesDefinition.Customer.ExternScheme In customer.ExternSchemes
                ' One entry per customer and scheme pair; cid is matched against the customer
                ' dropdown value, which is the GUID column.
                js.AppendFormat(nl & "arrSchemes.push({{ cid:'{0}', sid:'{1}', sdesc:'{2}' }});", customer.CustomerGUID, scheme.SchemeGUID, scheme.Description)
            Next
        Next

        ' Gives the earliest history date for each customer and scheme pair.
        Dim sql As String = "SELECT CustomerGUID, SchemeGUID, MIN(CreatedDate) AS FirstEntry" & _
                            " FROM ninja_keys_request_license_history" & _
                            " GROUP BY CustomerGUID, SchemeGUID"


        Dim dt As DataTable = HelpersObnorelPublic.SQL2.GetDataTable(sql)

        js.Append(nl & "var arrFirstEntries = new Array();")
        For Each dr As DataRow In dt.Rows
            ' Truncating to day 01 makes the client month loop start on the first of a month, e.g.
            ' a mid-March first entry becomes the 1st of March.
            js.AppendFormat(nl & "arrFirstEntries.push({{ cid:'{0}', sid:'{1}', date:'{2}' }});", _
                            dr("CustomerGUID"), dr("SchemeGUID"), Format(dr("FirstEntry"), "yyyy-MM-01"))
        Next


        js.Append(nl & "$(function(){")
        js.AppendFormat(nl & "  var dd_schemes = $('#{0}');", dd_schemes.ClientID)
        js.AppendFormat(nl & "  $('#{0}').change(function(e){{", dd_customers.ClientID)
        ' The scheme list is rebuilt on each customer change: a blank option first, then only
        ' schemes whose cid equals the selected value.
        js.Append(nl & "            dd_schemes.empty();")
        js.Append(nl & "            dd_schemes.append( $('<option/>') );")
        js.Append(nl & "            for (var i=0; i<arrSchemes.length; i++) if (arrSchemes[i].cid == $(this).val()) dd_schemes.append( $('<option/>').val(arrSchemes[i].sid).html(arrSchemes[i].sdesc) );")
        js.Append(nl & "        });")

        js.AppendFormat(nl & "  $('#{0}').click(function(e){{", btn_get.ClientID)
        js.Append(nl & "            e.preventDefault();")
        js.AppendFormat(nl & "      if ( $('#{0}').val()=='' ) {{ akDialogShow('Select a customer first!', false); return; }}", dd_customers.ClientID)
        js.AppendFormat(nl & "      if ( $('#{0}').val()=='' ) {{ akDialogShow('Select a scheme for calculation!', false); return; }}", dd_schemes.ClientID)

        ' Removes the year blocks from a previous run before the new results are drawn.
        js.AppendFormat(nl & "      $('#{0} div').remove();", div_results.ClientID)

        ' Inserts the ajax call inside the click handler, after both selection checks have passed.
        LoadJS_AjaxHardCopies(js)

        js.Append(nl & "        });")
        js.Append(nl & "});")


        '----------------------------------------------------------------------------------------------------------
        'RUN CALCULATION
        '----------------------------------------------------------------------------------------------------------
        Dim dateEND As Date = Today

        js.Append(nl & "function doCalculation(){")

        js.AppendFormat(nl & "  var cid = $('#{0}').val(), cdesc = $('#{0} option:selected').text();", dd_customers.ClientID)
        js.AppendFormat(nl & "  var sid = $('#{0}').val(), sdesc = $('#{0} option:selected').text();", dd_schemes.ClientID)

        '----------------------------------------------------------------------------------------------------------
        'GET FIRST ENTRY
        '----------------------------------------------------------------------------------------------------------

        js.Append(nl & "    var firstDate=null;")
        ' Scans every entry, so the last match wins; with no match doCalculation returns and draws
        ' nothing.
        js.Append(nl & "    for (var i=0; i<arrFirstEntries.length; i++) if (cid==arrFirstEntries[i].cid && sid==arrFirstEntries[i].sid) firstDate=new Date(arrFirstEntries[i].date);")
        js.Append(nl & "    if (firstDate==null) return;")

        js.AppendFormat(nl & "  var $results = $('#{0}');", div_results.ClientID)


        js.Append(nl & "        var calcDate = firstDate;")
        ' JavaScript months are zero-based, hence Month - 1; the loop stops before the first of
        ' the current month, matching lastDate.
        js.AppendFormat(nl & "  var dateEnd = new Date({0}, {1}, 1);", dateEND.Year, dateEND.Month - 1, 1)


        js.AppendFormat(nl & "  var uri_download = '{0}';", Me.ResolveUrl("~/handlers/licensing/licenseCalcDownloadPDF.ashx"))
        ' Template whose {0}, {1} and {2} are later filled with guid, year and month.
        js.Append(nl & "        uri_download += '?guid={0}&y={1}&m={2}'")


        ' calcDate is the same object as firstDate and is advanced in place.
        js.Append(nl & "        while(calcDate<dateEnd) {")


        js.Append(nl & "            var calcYear = calcDate.getFullYear();")
        js.Append(nl & "            var calcMonth = calcDate.getMonth()+1;")
        js.Append(nl & "            var selector_div_result = 'div.div_result_' + calcYear;")
        ' Twelve cells per year, indexed month-1 from zero, e.g. March selects td:eq(2).
        js.Append(nl & "            var selector_div_month_td = selector_div_result + ' table td:eq('+ parseInt(calcMonth-1) +')';")

        js.Append(nl & "            if ( $results.find(selector_div_result).length == 0 ) {")
        ' prependTo places each newly created year above the earlier years.
        js.Append(nl & "                var $result = $('<div/>').addClass('div_result_'+calcYear).prependTo($results);")
        js.Append(nl & "                $result.append( $('<div/>').html(calcYear) );")
        js.Append(nl & "                $result.append( $('<table><tr><td/><td/><td/><td/><td/><td/><td/><td/><td/><td/><td/><td/></tr></table>') );")
        js.Append(nl & "            }")
        js.Append(nl & "            $(selector_div_month_td).addClass('td_loading');")


        js.Append(nl & "            var $link = $('<a/>').prependTo($(selector_div_month_td));")

        ' get_guid_from_array returns undefined when nothing matches, and the !guid test catches
        ' that before the handler is called.
        js.Append(nl & "            var guid = get_guid_from_array(calcYear, calcMonth);")
        js.Append(nl & "            if (!guid || guid.length==0) {")
        js.Append(nl & "                guid = get_guid_from_handler(calcYear, calcMonth, cid, cdesc, sid, sdesc);")
        js.Append(nl & "            }")


        ' A non-empty guid yields a PDF link; an empty handler reply marks the cell with td_error
        ' instead.
        js.Append(nl & "            if (guid.length>0) {")
        js.AppendFormat(nl & "          $link.append( $('<div/>').append( $('<img/>').attr('src', '{0}') ) );", Me.ResolveUrl(Consts.URLs.Images.Icons.x48.pdf))
        ' Label is month.year with the month zero-padded, e.g. month 3 becomes "03." followed by
        ' the year.
        js.Append(nl & "                $link.append( $('<div/>').html( '{0}{1}.{2}'.format(calcMonth<10?'0':'', calcMonth, calcYear) ) );")
        js.Append(nl & "                $link.attr('href', uri_download.format(guid, calcYear, calcMonth));")
        js.Append(nl & "                $link.attr('target', '_blank')")
        js.Append(nl & "            } else {")
        js.Append(nl & "                $link.append( $('<div/>').html( '{0}{1}.{2}'.format(calcMonth<10?'0':'', calcMonth, calcYear) ) );")
        js.Append(nl & "                $(selector_div_month_td).addClass('td_error');")
        js.Append(nl & "            }")

        js.Append(nl & "            $(selector_div_month_td).removeClass('td_loading');")

        ' Because the day is the 1st, setMonth steps cleanly and rolls from December into January
        ' of the next year.
        js.Append(nl & "            calcDate.setMonth(calcDate.getMonth()+1);")
        js.Append(nl & "        }")

        js.Append(nl & "}")

        js.Append(nl & "function get_guid_from_array(y, m){")
        js.Append(nl & "    for (var i=0; i<arrHardCopies.length; i++) if (arrHardCopies[i].y==y && arrHardCopies[i].m==m) return arrHardCopies[i].guid;")
        js.Append(nl & "}")
        js.Append(nl & "function get_guid_from_handler(y, m, cid, cdesc, sid, sdesc){")
        js.Append(nl & "    return $.ajax({")
        js.Append(nl & "        type: 'GET',")
        ' async false makes $.ajax finish before returning, so responseText can be returned
        ' directly; each uncached month blocks the page while it waits.
        js.Append(nl & "        async: false,")
        js.AppendFormat(nl & "  url: '{0}',", Me.ResolveUrl("~/handlers/licensing/licenseCalculation.ashx"))
        ' Both descriptions are URI-encoded; the ids and numbers are passed as they are.
        js.Append(nl & "        data: 'y={0}&m={1}&cid={2}&cdesc={3}&sid={4}&sdesc={5}'.format(y, m, cid, encodeURIComponent(cdesc), sid, encodeURIComponent(sdesc))")
        js.Append(nl & "    }).responseText;")
        js.Append(nl & "}")

        ' Registered under a fixed key with script tags added, so this block appears once on the
        ' page.
        ScriptManager.RegisterClientScriptBlock(Me.Page, Me.Page.GetType(), "js_editor_licensing_licenseCalculation", js.ToString(), True)

    End Sub


    ''' <summary>
    ''' Appends the hard-copies request, built by jQueryAjax, to the script under construction.
    ''' </summary>
    Private Sub LoadJS_AjaxHardCopies(ByRef js As Text.StringBuilder)
        Dim nl As String = Environment.NewLine

        Dim url As String = Me.ResolveUrl("~/handlers/licensing/licenseCalcHardCopies.ashx")
        Dim reqParams, onComplete, onError As String, jsCommand As Text.StringBuilder

        ' Sends the currently selected customer and scheme values as the request fields cid and
        ' sid.
        reqParams = String.Format("cid:$('#{0}').val(), sid:$('#{1}').val()", dd_customers.ClientID, dd_schemes.ClientID)


        onComplete = ""
        onError = ""

        jsCommand = New Text.StringBuilder
        jsCommand.Append("if (data) {")
        ' Maps Year, Month and GUID to the y, m and guid fields that get_guid_from_array compares.
        jsCommand.Append("  for (var i=0; i<data.length; i++) arrHardCopies.push({ y:data[i].Year, m:data[i].Month, guid:data[i].GUID })")
        jsCommand.Append("}")
        ' doCalculation is placed after the cache is filled, so cached GUIDs are available before
        ' any handler call is made.
        jsCommand.Append("doCalculation();")

        js.AppendLine()
        js.Append(HelpersObnorelPublic.jQuery.jQueryAjax(url, 10, reqParams, jsCommand.ToString(), onComplete, onError))
        js.AppendLine()

    End Sub

End Class
