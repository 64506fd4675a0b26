' Builds the settings page's control tree in code and places a style block, a hidden field and a
' database-connection panel into the "cph_01" content placeholder of the editor master page. The
' constructor builds the page's file-dependency list once per application domain and keeps it in
' shared fields; FrameworkInitialize then builds the tree and registers those dependencies. The
' panel holds a type drop-down, a stack of MySQL label and textbox pairs, text-only panels for
' MS-SQL, SQLite and OleDB, and two action divs. Each server control is also stored in a field of
' the base type editor_system_settings, which is how other code reaches it. Literal whitespace
' controls between elements reproduce the layout of the rendered markup.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class editor_system_settings_aspx
        Inherits Global.editor_system_settings
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by every instance, so the dependency list is built only by the first page
        ''' constructed; later instances reuse fileDependencies as it stands.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Holds the opaque result of GetWrappedFileDependencies and is passed unchanged to
        ''' AddWrappedFileDependencies in FrameworkInitialize.
        ''' </summary>
        Private Shared fileDependencies As Object

        Public Sub New()
            AppRelativeVirtualPath = "~/editor/system/settings.aspx"
            If Not initialized Then
                ' VB array bounds are inclusive, so dependencies(3) has four slots, 0 through 3,
                ' one for each path below.
                Dim dependencies(3) As String
                dependencies(0) = "~/editor/system/settings.aspx"
                dependencies(1) = "~/editor/builder/mp_editor.master"
                dependencies(2) = "~/editor/builder/mp_editor.master.vb"
                dependencies(3) = "~/editor/system/settings.aspx.vb"
                ' The page itself, its master page and both code files are listed, so a change to
                ' any of the four is tracked as a dependency of this page.
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' This runs on every construction, not only the first. ScriptTimeout is measured in
            ' seconds.
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                ' With this set to False, handlers are not wired up by method name, so any page
                ' event handlers must be attached explicitly.
                Return False
            End Get
        End Property

        Private Function BuildStyleLiteral() As LiteralControl
            Dim text As String = vbCrLf & vbCrLf &
                "    <style type=""text/css"">" & vbCrLf &
                "        .bg_database { background:url(../../skins/default/dev/bg_db.png) 50% 50px no-repeat; }" & vbCrLf &
                "        .div_setting_group { display:inline-block; min-width:300px; margin:20px; padding:20px 20px 0 20px; border:solid 1px dodgerblue; -webkit-border-radius:7px; -moz-border-radius:7px; border-radius:7px;  }" & vbCrLf &
                "        .div_db_connection_action       { margin:0 -20px; }" & vbCrLf &
                "        .div_db_connection_button       { padding:10px; text-align:center; cursor:pointer; }" & vbCrLf &
                "        .div_db_connection_check        { background:lightgreen; }" & vbCrLf &
                "        .div_db_connection_check:hover  { background:mediumseagreen; color:white; }" & vbCrLf &
                "        .div_db_connection_save         { background:dodgerblue; }" & vbCrLf &
                "        .div_db_connection_save:hover   { background:steelblue; color:white; }" & vbCrLf &
                "        .div_db_connection_button_disabled, .div_db_connection_button_disabled:hover { color:gray; background:darkgray; cursor:not-allowed; }" & vbCrLf &
                "    </style>" & vbCrLf & vbCrLf &
                "    "
            Dim literal As New LiteralControl(text)
            ' Setting TemplateControl ties the literal to this page as its owning template.
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function BuildHiddenField() As HiddenField
            Dim hidden As New HiddenField()
            ' The field is assigned before the ID is set, so the base class sees the same instance
            ' that gets added to the tree.
            hid_db_connectoion_types = hidden
            hidden.TemplateControl = Me
            hidden.ID = "hid_db_connectoion_types"
            Return hidden
        End Function

        Private Function BuildSkinnedLabel(id As String) As Label
            Dim lbl As New Label()
            ' The skin from the page's style sheet theme is applied before the ID is set, and
            ' properties set later in code take precedence over it.
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = id
            Return lbl
        End Function

        Private Function BuildSkinnedTextBox(id As String) As TextBox
            Dim tbox As New TextBox()
            tbox.ApplyStyleSheetSkin(Me)
            tbox.ID = id
            Return tbox
        End Function

        Private Function BuildTypesDiv() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            div_db_connectoion_types = div
            div.ID = "div_db_connectoion_types"
            ' AddParsedSubObject appends children in call order, and that order is the render
            ' order of the div's contents.
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            lbl_db_connectoion_types = BuildSkinnedLabel("lbl_db_connectoion_types")
            parser.AddParsedSubObject(lbl_db_connectoion_types)
            Dim dropDown As New DropDownList()
            dd_db_connectoion_types = dropDown
            dropDown.ApplyStyleSheetSkin(Me)
            dropDown.ID = "dd_db_connectoion_types"
            parser.AddParsedSubObject(dropDown)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Return div
        End Function

        Private Function BuildMySqlDiv() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            div_db_connection_mysql = div
            div.ID = "div_db_connection_mysql"
            Dim parser As IParserAccessor = div
            ' Closes one paragraph and opens the next. With six fields the sequence is one opening
            ' "<p>", five of these breaks and one final "</p>", so each label, "<br />" and
            ' textbox group gets its own paragraph.
            Dim paragraphBreak As String = "</p>" & vbCrLf & "            <p>"

            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <p>"))
            lbl_db_connection_mysql_host = BuildSkinnedLabel("lbl_db_connection_mysql_host")
            parser.AddParsedSubObject(lbl_db_connection_mysql_host)
            parser.AddParsedSubObject(New LiteralControl("<br />"))
            tbox_db_connection_mysql_host = BuildSkinnedTextBox("tbox_db_connection_mysql_host")
            parser.AddParsedSubObject(tbox_db_connection_mysql_host)

            parser.AddParsedSubObject(New LiteralControl(paragraphBreak))
            lbl_db_connection_mysql_port = BuildSkinnedLabel("lbl_db_connection_mysql_port")
            parser.AddParsedSubObject(lbl_db_connection_mysql_port)
            parser.AddParsedSubObject(New LiteralControl("<br />"))
            tbox_db_connection_mysql_port = BuildSkinnedTextBox("tbox_db_connection_mysql_port")
            parser.AddParsedSubObject(tbox_db_connection_mysql_port)

            parser.AddParsedSubObject(New LiteralControl(paragraphBreak))
            lbl_db_connection_mysql_database = BuildSkinnedLabel("lbl_db_connection_mysql_database")
            parser.AddParsedSubObject(lbl_db_connection_mysql_database)
            parser.AddParsedSubObject(New LiteralControl("<br />"))
            tbox_db_connection_mysql_database = BuildSkinnedTextBox("tbox_db_connection_mysql_database")
            parser.AddParsedSubObject(tbox_db_connection_mysql_database)

            parser.AddParsedSubObject(New LiteralControl(paragraphBreak))
            lbl_db_connection_mysql_user = BuildSkinnedLabel("lbl_db_connection_mysql_user")
            parser.AddParsedSubObject(lbl_db_connection_mysql_user)
            parser.AddParsedSubObject(New LiteralControl("<br />"))
            tbox_db_connection_mysql_user = BuildSkinnedTextBox("tbox_db_connection_mysql_user")
            parser.AddParsedSubObject(tbox_db_connection_mysql_user)

            parser.AddParsedSubObject(New LiteralControl(paragraphBreak))
            lbl_db_connection_mysql_password = BuildSkinnedLabel("lbl_db_connection_mysql_password")
            parser.AddParsedSubObject(lbl_db_connection_mysql_password)
            parser.AddParsedSubObject(New LiteralControl("<br />"))
            tbox_db_connection_mysql_password = BuildSkinnedTextBox("tbox_db_connection_mysql_password")
            parser.AddParsedSubObject(tbox_db_connection_mysql_password)

            parser.AddParsedSubObject(New LiteralControl(paragraphBreak))
            lbl_db_connection_mysql_timeout = BuildSkinnedLabel("lbl_db_connection_mysql_timeout")
            parser.AddParsedSubObject(lbl_db_connection_mysql_timeout)
            parser.AddParsedSubObject(New LiteralControl("<br />"))
            tbox_db_connection_mysql_timeout = BuildSkinnedTextBox("tbox_db_connection_mysql_timeout")
            parser.AddParsedSubObject(tbox_db_connection_mysql_timeout)

            ' Closes the last paragraph, which was opened by the break before the timeout field.
            parser.AddParsedSubObject(New LiteralControl("</p>" & vbCrLf & vbCrLf & "        "))
            Return div
        End Function

        ''' <summary>
        ''' Creates a div whose only child is a literal holding the given text. The caller stores
        ''' the result in its field.
        ''' </summary>
        Private Function BuildTextDiv(id As String, text As String) As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            div.ID = id
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(text))
            Return div
        End Function

        ''' <summary>
        ''' The div is given an ID and a class attribute but no children.
        ''' </summary>
        Private Function BuildButtonDiv(id As String, cssClass As String) As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            div.ID = id
            ' The class is written through IAttributeAccessor, so it is emitted as a plain HTML
            ' attribute on the generic control.
            DirectCast(div, IAttributeAccessor).SetAttribute("class", cssClass)
            Return div
        End Function

        Private Function BuildActionDiv() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            div_db_connection_action = div
            div.ID = "div_db_connection_action"
            DirectCast(div, IAttributeAccessor).SetAttribute("class", "div_db_connection_action")
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            ' Each action div combines the shared div_db_connection_button class with its own
            ' class, which matches the colour and hover rules in the style literal.
            div_db_connection_check = BuildButtonDiv("div_db_connection_check", "div_db_connection_button div_db_connection_check")
            parser.AddParsedSubObject(div_db_connection_check)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            div_db_connection_save = BuildButtonDiv("div_db_connection_save", "div_db_connection_button div_db_connection_save")
            parser.AddParsedSubObject(div_db_connection_save)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Return div
        End Function

        Private Function BuildConnectionDiv() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            div_db_connection = div
            ' Among the controls in the panel, only the outer div gets TemplateControl set here;
            ' the nested controls are created without it.
            div.TemplateControl = Me
            div.ID = "div_db_connection"
            DirectCast(div, IAttributeAccessor).SetAttribute("class", "div_setting_group bg_database")
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "        "))
            ' The nested builders run inline at this point. Their field assignments therefore
            ' happen in the same order as their positions in the panel.
            parser.AddParsedSubObject(BuildTypesDiv())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "        "))
            parser.AddParsedSubObject(BuildMySqlDiv())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        " & vbCrLf & "        "))
            div_db_connection_mssql = BuildTextDiv("div_db_connection_mssql", "MS-SQL")
            parser.AddParsedSubObject(div_db_connection_mssql)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            div_db_connection_sqlite = BuildTextDiv("div_db_connection_sqlite", "SQLite")
            parser.AddParsedSubObject(div_db_connection_sqlite)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            div_db_connection_oledb = BuildTextDiv("div_db_connection_oledb", "OleDB")
            parser.AddParsedSubObject(div_db_connection_oledb)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "        "))
            parser.AddParsedSubObject(BuildActionDiv())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "    "))
            Return div
        End Function

        ''' <summary>
        ''' Passed to CompiledTemplateBuilder, which calls it when the master page instantiates the
        ''' content template, with the placeholder's container as the target.
        ''' </summary>
        Private Sub BuildContent(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(BuildStyleLiteral())
            parser.AddParsedSubObject(BuildHiddenField())
            Dim spacing As New LiteralControl(vbCrLf & vbCrLf & "    ")
            spacing.TemplateControl = Me
            parser.AddParsedSubObject(spacing)
            parser.AddParsedSubObject(BuildConnectionDiv())
            Dim closing As New LiteralControl(vbCrLf & vbCrLf)
            closing.TemplateControl = Me
            parser.AddParsedSubObject(closing)
        End Sub

        Private Sub BuildControlTree(target As editor_system_settings_aspx)
            ' Both the title and the master page are set on the target during FrameworkInitialize.
            ' MasterPageFile can only be changed before or during PreInit, and this is early
            ' enough.
            target.Title = ""
            target.MasterPageFile = "~/editor/builder/mp_editor.master"
            InitializeCulture()
            ' The key "cph_01" must match a ContentPlaceHolder ID in the master page, otherwise
            ' the content has nowhere to go.
            AddContentTemplate("cph_01", New CompiledTemplateBuilder(AddressOf BuildContent))
            Dim parser As IParserAccessor = target
            ' A page with a master page may only hold content templates and whitespace at its top
            ' level, so only a whitespace literal is added directly to it.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            ' Base initialization runs first, and only after it does the tree get built.
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            ' Registers the shared dependency list captured by the first constructor call.
            AddWrappedFileDependencies(fileDependencies)
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed constant that does not depend on any instance state.
            Return 561309134
        End Function

        Public Overrides Sub ProcessRequest(context As HttpContext)
            ' Delegates the whole request lifecycle to the base page.
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
