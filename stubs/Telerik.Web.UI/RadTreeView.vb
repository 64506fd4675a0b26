' Stand-in for Telerik UI for ASP.NET AJAX's RadTreeView: nested lists that expand and collapse on the client;
' a node click calls OnClientNodeClicking(sender, args) with args.get_node() (get_value, set_value,
' get_attributes().getAttribute); $find(id).findNodeByAttribute finds a node by a custom attribute.
Imports System.Collections.ObjectModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml

Public Class RadTreeNode
    Inherits ControlItem

    Private ReadOnly _attributes As New AttributeCollection(New StateBag(True))

    Public Sub New(text As String)
        Me.Text = text
    End Sub

    Public Property Expanded As Boolean
    Public ReadOnly Property Nodes As New RadTreeNodeCollection
    ''' <summary>Custom attributes the client reads with get_attributes().getAttribute(name).</summary>
    Public ReadOnly Property Attributes As AttributeCollection
        Get
            Return _attributes
        End Get
    End Property
End Class

Public Class RadTreeNodeCollection
    Inherits Collection(Of RadTreeNode)
End Class

Public Class RadTreeView
    Inherits WebControl

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    ''' <summary>
    ''' These nodes are not kept in view state, so nodes added in code or by LoadXmlString on the
    ''' first request are gone after a postback unless they are added again; Telerik's RadTreeView
    ''' persists its nodes across postbacks.
    ''' </summary>
    Public ReadOnly Property Nodes As New RadTreeNodeCollection
    Public Property OnClientNodeClicking As String = ""
    Public Property Skin As String = "Default"

    ''' <summary>Adds the nodes of a &lt;Tree&gt;&lt;Node Text=".." Value=".." Expanded="True"&gt;…&lt;/Tree&gt; document.</summary>
    Public Sub LoadXmlString(xml As String)
        Dim doc As New XmlDocument()
        doc.LoadXml(xml)
        AddXmlNodes(doc.DocumentElement, Nodes)
    End Sub

    Private Shared Sub AddXmlNodes(parent As XmlElement, target As RadTreeNodeCollection)
        For Each x As XmlNode In parent.ChildNodes
            Dim el As XmlElement = TryCast(x, XmlElement)
            If el Is Nothing OrElse el.Name <> "Node" Then Continue For
            Dim n As New RadTreeNode(el.GetAttribute("Text"))
            If el.HasAttribute("Value") Then n.Value = el.GetAttribute("Value")
            If el.HasAttribute("Expanded") Then n.Expanded = String.Equals(el.GetAttribute("Expanded"), "true", StringComparison.OrdinalIgnoreCase)
            ' Every attribute other than Text, Value and Expanded becomes a custom attribute here,
            ' even one such as NavigateUrl or ToolTip, whereas Telerik's XML loading sets the
            ' matching node property from such attributes.
            For Each a As XmlAttribute In el.Attributes
                If a.Name <> "Text" AndAlso a.Name <> "Value" AndAlso a.Name <> "Expanded" Then n.Attributes.Add(a.Name, a.Value)
            Next
            target.Add(n)
            AddXmlNodes(el, n.Nodes)
        Next
    End Sub

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        Dim cfg As New Dictionary(Of String, Object) From {{"id", ClientID}, {"clicking", OnClientNodeClicking}}
        ClientScripts.RegisterComponent(Me, "TelerikStandIn.tree(" & ClientScripts.Js(cfg) & ");")
    End Sub

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, ("RadTreeView RadTreeView_" & Skin & " " & CssClass).Trim())
        If Not Width.IsEmpty Then writer.AddStyleAttribute(HtmlTextWriterStyle.Width, Width.ToString())
        If Not Height.IsEmpty Then writer.AddStyleAttribute(HtmlTextWriterStyle.Height, Height.ToString())
    End Sub

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        RenderNodes(writer, Nodes, True)
    End Sub

    Private Shared Sub RenderNodes(writer As HtmlTextWriter, nodes As RadTreeNodeCollection, visible As Boolean)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, "rtUL")
        writer.AddStyleAttribute("list-style", "none")
        writer.AddStyleAttribute(HtmlTextWriterStyle.PaddingLeft, "16px")
        If Not visible Then writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none")
        writer.RenderBeginTag(HtmlTextWriterTag.Ul)
        For Each n As RadTreeNode In nodes
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "rtLI")
            writer.AddAttribute("data-text", n.Text)
            If n.Value > "" Then writer.AddAttribute("data-value", n.Value)
            For Each key As String In n.Attributes.Keys
                writer.AddAttribute("data-a-" & key.ToLowerInvariant(), n.Attributes(key))
            Next
            writer.RenderBeginTag(HtmlTextWriterTag.Li)
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "rtPlusMinus")
            writer.AddStyleAttribute(HtmlTextWriterStyle.Cursor, "pointer")
            writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "inline-block")
            writer.AddStyleAttribute(HtmlTextWriterStyle.Width, "12px")
            writer.RenderBeginTag(HtmlTextWriterTag.Span)
            If n.Nodes.Count > 0 Then writer.Write(If(n.Expanded, "&minus;", "+"))
            writer.RenderEndTag()
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "rtIn")
            writer.AddStyleAttribute(HtmlTextWriterStyle.Cursor, "pointer")
            writer.RenderBeginTag(HtmlTextWriterTag.Span)
            writer.WriteEncodedText(n.Text)
            writer.RenderEndTag()
            If n.Nodes.Count > 0 Then RenderNodes(writer, n.Nodes, n.Expanded)
            writer.RenderEndTag()
        Next
        writer.RenderEndTag()
    End Sub
End Class
