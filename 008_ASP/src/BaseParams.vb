' Maps a parameter XML document onto objects that XmlSerializer reads and writes. BaseParams holds
' one xwcg_params element, with radio-box settings and groups, plus a set of named lists. Each
' group carries its parameters and its audio and video codec entries. Enum values are written as
' the digit strings given by XmlEnum. Several raw numbers are read from attributes into tempType
' or tempDataType, while the enum-typed properties beside them carry no XML attribute of their
' own.
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic

Partial Public Class BaseParams
	<XmlElement("xwcg_params")> _
	Public Property Params As xwcg_params

	''' <summary>
	''' XmlArray adds one wrapper xwcg_lists element, which holds one xwcg_list element per entry.
	''' </summary>
	<XmlArrayItem("xwcg_list")> _
	<XmlArray("xwcg_lists")> _
	Public Property Lists As List(Of xwcg_list)

#Region "Classes"

	Public Class Enums

		''' <summary>
		''' XmlEnum makes each member read and write as its digit string, so data_type text "2" maps
		''' to Integer, and XmlSerializer rejects any text that is not listed.
		''' </summary>
		Public Enum xwcg_param_data_type
			<XmlEnum("0")>
			NotSet = 0
			<XmlEnum("1")>
			[String] = 1
			<XmlEnum("2")>
			[Integer] = 2
			<XmlEnum("3")>
			[Boolean] = 3
		End Enum

		Public Enum xwcg_param_type
			<XmlEnum("0")>
			NotSet = 0
			<XmlEnum("1")>
			TextBox = 1
			<XmlEnum("2")>
			CheckBox = 2
			<XmlEnum("3")>
			DropDownList = 3
			<XmlEnum("4")>
			Password = 4
			<XmlEnum("5")>
			TextBoxFile = 5
			''' <summary>
			''' The numbers 6 to 8 have no member, so those values do not deserialize into this
			''' enum.
			''' </summary>
			<XmlEnum("9")>
			TextArea = 9
			<XmlEnum("10")>
			DoesNotShowTheForObject = 10
			<XmlEnum("11")>
			EmptySeparatorRow = 11
			<XmlEnum("12")>
			LineSeparatorRow = 12
			<XmlEnum("13")>
			TextSeperator = 13
		End Enum

		Public Enum xwcg_baseparams_radiobox_type
			<XmlEnum("1")>
			Always = 1
			<XmlEnum("2")>
			DontUseIfExists = 2
			<XmlEnum("3")>
			UseIfDoesNotExists = 3
			<XmlEnum("4")>
			PhoneValue = 4
			<XmlEnum("5")>
			DefaultValue = 5
		End Enum

	End Class

	Public Class xwcg_params
		<XmlArray("xwcg_baseparams")> _
		<XmlArrayItem("xwcg_baseparams_radiobox")> _
		Public Property RadioBoxes As List(Of xwcg_baseparams_radiobox)

		''' <summary>
		''' XmlElement on a list adds no wrapper, so each xwcg_group element sits directly inside
		''' xwcg_params, repeated once per group.
		''' </summary>
		<XmlElement("xwcg_group")> _
		Public Property Groups As List(Of xwcg_group)
	End Class

	Public Class xwcg_baseparams_radiobox

		<XmlAttribute("enabled")> Public Property Enabled() As Boolean

		<XmlAttribute("type")> Public Property tempType() As Integer


		''' <summary>
		''' This property has no XML attribute, so XmlSerializer treats it as a child element named
		''' Type, separate from the type attribute that is read into tempType.
		''' </summary>
		Public Property Type() As Enums.xwcg_baseparams_radiobox_type

	End Class

	Public Class xwcg_group
		Implements ICloneable

		Public Property ID As String

		<XmlAttribute("enabled")> Public Property Enabled() As Boolean

		<XmlAttribute("isBrand")> Public Property IsBrand() As Boolean

		<XmlAttribute("groupId")> Public Property GroupId As String

		<XmlAttribute("groupLabel")> Public Property GroupLabel As String

		<XmlElement("xwcg_param")> Public Property Params As List(Of xwcg_param)

		<XmlArrayItem("xwcg_codec")> _
		<XmlArray("xwcg_codecs")> _
		Public Property AudioCodecs As List(Of xwcg_codec)


		<XmlArray("xwcg_video_codecs")> _
		<XmlArrayItem("xwcg_video_codec")> _
		Public Property VideoCodecs As List(Of xwcg_codec)


		Public Property IsAccountManagment As Boolean

		Public Property AccountManagmentIndex As Integer

		''' <summary>
		''' MemberwiseClone copies only the top level, so the copy shares the same Params,
		''' AudioCodecs and VideoCodecs list objects, and editing their items changes both groups.
		''' </summary>
		Public Function Clone() As Object Implements ICloneable.Clone

			Dim groupTemplate As xwcg_group
			groupTemplate = Me.MemberwiseClone()

			Return groupTemplate

		End Function

		Public Class xwcg_param

			Public Property ID As String
			<XmlAttribute("enabled")> Public Property Enabled() As Boolean

			<XmlAttribute("type")> Public Property tempType() As UShort

			<XmlAttribute("data_type")> Public Property tempDataType() As Integer

			<XmlAttribute("disable_radio")> Public Property DisableRadio() As Integer

			<XmlAttribute("xwcg_list")> Public Property XWCGList() As String

			<XmlAttribute("label")> Public Property Label() As String

			<XmlAttribute("value")> Public Property Value() As String

			''' <summary>
			''' XmlText puts the element's inner text here, next to the values read from its
			''' attributes.
			''' </summary>
			<XmlText> Public Property CDATA As String

			<XmlAttribute("width")> Public Property Width() As Integer

			<XmlAttribute("height")> Public Property Height() As Integer

			<XmlAttribute("maxLength")> Public Property MaxLength() As Integer

			''' <summary>
			''' ParamName and ParamValue have no XML attribute, so they serialize as child elements
			''' rather than attributes.
			''' </summary>
			Public Property ParamName() As String

			Public Property ParamValue() As String

			Public Property Type() As Enums.xwcg_param_type

			Public Property DataType() As Enums.xwcg_param_data_type
		End Class

		''' <summary>
		''' Both codec lists use this class: the xwcg_codecs/xwcg_codec wrapper and the
		''' xwcg_video_codecs/xwcg_video_codec wrapper, each with the same attributes.
		''' </summary>
		Public Class xwcg_codec
			<XmlAttribute("enabled")> Public Property Enabled() As Boolean
			<XmlAttribute("position")> Public Property Position() As Integer

			<XmlAttribute("code")> Public Property Code() As Integer

			<XmlAttribute("name")> Public Property Name() As String

		End Class

	End Class
#End Region
End Class
