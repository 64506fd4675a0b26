' Builds the control tree for the error-parameters editor page at run time. The constructor
' records the page's file dependencies once, guarded by a shared flag, and sets the script timeout
' on every instance. FrameworkInitialize then runs the base setup, builds the tree and attaches
' those dependencies, in that order. The tree names the master page and registers a content
' template for placeholder "cph_01". That template wraps a RadGrid named rGrid in an HTML table.
' The grid's behaviour comes from the inherited code-behind, whose handlers attach through the
' rGrid field.
Imports System.Web.UI

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class editor_phone_params_errorparams_aspx
        Inherits Global.editor_phone_params_errorParams

        ''' <summary>
        ''' Shared across all instances, so the dependency list below is built on the first
        ''' construction only and reused afterwards.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/phone_params/errorParams.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/editor/phone_params/errorParams.aspx"
                dependencies(1) = "~/editor/builder/mp_editor.master"
                dependencies(2) = "~/editor/builder/mp_editor.master.vb"
                dependencies(3) = "~/editor/phone_params/errorParams.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' Runs on every construction, not only the first, so each request gets this timeout
            ' (the property is measured in seconds).
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False stops Page_ methods from being wired up by name. The code-behind
        ''' attaches its handlers with Handles clauses instead.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode>
        Private Function __BuildControl__control2() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "    <table cellpadding=""0"" cellspacing=""0"" class=""holderContent"">" & vbCrLf & "        <tr>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Private Function __BuildControlrGrid() As Telerik.Web.UI.RadGrid
            Dim grid As New Telerik.Web.UI.RadGrid()
            ' Assigning the WithEvents field hooks up the code-behind's rGrid handlers. It happens
            ' before the grid joins the tree, so rGrid_Init is already attached when the grid's
            ' Init event fires.
            rGrid = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "rGrid"
            Return grid
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl("</td>" & vbCrLf & "        </tr>" & vbCrLf & "    </table>" & vbCrLf & vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' The order of the three adds matters. It puts the grid between the opening table markup
        ''' and the closing tags, so the grid renders inside the single table cell.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim literalStart As LiteralControl = __BuildControl__control2()
            Dim grid As Telerik.Web.UI.RadGrid
            Dim literalEnd As LiteralControl
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literalStart)
            grid = __BuildControlrGrid()
            parser.AddParsedSubObject(grid)
            literalEnd = __BuildControl__control3()
            parser.AddParsedSubObject(literalEnd)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Private Sub __BuildControlTree(ByVal __ctrl As editor_phone_params_errorparams_aspx)
            __ctrl.MasterPageFile = "~/editor/builder/mp_editor.master"
            InitializeCulture()
            ' The master page's "cph_01" placeholder calls __BuildControlContent1 with its
            ' container, so the table and grid render there rather than in the page's own
            ' children.
            AddContentTemplate("cph_01", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Dim parser As IParserAccessor = __ctrl
            ' The page's own child collection gets only whitespace; everything visible arrives
            ' through the content template above.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            ' The base setup must run first. The tree and the wrapped dependencies are then added
            ' on top of it.
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 778408110
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
