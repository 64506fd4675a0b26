' Builds the page at ~/editor/phone_params/params.aspx on top of the editor_phone_params_params
' code-behind class. The first instance records the page's file dependencies in shared fields.
' FrameworkInitialize then sets the popup master page, registers a template for the cph_01 content
' placeholder and attaches those dependencies. When that template runs it adds, in order, a line
' break, the hid_SchemeGUID hidden field, an opening table, the rGrid RadGrid and the closing
' table markup, so the grid sits inside a single table cell.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_phone_params_params_aspx
        Inherits Global.editor_phone_params_params

        ''' <summary>
        ''' Shared by all instances, so the dependency list is built by whichever instance is
        ''' constructed first and then reused by every later request.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/editor/phone_params/params.aspx"
            If Not __initialized Then
                ' Declaring dependencies(3) gives four elements, indexes 0 to 3: the page markup,
                ' the master page and the code file of each.
                Dim dependencies(3) As String
                dependencies(0) = "~/editor/phone_params/params.aspx"
                dependencies(1) = "~/editor/builder/mp_popup.master"
                dependencies(2) = "~/editor/builder/mp_popup.master.vb"
                dependencies(3) = "~/editor/phone_params/params.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' This is set on every construction, not only the first, and the value is in seconds.
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                ' Returning False turns off name-based event wiring; the code-behind attaches its
                ' handlers through Handles clauses instead.
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf)
            ctrl.TemplateControl = Me
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_SchemeGUID() As HiddenField
            Dim ctrl As New HiddenField()
            ' The code-behind field is assigned before the control is returned, so Page_Load and
            ' ItemCommand can read hid_SchemeGUID.Value.
            hid_SchemeGUID = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hid_SchemeGUID"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "<table cellpadding=""0"" cellspacing=""0"" class=""holderContent"">" & vbCrLf & "    <tr>" & vbCrLf & "        <td>")
            ctrl.TemplateControl = Me
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlrGrid() As Global.Telerik.Web.UI.RadGrid
            Dim ctrl As New Global.Telerik.Web.UI.RadGrid()
            ' This fills the code-behind's rGrid field, which its Handles clauses and event
            ' handlers rely on, and applies the page theme's skin to the grid.
            rGrid = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "rGrid"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "    </tr>" & vbCrLf & "</table>" & vbCrLf)
            ctrl.TemplateControl = Me
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(__ctrl As Control)
            Dim literal2 As LiteralControl = __BuildControl__control2()
            Dim hidden As HiddenField
            Dim literal3 As LiteralControl
            Dim grid As Global.Telerik.Web.UI.RadGrid
            Dim literal4 As LiteralControl
            ' The order of the AddParsedSubObject calls is the render order: the markup from
            ' control3 and control4 must bracket the grid to form its table cell.
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal2)
            hidden = __BuildControlhid_SchemeGUID()
            parser.AddParsedSubObject(hidden)
            literal3 = __BuildControl__control3()
            parser.AddParsedSubObject(literal3)
            grid = __BuildControlrGrid()
            parser.AddParsedSubObject(grid)
            literal4 = __BuildControl__control4()
            parser.AddParsedSubObject(literal4)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(__ctrl As editor_phone_params_params_aspx)
            ' The master page must be chosen here, before PreInit ends, because ASP.NET rejects a
            ' change after that.
            __ctrl.MasterPageFile = "~/editor/builder/mp_popup.master"
            InitializeCulture()
            ' The content is not built at this point; the delegate runs only when the master's
            ' cph_01 placeholder instantiates the template, and until then hid_SchemeGUID and
            ' rGrid are Nothing.
            AddContentTemplate("cph_01", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            ' This uses the list built in the constructor, which has always run before
            ' FrameworkInitialize.
            AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1805053573
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As Global.System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class

End Namespace
