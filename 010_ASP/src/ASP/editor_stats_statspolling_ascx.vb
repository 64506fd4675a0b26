Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' The class the markup ~/editor/stats/statsPolling.ascx compiles to; the control fields it assigns are
    ''' declared in the code-behind's designer part.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_stats_statspolling_ascx
        Inherits Global.editor_stats_statsPolling

        ''' <summary>
        ''' Records the app-relative path of the markup this class stands for; the page framework
        ''' uses it as the control's virtual path.
        ''' </summary>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/stats/statsPolling.ascx"
        End Sub

        ''' <summary>
        ''' With False, handlers are not wired to lifecycle events by their names, so a handler in
        ''' editor_stats_statsPolling runs only if it is hooked up explicitly, for example with a
        ''' Handles clause.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Static markup between server controls is added as literal controls owned by this
        ''' control.
        ''' </summary>
        Private Function BuildLiteral(text As String) As LiteralControl
            Dim literal As New LiteralControl(text)
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function BuildControlHidden(id As String) As HiddenField
            Dim ctrl As New HiddenField()
            ctrl.TemplateControl = Me
            ctrl.ID = id
            Return ctrl
        End Function

        Private Function BuildControlDiv(id As String, style As String) As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            ctrl.TemplateControl = Me
            ctrl.ID = id
            ' An empty style writes no style attribute at all, which div_grid relies on.
            If style <> "" Then CType(ctrl, IAttributeAccessor).SetAttribute("style", style)
            Return ctrl
        End Function

        ''' <summary>
        ''' Labels take the page theme's skin for their type; hidden fields and divs are given none.
        ''' </summary>
        Private Function BuildControlLabel(id As String) As Label
            Dim ctrl As New Label()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = id
            Return ctrl
        End Function

        ''' <summary>
        ''' Children render in the order they are added, so literals and server controls alternate
        ''' here exactly as the HTML should come out; moving a call moves that piece of the page.
        ''' Each field is set before it is added, so base-class code finds it when it runs.
        ''' </summary>
        Private Sub BuildControlTree(ctrl As editor_stats_statspolling_ascx)
            Dim parser As IParserAccessor = ctrl
            ' The ../../ stylesheet paths resolve against the browser's URL of the hosting page,
            ' not against this control's folder.
            parser.AddParsedSubObject(BuildLiteral(vbCrLf & vbCrLf &
                "<link href=""../../skins/kendo/kendo.dataviz.min.css"" rel=""stylesheet"" />" & vbCrLf &
                "<link href=""../../skins/kendo/kendo.dataviz.default.min.css"" rel=""stylesheet"" />" & vbCrLf & vbCrLf))
            hid_schemeGUID = BuildControlHidden("hid_schemeGUID")
            parser.AddParsedSubObject(hid_schemeGUID)
            parser.AddParsedSubObject(BuildLiteral(vbCrLf))
            hid_period = BuildControlHidden("hid_period")
            parser.AddParsedSubObject(hid_period)
            parser.AddParsedSubObject(BuildLiteral(vbCrLf))
            div_stats = BuildControlDiv("div_stats", "width:90%; height:400px; margin:0 auto;")
            parser.AddParsedSubObject(div_stats)
            parser.AddParsedSubObject(BuildLiteral(vbCrLf & "<div>" & vbCrLf & "    <div>" & vbCrLf & "        "))
            lbl_maxLicenses = BuildControlLabel("lbl_maxLicenses")
            parser.AddParsedSubObject(lbl_maxLicenses)
            val_maxLicenses = BuildControlLabel("val_maxLicenses")
            parser.AddParsedSubObject(val_maxLicenses)
            parser.AddParsedSubObject(BuildLiteral(vbCrLf & "        <br />" & vbCrLf & "        "))
            lbl_period = BuildControlLabel("lbl_period")
            parser.AddParsedSubObject(lbl_period)
            parser.AddParsedSubObject(BuildLiteral(vbCrLf & "        "))
            ' The radio list, and the image button below, are built inline with the same steps the
            ' helpers take: field, template control, skin, ID.
            Dim radio As New RadioButtonList()
            rad_period = radio
            radio.TemplateControl = Me
            radio.ApplyStyleSheetSkin(Me.Page)
            radio.ID = "rad_period"
            parser.AddParsedSubObject(radio)
            parser.AddParsedSubObject(BuildLiteral(vbCrLf & "    </div>" & vbCrLf & "    <div>" & vbCrLf & "        "))
            div_grid = BuildControlDiv("div_grid", "")
            parser.AddParsedSubObject(div_grid)
            parser.AddParsedSubObject(BuildLiteral(vbCrLf & "    </div>" & vbCrLf & "    <div>" & vbCrLf & "        "))
            Dim button As New ImageButton()
            btn_export = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "btn_export"
            parser.AddParsedSubObject(button)
            parser.AddParsedSubObject(BuildLiteral(vbCrLf & "    </div>" & vbCrLf & "</div>" & vbCrLf))
        End Sub

        ''' <summary>
        ''' The base setup runs first and the child tree is built right after it. This sets the
        ''' fields before the base class's lifecycle handlers can touch them.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
        End Sub
    End Class
End Namespace
