' Stand-in for Telerik UI for ASP.NET AJAX's RadEditor: the HTML content is edited as source in a text area;
' it is posted URI-encoded in a hidden field named after the control (so that request validation lets it
' through) and read back into Content. Tool groups and modules are kept as values.
Imports System.Collections.ObjectModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class EditorTool
    Public Sub New()
    End Sub
    Public Sub New(name As String)
        Me.Name = name
    End Sub
    Public Property Name As String = ""
End Class

Public Class EditorToolGroup
    Public ReadOnly Property Tools As New List(Of EditorTool)
End Class

Public Class EditorToolGroupCollection
    Inherits Collection(Of EditorToolGroup)
End Class

Public Class EditorModule
    Public Property Name As String = ""
End Class

Public Class EditorModuleCollection
    Inherits Collection(Of EditorModule)
End Class

Public Class RadEditor
    Inherits RadWebControl

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Public Property Content As String
        Get
            Return If(CStr(ViewState("Content")), "")
        End Get
        Set(value As String)
            ViewState("Content") = value
        End Set
    End Property

    ''' <summary>
    ''' ContentFilters and EditModes are only stored here, and Content is read back exactly as
    ''' posted. Telerik's editor runs the chosen content filters over the content and offers design,
    ''' HTML and preview modes.
    ''' </summary>
    Public Property ContentFilters As EditorFilters = EditorFilters.Default
    Public Property EditModes As EditModes = EditModes.All
    Public Property EnableResize As Boolean = True
    Public Property Skin As String = "Default"
    Public ReadOnly Property Modules As New EditorModuleCollection
    Public ReadOnly Property Tools As New EditorToolGroupCollection

    Protected Overrides Function LoadPostedValue(posted As String) As Boolean
        Content = Uri.UnescapeDataString(posted)
        Return False
    End Function

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, ("RadEditor RadEditor_" & Skin & " " & CssClass).Trim())
        If Not Width.IsEmpty Then writer.AddStyleAttribute(HtmlTextWriterStyle.Width, Width.ToString())
    End Sub

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        Dim hiddenId As String = ClientID & "_contentHiddenTextarea"
        Dim sync As String = "document.getElementById('" & hiddenId & "').value = encodeURIComponent(this.value);"
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_contentArea")
        writer.AddAttribute("oninput", sync)
        writer.AddAttribute(HtmlTextWriterAttribute.Onchange, sync)
        writer.AddStyleAttribute(HtmlTextWriterStyle.Width, "100%")
        If Not Height.IsEmpty Then writer.AddStyleAttribute(HtmlTextWriterStyle.Height, Height.ToString())
        If Not EnableResize Then writer.AddStyleAttribute("resize", "none")
        writer.RenderBeginTag(HtmlTextWriterTag.Textarea)
        writer.Write(HttpUtility.HtmlEncode(Content))
        writer.RenderEndTag()
        writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden")
        writer.AddAttribute(HtmlTextWriterAttribute.Id, hiddenId)
        writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        writer.AddAttribute(HtmlTextWriterAttribute.Value, Uri.EscapeDataString(Content))
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()
    End Sub
End Class
