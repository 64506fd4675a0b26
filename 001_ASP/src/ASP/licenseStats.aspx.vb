' Builds the server-side control tree for the license statistics page. The controls are two hidden
' date fields, a range-slider div, a div holding a Telerik combo box, and a sized stats div, all
' placed in the master page's cph_01 placeholder. FrameworkInitialize calls BuildControlTree,
' which sets the master page and registers BuildControlContent1 as the template for that
' placeholder. The template calls each Build function in turn, with whitespace literals between
' the controls. Each BuildControl_ function also stores its control in the matching field of the
' base class, so the page's own code can reach it.
Imports AutoprovLibs.v2
Imports AutoprovLibs.v2.Enums
Imports HelpersObnorelTelerik

Namespace ASP
  <System.Runtime.CompilerServices.CompilerGlobalScope()>
  Public Class editor_licensing_licensestats_aspx
    Inherits Global.editor_licensing_licenseStats

    ''' <summary>
    ''' Shared by every instance, so the dependency list below is wrapped only by the first
    ''' constructor that sees it False.
    ''' </summary>
    Private Shared pInitialized As Boolean
    ''' <summary>
    ''' Wrapped dependency list shared by all instances and attached to each page in
    ''' FrameworkInitialize.
    ''' </summary>
    Private Shared pFileDependencies As Object

    Public Sub New()
      Me.AppRelativeVirtualPath = "~/editor/licensing/licenseStats.aspx"
      If Not pInitialized Then
        ' In VB a bound of 3 gives four slots, 0 through 3: the page, the master page and their
        ' two code files.
        Dim dependencies(3) As String
        dependencies(0) = "~/editor/licensing/licenseStats.aspx"
        dependencies(1) = "~/editor/builder/mp_popup.master"
        dependencies(2) = "~/editor/builder/mp_popup.master.vb"
        dependencies(3) = "~/editor/licensing/licenseStats.aspx.vb"
        pFileDependencies = GetWrappedFileDependencies(dependencies)
        pInitialized = True
      End If
      ' ScriptTimeout is in seconds and is set again on every construction, not only on the first.
      Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' False means handlers are not wired by method name, so the page's event handlers must use
    ''' Handles clauses.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
      Get
        Return False
      End Get
    End Property

    Private Function BuildLiteral1() As System.Web.UI.LiteralControl
      Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
      literal.TemplateControl = Me
      Return literal
    End Function

    ''' <summary>
    ''' The new field is assigned to the inherited hid_dateStart before its ID is set, so the page's
    ''' code sees the same instance that gets rendered.
    ''' </summary>
    Private Function BuildControl_hid_dateStart() As System.Web.UI.WebControls.HiddenField
      Dim field As New System.Web.UI.WebControls.HiddenField()
      hid_dateStart = field
      field.TemplateControl = Me
      field.ID = "hid_dateStart"
      Return field
    End Function

    Private Function BuildLiteral2() As System.Web.UI.LiteralControl
      Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
      literal.TemplateControl = Me
      Return literal
    End Function

    Private Function BuildControl_hid_dateEnd() As System.Web.UI.WebControls.HiddenField
      Dim field As New System.Web.UI.WebControls.HiddenField()
      hid_dateEnd = field
      field.TemplateControl = Me
      field.ID = "hid_dateEnd"
      Return field
    End Function

    Private Function BuildLiteral3() As System.Web.UI.LiteralControl
      Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
      literal.TemplateControl = Me
      Return literal
    End Function

    Private Function BuildControl_div_rangeSlider() As System.Web.UI.HtmlControls.HtmlGenericControl
      Dim div As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
      div_rangeSlider = div
      div.TemplateControl = Me
      div.ID = "div_rangeSlider"
      ' The CSS class is set as a raw attribute through IAttributeAccessor, so it is emitted
      ' exactly as given.
      CType(div, System.Web.UI.IAttributeAccessor).SetAttribute("class", "div_rangeSlider")
      Return div
    End Function

    Private Function BuildLiteral4() As System.Web.UI.LiteralControl
      Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
      literal.TemplateControl = Me
      Return literal
    End Function

    ''' <summary>
    ''' Unlike the other literals, this one and BuildLiteral6 get no TemplateControl; both become
    ''' children of div_schemes rather than of the content container.
    ''' </summary>
    Private Function BuildLiteral5() As System.Web.UI.LiteralControl
      Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "        ")
      Return literal
    End Function

    Private Function BuildControl_cmb_schemes() As Telerik.Web.UI.RadComboBox
      Dim combo As New Telerik.Web.UI.RadComboBox()
      cmb_schemes = combo
      ' Applies the page theme's stylesheet skin to the combo before any other property is set.
      combo.ApplyStyleSheetSkin(Me)
      combo.ID = "cmb_schemes"
      Return combo
    End Function

    Private Function BuildLiteral6() As System.Web.UI.LiteralControl
      Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
      Return literal
    End Function

    Private Function BuildControl_div_schemes() As System.Web.UI.HtmlControls.HtmlGenericControl
      Dim div As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
      div_schemes = div
      div.TemplateControl = Me
      div.ID = "div_schemes"
      CType(div, System.Web.UI.IAttributeAccessor).SetAttribute("class", "div_schemes clearfix")
      ' The children are added in order (whitespace, combo, whitespace), and that order is the
      ' order they render inside the div.
      Dim parser As System.Web.UI.IParserAccessor = div
      parser.AddParsedSubObject(BuildLiteral5())
      parser.AddParsedSubObject(BuildControl_cmb_schemes())
      parser.AddParsedSubObject(BuildLiteral6())
      Return div
    End Function

    Private Function BuildLiteral7() As System.Web.UI.LiteralControl
      Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
      literal.TemplateControl = Me
      Return literal
    End Function

    Private Function BuildControl_div_stats() As System.Web.UI.HtmlControls.HtmlGenericControl
      Dim div As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
      div_stats = div
      div.TemplateControl = Me
      div.ID = "div_stats"
      ' The inline style fixes the stats area at 90% width and 800px height, centered.
      CType(div, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width:90%; height:800px; margin:0 auto;")
      Return div
    End Function

    Private Function BuildLiteral8() As System.Web.UI.LiteralControl
      Dim literal As New System.Web.UI.LiteralControl(vbCrLf)
      literal.TemplateControl = Me
      Return literal
    End Function

    ''' <summary>
    ''' Called with the cph_01 placeholder container; the order of AddParsedSubObject calls sets the
    ''' render order of the page content.
    ''' </summary>
    Private Sub BuildControlContent1(ByVal container As System.Web.UI.Control)
      Dim parser As System.Web.UI.IParserAccessor = container
      parser.AddParsedSubObject(BuildLiteral1())
      parser.AddParsedSubObject(BuildControl_hid_dateStart())
      parser.AddParsedSubObject(BuildLiteral2())
      parser.AddParsedSubObject(BuildControl_hid_dateEnd())
      parser.AddParsedSubObject(BuildLiteral3())
      parser.AddParsedSubObject(BuildControl_div_rangeSlider())
      parser.AddParsedSubObject(BuildLiteral4())
      parser.AddParsedSubObject(BuildControl_div_schemes())
      parser.AddParsedSubObject(BuildLiteral7())
      parser.AddParsedSubObject(BuildControl_div_stats())
      parser.AddParsedSubObject(BuildLiteral8())
    End Sub

    Private Sub BuildControlTree(ByVal page As editor_licensing_licensestats_aspx)
      page.Title = ""
      page.MasterPageFile = "~/editor/builder/mp_popup.master"
      ' Culture is set up before the content template is registered and before any child control
      ' is created.
      InitializeCulture()
      ' The template is stored rather than run here, and it is instantiated later into the master
      ' page's placeholder.
      AddContentTemplate("cph_01", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildControlContent1)))
      Dim parser As System.Web.UI.IParserAccessor = page
      parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf))
    End Sub

    Protected Overrides Sub FrameworkInitialize()
      MyBase.FrameworkInitialize()
      ' The control tree must exist before dependencies are attached and before the page lifecycle
      ' begins.
      BuildControlTree(Me)
      AddWrappedFileDependencies(pFileDependencies)
    End Sub

    Public Overrides Function GetTypeHashCode() As Integer
      Return -468815853
    End Function

    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
      MyBase.ProcessRequest(context)
    End Sub

  End Class
End Namespace
