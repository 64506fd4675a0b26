' Loads an XML file into a Telerik RadTreeView and lets the user edit leaf values in the browser.
' Each XML element becomes a tree node carrying a generated nodeid and a numeric datatype, and the
' element's text becomes the node's value. The injected script shows the editor that matches the
' datatype when a node is clicked and copies nodeid and datatype into hidden fields. The set-value
' button then finds the node by nodeid and writes the edited value back into the client-side tree.
' Server and script agree on datatype numbers only because both are generated from the DataType
' enum.
Imports System.Text
Imports System.Linq
Imports System.Web.HttpContext
Imports System.Web.UI.WebControls
Imports HelpersObnorelPublic

Public Class temp_dev_xmlEditor_xmlEditor
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs at the tree's Init. The script is built before the tree is filled, and the tree's
    ''' client click handler is set to the function name that LoadJS emits.
    ''' </summary>
    Private Sub rTree_Init(sender As Object, e As EventArgs) Handles rTree.Init
        LoadJS()
        LoadObjects()

        LoadTreeView()
    End Sub

#Region "Scripts"
    ''' <summary>
    ''' Emits two pieces of client script: the node-click handler and a document-ready binding for
    ''' btn_setValue. Case labels come from CInt(DataType.x), so Integer and Double both render as
    ''' cases 2 and 3 and share the numeric textbox.
    ''' </summary>
    Private Sub LoadJS()
        'CrLf = vbCrLf = chr(13) & chr(10)
        Dim CrLf As String = Environment.NewLine
        Dim sb As New StringBuilder
        sb.Append(CrLf & "function rTree_OnClientNodeClicking(sender, args) {")
        sb.Append(CrLf & "        var node = args.get_node();")
        sb.Append(CrLf & "        var value = node.get_value();")
        ' A node without a value, such as an element that held only child elements, hides the
        ' whole value panel. The hidden fields keep the previous selection.
        sb.Append(CrLf & "        if (value == null) {")
        sb.Append(String.Format(CrLf & "      $('#{0}').hide();", div_value.ClientID))
        sb.Append(CrLf & "            return;")
        sb.Append(CrLf & "        }")

        sb.Append(CrLf & "        var nodevalue = node.get_value();")
        sb.Append(CrLf & "        var nodeid = node.get_attributes().getAttribute('nodeid');")
        sb.Append(CrLf & "        var datatype = node.get_attributes().getAttribute('datatype');")

        ' Every editor is hidden first, so at most one is visible afterwards. A datatype with no
        ' case below, such as 0 or 4, leaves all of them hidden while the panel still shows.
        sb.Append(String.Format(CrLf & "  $('#{0}').children().each(function(){{ $(this).hide() }});", div_fields.ClientID))


        sb.Append(CrLf & "        switch(parseInt(datatype)) {")
        sb.Append(String.Format(CrLf & "      case {0}:", CInt(DataType.Boolean)))
        ' The box is checked only when the text equals "true" in any letter case, so "1" or "yes"
        ' leave it unchecked.
        sb.Append(String.Format(CrLf & "          $('#{0}').show().prop('checked', (nodevalue.toLowerCase()==='true'));", cbox_value_boolean.ClientID, CInt(DataType.Boolean)))
        sb.Append(CrLf & "                break;")

        sb.Append(String.Format(CrLf & "      case {0}:", CInt(DataType.Integer)))
        sb.Append(String.Format(CrLf & "      case {0}:", CInt(DataType.[Double])))
        sb.Append(String.Format(CrLf & "          $('#{0}').show().val(nodevalue);", tbox_value_numeric.ClientID))
        sb.Append(CrLf & "                break;")

        sb.Append(String.Format(CrLf & "      case {0}:", CInt(DataType.[String])))
        sb.Append(String.Format(CrLf & "          $('#{0}').show().val(nodevalue);", tbox_value_string.ClientID))
        sb.Append(CrLf & "                break;")

        sb.Append(String.Format(CrLf & "      case {0}:", CInt(DataType.Binary)))
        sb.Append(String.Format(CrLf & "          $('#{0}').show().val(nodevalue);", tbox_value_binary.ClientID))
        sb.Append(CrLf & "                break;")

        sb.Append(CrLf & "        }")

        ' The hidden fields carry the selection to the button handler, which never receives the
        ' clicked node itself.
        sb.Append(String.Format(CrLf & "  $('#{0}').val(nodeid);", hid_nodeID.ClientID))
        sb.Append(String.Format(CrLf & "  $('#{0}').val(datatype);", hid_nodeType.ClientID))

        sb.Append(String.Format(CrLf & "  $('#{0}').show();", div_value.ClientID))
        sb.Append(CrLf & "}")

        sb.Append(CrLf & "$(function(){")
        sb.Append(String.Format(CrLf & "  $('#{0}').click(function(e){{", btn_setValue.ClientID))
        sb.Append(CrLf & "            e.preventDefault();")
        sb.Append(String.Format(CrLf & "      var tree = $find('{0}');", rTree.ClientID))
        ' The lookup uses the generated nodeid rather than the node text, because several elements
        ' can share a name.
        sb.Append(String.Format(CrLf & "      var node = tree.findNodeByAttribute('nodeid', $('#{0}').val() );", hid_nodeID.ClientID))
        sb.Append(CrLf & "            var value = node.get_value();")
        sb.Append(String.Format(CrLf & "      var datatype = $('#{0}').val();", hid_nodeType.ClientID))
        sb.Append(CrLf & "            switch(parseInt(datatype)) {")
        sb.Append(String.Format(CrLf & "          case {0}:", CInt(DataType.Boolean)))
        ' A boolean node ends up holding a JavaScript true or false rather than the original text.
        sb.Append(String.Format(CrLf & "              value = $('#{0}').prop('checked');", cbox_value_boolean.ClientID, CInt(DataType.Boolean)))
        sb.Append(CrLf & "                    break;")

        sb.Append(String.Format(CrLf & "          case {0}:", CInt(DataType.Integer)))
        sb.Append(String.Format(CrLf & "          case {0}:", CInt(DataType.[Double])))
        sb.Append(String.Format(CrLf & "              value = $('#{0}').val();", tbox_value_numeric.ClientID))
        sb.Append(CrLf & "                    break;")

        sb.Append(String.Format(CrLf & "          case {0}:", CInt(DataType.[String])))
        sb.Append(String.Format(CrLf & "              value = $('#{0}').val();", tbox_value_string.ClientID))
        sb.Append(CrLf & "                    break;")

        sb.Append(String.Format(CrLf & "          case {0}:", CInt(DataType.Binary)))
        sb.Append(String.Format(CrLf & "              value = $('#{0}').val();", tbox_value_binary.ClientID))
        sb.Append(CrLf & "                    break;")

        sb.Append(CrLf & "            }")

        ' Only the browser-side node changes here; this handler makes no server call.
        sb.Append(CrLf & "            node.set_value(value);")
        sb.Append(CrLf & "        });")
        sb.Append(CrLf & "});")

        Scripts.RegisterBlockHeader(sb.ToString, "temp_dev_xmlEditor_xmlEditor")

    End Sub
#End Region

    ''' <summary>
    ''' Column and row counts are in characters. The binary editor becomes a multiline area of 80 by
    ''' 10.
    ''' </summary>
    Private Sub LoadObjects()
        With tbox_value_numeric
            .Columns = 4
        End With
        With tbox_value_string
            .Columns = 60
        End With
        With tbox_value_binary
            .TextMode = TextBoxMode.MultiLine
            .Columns = 80
            .Rows = 10
        End With
        With btn_setValue
            .Text = "set value"
            .Width = Unit.Percentage(100)
            .BackColor = System.Drawing.Color.Azure
        End With
    End Sub

    Private Sub LoadTreeView()
        Dim xmlDoc As New System.Xml.XmlDocument()
        ' The path is a plain concatenation, so APP_DATA_FOLDER must end with a separator.
        Dim xmlPath As String = Consts.ConfigManager.APP_DATA_FOLDER & "xmse_output_20170201_222047.xml"
        xmlDoc.Load(xmlPath)

        ' This root stands in for the document element, whose own name is never shown. Its
        ' children mirror the document element's children.
        Dim cacheRTN = New Telerik.Web.UI.RadTreeNode("Params")

        rTree.Nodes.Add(cacheRTN)
        rTree.OnClientNodeClicking = "rTree_OnClientNodeClicking"

        AppendTreeNodes(xmlDoc.DocumentElement, cacheRTN)
        cacheRTN.Expanded = true
    End Sub


    ''' <summary>
    ''' Walks the XML depth-first and mirrors elements into tree nodes. For example, &lt;a
    ''' data_type="Integer"&gt;5&lt;/a&gt; yields node "a" with datatype "2" and value "5".
    ''' </summary>
    Private Sub AppendTreeNodes(parentXmlNode As System.Xml.XmlElement, parentTreeNode As Telerik.Web.UI.RadTreeNode)
        For Each childNode As System.Xml.XmlNode In parentXmlNode.ChildNodes
            If TypeOf childNode Is System.Xml.XmlElement Then
                Dim treeNode = New Telerik.Web.UI.RadTreeNode(childNode.Name)

                Dim DataTypeEnum = DataType.NotSet
                If childNode.Attributes("data_type") IsNot Nothing Then
                    ' Parsing ignores case, so "integer" works. A missing or unparsable attribute
                    ' leaves NotSet (0), and a numeric string such as "3" maps to Double.
                    System.Enum.TryParse(Of DataType)(childNode.Attributes("data_type").Value, true, DataTypeEnum)
                end if

                ' This id is what the client script matches on in findNodeByAttribute.
                treeNode.Attributes.Add("nodeid", Common.NewGUID(8))
                treeNode.Attributes.Add("datatype", CStr(CInt(DataTypeEnum)))
                parentTreeNode.Nodes.Add(treeNode)
                AppendTreeNodes(CType(childNode, System.Xml.XmlElement), treeNode)
            ElseIf TypeOf childNode Is System.Xml.XmlText OrElse TypeOf childNode Is System.Xml.XmlCDataSection Then
                ' Text and CDATA children set the parent node's value. If an element has several
                ' such parts, for example text on both sides of a child element, the last one
                ' overwrites the earlier ones.
                parentTreeNode.Value = childNode.Value
            End If
        Next
    End Sub

#Region "TEMP"

    ''' <summary>
    ''' Builds a Tree/Node document with Text and Value attributes from a separate file and loads it
    ''' with LoadXmlString. This is a second route to filling the same tree.
    ''' </summary>
    Private Sub LoadFromXmlDocument()
        Dim xmlDoc As New System.Xml.XmlDocument()
        Dim xmlPath As String = Consts.ConfigManager.APP_DATA_FOLDER & "temp_params.xml"
        xmlDoc.Load(xmlPath)

        Dim sb As New System.Text.StringBuilder()

        Dim newXmlDoc As New System.Xml.XmlDocument()

        Dim origParamsXmlElement As System.Xml.XmlElement = newXmlDoc.CreateElement("Tree")
        newXmlDoc.AppendChild(origParamsXmlElement)


        AppendChildren(xmlDoc.DocumentElement, newXmlDoc, origParamsXmlElement)

        With rTree
            Try
                .LoadXmlString(newXmlDoc.OuterXml)
                .OnClientNodeClicking = "rTree_OnClientNodeClicking"
            Catch ex As Exception

            End Try
        End With
    End Sub


    ''' <summary>
    ''' Child nodes other than text and CDATA become Node elements named by their Text attribute and
    ''' are walked recursively. Text and CDATA put their InnerXml into a Value attribute on the
    ''' current Node.
    ''' </summary>
    Private Sub AppendChildren(origXmlNode As System.Xml.XmlElement, newXmlDoc As System.Xml.XmlDocument, newXmlParentNode As System.Xml.XmlNode)
        For Each childNode As System.Xml.XmlNode In origXmlNode.ChildNodes
            If Not TypeOf childNode Is System.Xml.XmlText And Not TypeOf childNode Is System.Xml.XmlCDataSection Then
                Dim newNodeTag As System.Xml.XmlElement = newXmlDoc.CreateElement("Node")

                Dim nodeName = childNode.Name

                Dim nodeNameXmlAttr As System.Xml.XmlAttribute = newXmlDoc.CreateAttribute("Text")
                nodeNameXmlAttr.Value = nodeName

                newNodeTag.Attributes.Append(nodeNameXmlAttr)
                newXmlParentNode.AppendChild(newNodeTag)

                AppendChildren(CType(childNode, System.Xml.XmlElement), newXmlDoc, newNodeTag)
            Else
                Dim valueXmlAttr As System.Xml.XmlAttribute = newXmlDoc.CreateAttribute("Value")
                valueXmlAttr.Value = childNode.InnerXml
                ' Appending an attribute that already exists replaces it, so only the last text
                ' part of an element is kept.
                newXmlParentNode.Attributes.Append(valueXmlAttr)
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' The numbers are written into node attributes and into the script's case labels, so both
    ''' follow any renumbering. XML data_type values are matched by name, or taken directly when
    ''' given as numbers.
    ''' </summary>
    Private Enum DataType
        NotSet = 0
        [Boolean] = 1
        [Integer] = 2
        [Double] = 3
        [DateTime] = 4
        [String] = 5
        Binary = 6
    End Enum
End Class
