' Models a named lookup list from the XML, where each xwcg_list has a name attribute and repeated
' list_item elements, and each item pairs a stored value with its display text.
Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

Partial Public Class BaseParams

	Public Class xwcg_list

		<XmlAttribute("name")> Public Property Name As String
		<XmlElement("list_item")> Public Property ListItems As List(Of xwcg_list_item)

		Public Class xwcg_list_item
			<XmlAttribute("value")> Public Property Value As String
			<XmlAttribute("text")> Public Property Text As String
		End Class
	End Class

End Class
