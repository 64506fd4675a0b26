' Serves one page whose markup is fixed: a doctype and html opening, a head with a meta tag, title
' and inline stylesheet, a body holding a form, and closing tags. FrameworkInitialize runs
' __BuildControlTree, which calls the __BuildControl functions depth-first and appends each result
' to its parent in document order. The constructor records the page's two file dependencies once
' in shared fields, and every instance re-attaches them after its tree is built. The second class
' keeps two name/value lists and finds entries by name through StringsEqual, returning defaults or
' doing nothing when a name is absent.
Imports HelpersObnorelPublic


Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope>
Public Class temp_dev_readbaseparams_aspx
    Inherits Global.dev_readBaseParams

    ''' <summary>
    ''' Shared across all instances, so the dependency array is built only by the first page object
    ''' constructed; later instances reuse __fileDependencies.
    ''' </summary>
    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode>
    Public Sub New()
        ' Set on every instance before the shared check, because each page object needs its own
        ' virtual path even when the dependencies are already cached.
        Me.AppRelativeVirtualPath = "~/temp_dev/readBaseParams.aspx"
        If Not __initialized Then
            Dim dependencies(1) As String
            dependencies(0) = "~/temp_dev/readBaseParams.aspx"
            dependencies(1) = "~/temp_dev/readBaseParams.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' ScriptTimeout is in seconds, so 30,000,000 allows a request roughly 347 days before the
        ' runtime may abort it.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False turns off name-based wiring of handlers such as Page_Load, so any handler in
    ''' the base class must be attached explicitly to run.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
        ' The leading blank lines are emitted before the doctype, so they become the first bytes
        ' of the response.
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControl__control4() As System.Web.UI.HtmlControls.HtmlMeta
        Dim meta As New System.Web.UI.HtmlControls.HtmlMeta()
        ' The http-equiv attribute is written through IAttributeAccessor, so it is rendered
        ' verbatim next to the Content value set below.
        CType(meta, System.Web.UI.IAttributeAccessor).SetAttribute("http-equiv", "Content-Type")
        meta.Content = "text/html; charset=utf-8"
        Return meta
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControl__control5() As System.Web.UI.HtmlControls.HtmlTitle
        Dim title As New System.Web.UI.HtmlControls.HtmlTitle()
        Return title
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
        ' Rules scoped to .div_tabstrip_params only match because
        ' __BuildControldiv_tabstrip_params gives that div the same class name. The second
        ' .tbl_codecs rule overrides the first rule's bottom border, leaving cells to draw bottom
        ' lines instead. .tbl_codecs_ondrag, .tbox_disabled and .lbl_disabled match no element in
        ' this markup and only take effect on elements given those classes at run time.
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf &
            "    <style type=""text/css"">" & vbCrLf &
            "        body, form, table, input, textarea, select { border-spacing:0; border-collapse:collapse; font-family:tahoma; font-size:11px; color:black; }" & vbCrLf &
            "        /*" & vbCrLf &
            "        .div_tabstrip_params { float:left; }" & vbCrLf &
            "        .div_tabstrip_params > ul { float:left; }" & vbCrLf &
            "        .div_tabstrip_params > ul > li { display:block; float:left; }" & vbCrLf &
            "        .k-tabstrip-items .k-item { display:block; float:left; }" & vbCrLf &
            "         */" & vbCrLf &
            "        .div_tabstrip_params > div > table { width:100%; }" & vbCrLf &
            "        .div_tabstrip_params > div > table td { vertical-align:top; line-height:16px; }" & vbCrLf &
            "        .div_tabstrip_params > div > table th { font-weight:normal; font-style:italic; line-height:20px; }" & vbCrLf &
            "        .div_tabstrip_params > div > table th:first-child { text-align:right; }" & vbCrLf &
            "        .div_tabstrip_params > div > table th:not(:first-child) { width:100px; border-bottom:solid 1px gray; }" & vbCrLf &
            "        .div_tabstrip_params > div > table > td:nth-child(1)," & vbCrLf &
            "        .div_tabstrip_params > div > table > td:nth-child(2) { width:33%; }" & vbCrLf &
            "        .div_tabstrip_params input[type=text]," & vbCrLf &
            "        .div_tabstrip_params input[type=password]," & vbCrLf &
            "        .div_tabstrip_params textarea," & vbCrLf &
            "        .div_tabstrip_params select { background:lightsteelblue; border:solid 1px dimgray; padding:2px; border-radius:3px; }" & vbCrLf &
            "        .td_lineseparator { height:16px; background:left 50% repeat-x url(data:image/png;base64,iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAIAAACQd1PeAAAABGdBTUEAAK/INwWK6QAAABl0RVh0U29mdHdhcmUAQWRvYmUgSW1hZ2VSZWFkeXHJZTwAAAAPSURBVHjaYjh45gpAgAEABLMCYqXq+MQAAAAASUVORK5CYII=) }" & vbCrLf &
            "        .tbox_disabled { background:lightgray !important; color:darkgray; font-style:italic; }" & vbCrLf &
            "        .lbl_disabled { color:darkgray; font-style:italic; }" & vbCrLf &
            "        .tbl_codecs { margin-top:3px; width:60%; border:solid 1px gray; }" & vbCrLf &
            "        .tbl_codecs { border-bottom:none 0px transparent; }" & vbCrLf &
            "        .tbl_codecs td { border-bottom:solid 1px gray; }" & vbCrLf &
            "        .tbl_codecs td:first-child { width:20px !important; }" & vbCrLf &
            "        .tbl_codecs_ondrag { background:silver; }" & vbCrLf &
            "    </style>" & vbCrLf)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlHead
        Dim head As New System.Web.UI.HtmlControls.HtmlHead("head")
        Dim meta As System.Web.UI.HtmlControls.HtmlMeta = __BuildControl__control4()
        Dim title As System.Web.UI.HtmlControls.HtmlTitle
        Dim style As System.Web.UI.LiteralControl
        ' Children are appended through IParserAccessor in the order they must render: meta, then
        ' title, then the style literal.
        Dim parser As System.Web.UI.IParserAccessor = head
        parser.AddParsedSubObject(meta)
        title = __BuildControl__control5()
        parser.AddParsedSubObject(title)
        style = __BuildControl__control6()
        parser.AddParsedSubObject(style)
        Return head
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "        ")
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControlhid_SchemeGUID() As System.Web.UI.WebControls.HiddenField
        Dim hidden As New System.Web.UI.WebControls.HiddenField()
        ' Stores the control in the inherited hid_SchemeGUID member before returning, so code in
        ' the base class can read and write the hidden value.
        hid_SchemeGUID = hidden
        hidden.ID = "hid_SchemeGUID"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControl__control9() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "        ")
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControlhid_ParamsGUID() As System.Web.UI.WebControls.HiddenField
        Dim hidden As New System.Web.UI.WebControls.HiddenField()
        hid_ParamsGUID = hidden
        hidden.ID = "hid_ParamsGUID"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControl__control10() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "        ")
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControlbtn_save() As System.Web.UI.WebControls.Button
        Dim button As New System.Web.UI.WebControls.Button()
        btn_save = button
        ' The skin is applied before Text and the style attribute are set, so these explicit
        ' values win over anything the skin sets.
        button.ApplyStyleSheetSkin(Me)
        button.ID = "btn_save"
        button.Text = "s a v e"
        ' Inline padding is set as a raw attribute and is rendered on the input element as
        ' written.
        CType(button, System.Web.UI.IAttributeAccessor).SetAttribute("style", "padding:4px 28px;")
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControl__control11() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "        ")
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControl__control12() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "            ")
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControlul_params() As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim list As New System.Web.UI.HtmlControls.HtmlGenericControl("ul")
        ' The list starts with no children; anything shown inside it must be added to ul_params at
        ' run time.
        ul_params = list
        list.ID = "ul_params"
        Return list
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControl__control13() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "        ")
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControldiv_tabstrip_params() As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim div As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        div_tabstrip_params = div
        div.ID = "div_tabstrip_params"
        ' The class attribute ties this div to the .div_tabstrip_params rules in the head
        ' stylesheet; renaming one without the other breaks the layout.
        CType(div, System.Web.UI.IAttributeAccessor).SetAttribute("class", "div_tabstrip_params")
        Dim leading As System.Web.UI.LiteralControl = __BuildControl__control12()
        Dim list As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim trailing As System.Web.UI.LiteralControl
        Dim parser As System.Web.UI.IParserAccessor = div
        parser.AddParsedSubObject(leading)
        list = __BuildControlul_params()
        parser.AddParsedSubObject(list)
        trailing = __BuildControl__control13()
        parser.AddParsedSubObject(trailing)
        Return div
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControl__control14() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
        Dim form As New System.Web.UI.HtmlControls.HtmlForm()
        form1 = form
        form.ID = "form1"
        Dim literal1 As System.Web.UI.LiteralControl = __BuildControl__control8()
        Dim schemeField As System.Web.UI.WebControls.HiddenField
        Dim literal2 As System.Web.UI.LiteralControl
        Dim paramsField As System.Web.UI.WebControls.HiddenField
        Dim literal3 As System.Web.UI.LiteralControl
        Dim saveButton As System.Web.UI.WebControls.Button
        Dim literal4 As System.Web.UI.LiteralControl
        Dim tabstrip As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim literal5 As System.Web.UI.LiteralControl
        ' Order of AddParsedSubObject calls fixes rendering order inside the form: scheme hidden
        ' field, params hidden field, save button, then the tabstrip div, with whitespace literals
        ' between them.
        Dim parser As System.Web.UI.IParserAccessor = form
        parser.AddParsedSubObject(literal1)
        schemeField = __BuildControlhid_SchemeGUID()
        parser.AddParsedSubObject(schemeField)
        literal2 = __BuildControl__control9()
        parser.AddParsedSubObject(literal2)
        paramsField = __BuildControlhid_ParamsGUID()
        parser.AddParsedSubObject(paramsField)
        literal3 = __BuildControl__control10()
        parser.AddParsedSubObject(literal3)
        saveButton = __BuildControlbtn_save()
        parser.AddParsedSubObject(saveButton)
        literal4 = __BuildControl__control11()
        parser.AddParsedSubObject(literal4)
        tabstrip = __BuildControldiv_tabstrip_params()
        parser.AddParsedSubObject(tabstrip)
        literal5 = __BuildControl__control14()
        parser.AddParsedSubObject(literal5)
        Return form
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Function __BuildControl__control15() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Private Sub __BuildControlTree(__ctrl As temp_dev_readbaseparams_aspx)
        ' Culture is initialized before any control is created, so culture-dependent work during
        ' construction sees the request's culture.
        Me.InitializeCulture()
        Dim header As System.Web.UI.LiteralControl = __BuildControl__control2()
        Dim head As System.Web.UI.HtmlControls.HtmlHead
        Dim body As System.Web.UI.LiteralControl
        Dim form As System.Web.UI.HtmlControls.HtmlForm
        Dim footer As System.Web.UI.LiteralControl
        ' The five top-level pieces are appended directly to the page: header literal, head,
        ' body-opening literal, form, footer literal. The closing body and html tags therefore
        ' render after the form.
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(header)
        head = __BuildControl__control3()
        parser.AddParsedSubObject(head)
        body = __BuildControl__control7()
        parser.AddParsedSubObject(body)
        form = __BuildControlform1()
        parser.AddParsedSubObject(form)
        footer = __BuildControl__control15()
        parser.AddParsedSubObject(footer)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode>
    Protected Overrides Sub FrameworkInitialize()
        ' The base initialization runs first, then the tree is built, then the shared dependencies
        ' are attached; the dependencies only exist because the constructor ran before this.
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode>
    Public Overrides Function GetTypeHashCode() As Integer
        ' Fixed value identifying this page type to the runtime; it must stay constant for the
        ' type.
        Return 1395233054
    End Function

    <System.Diagnostics.DebuggerNonUserCode>
    Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
        ' Adds nothing to the base behaviour; the request is handled entirely by the inherited
        ' pipeline.
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace

''' <summary>
''' Holds two independent name/value lists, Params and Skips. Both must be assigned before any
''' method is called, since every method calls Find on them directly.
''' </summary>
Public Class OBSOLETE______________AprParams

    Public Class Param
        Public Property Name As String
        Public Property Value As String
    End Class

    ''' <summary>
    ''' Same shape as Param but kept in its own list, so updates to one never affect the other.
    ''' </summary>
    Public Class Skip
        Public Property Name As String
        Public Property Value As String
    End Class

    Public Property Params As List(Of Param)
    Public Property Skips As List(Of Skip)

    Public Function GetParamValue(paramName As String) As String
        ' Find returns the first match, so with duplicate names only the earliest entry is ever
        ' read.
        Dim param = Params.Find(Function (x) StringsEqual(x.Name, paramName))
        If param IsNot Nothing
            Return param.Value
        End If
        ' A missing name yields an empty string, which callers cannot tell apart from a parameter
        ' stored with an empty value.
        Return ""
    End Function
    Public Function ParamValueIsTrue(paramName As String) As Boolean
        Dim param = Params.Find(Function (x) StringsEqual(x.Name, paramName))
        If param IsNot Nothing
            ' "1" is compared exactly while "true" goes through StringsEqual. Or evaluates both
            ' sides every time. A value of "1" gives True, "0" or "yes" gives False, and a missing
            ' name also gives False.
            Return param.Value = "1" Or StringsEqual(param.Value, "true")
        End If
        Return False
    End Function
    ''' <summary>
    ''' Only updates an existing entry: an unknown name is silently ignored and no entry is added.
    ''' </summary>
    Public Sub SetParamValue(paramName As String, value As String)
        Dim param = Params.Find(Function (x) StringsEqual(x.Name, paramName))
        If param IsNot Nothing
            param.Value = value
        End If
    End Sub
    ''' <summary>
    ''' Updates the first Skip with a matching name. If none exists, a new one is appended only when
    ''' forceAdd is True; otherwise the call has no effect.
    ''' </summary>
    Public Sub SetSkipValue(paramName As String, value As String, forceAdd As Boolean)
        Dim skip = Skips.Find(Function (x) StringsEqual(x.Name, paramName))
        If skip IsNot Nothing
            skip.Value = value
        Else
            ' Without forceAdd an absent name leaves Skips unchanged, so calling SetSkipValue with
            ' False twice for a new name still adds nothing.
            If forceAdd
                Skips.Add(New Skip() With {.Name = paramName, .Value = value})
            End If
        End If
    End Sub

End Class
