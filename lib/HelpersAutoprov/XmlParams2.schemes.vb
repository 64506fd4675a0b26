' The application's helper library (HelpersAutoprov): the params template base_params.xml as the tables the
' params editor builds its tabs from. The file (root "xwcg", as 008's BaseParams reads it):
'   xwcg_params/xwcg_baseparams/xwcg_baseparams_radiobox  enabled, type (the skip-list modes offered)
'   xwcg_params/xwcg_group                                enabled, isBrand, groupId, groupLabel
'     xwcg_param  enabled, type (AutoprovConsts.XmlParamsTypes), disable_radio, xwcg_list, label, value ("\Path\Name=default"),
'                 width, height, maxLength; its text: the default of a multi-line param
'     xwcg_codecs/xwcg_codec, xwcg_video_codecs/xwcg_video_codec  enabled, position, code, name
'   xwcg_lists/xwcg_list (name)/list_item                value, text
' Every attribute is a text column of its table; flags and numbers are written 0/1 and as digits.
Namespace HelpersAutoprov

    Partial Public Class XmlParams2

        Private Shared Function LoadTemplate(ByRef readError As String) As XDocument
            Try
                Return XDocument.Load(TemplatePath)
            Catch ex As Exception
                readError = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>A table of the elements, a text column per attribute (the given ones always), and textColumn for their text.</summary>
        Private Shared Function ToTable(elements As IEnumerable(Of XElement), columns As String(), Optional textColumn As String = "") As DataTable
            Dim dt As New DataTable
            For Each name In columns.Concat(elements.SelectMany(Function(e) e.Attributes.Select(Function(a) a.Name.LocalName)))
                If Not dt.Columns.Contains(name) Then dt.Columns.Add(name, GetType(String))
            Next
            If textColumn > "" Then dt.Columns.Add(textColumn, GetType(String))
            For Each e In elements
                Dim row As DataRow = dt.NewRow
                For Each a In e.Attributes
                    row(a.Name.LocalName) = a.Value
                Next
                If textColumn > "" AndAlso Not e.HasElements AndAlso Not e.IsEmpty Then row(textColumn) = e.Value
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

        Private Shared Function Elements(path As String) As IEnumerable(Of XElement)
            Dim err As String = ""
            Dim doc As XDocument = LoadTemplate(err)
            If doc Is Nothing Then Return Enumerable.Empty(Of XElement)()
            Return doc.Root.Descendants(path)
        End Function

        ''' <summary>
        ''' The param groups of the template (groupId, groupLabel, enabled, isBrand), brand groups among them; the
        ''' callers pick them by their isBrand and enabled columns, so enableBranding selects nothing here. Nothing,
        ''' with the reason in readError when reportError is set, when the template cannot be read.
        ''' </summary>
        Public Shared Function getGroups(enableBranding As Boolean, reportError As Boolean, ByRef readError As String) As DataTable
            Dim err As String = ""
            Dim doc As XDocument = LoadTemplate(err)
            If doc Is Nothing Then
                If reportError Then readError = err
                Return Nothing
            End If
            Return ToTable(doc.Root.Descendants("xwcg_group"), {"groupId", "groupLabel", "enabled", "isBrand"})
        End Function

        ''' <summary>The params of the group (case-insensitive groupId), in template order; no rows when there is none.</summary>
        Public Shared Function getGroupParams(groupId As String) As DataTable
            Dim group = Elements("xwcg_group").Where(Function(g) String.Equals(CStr(g.Attribute("groupId")), groupId, StringComparison.OrdinalIgnoreCase))
            Return ToTable(group.Elements("xwcg_param"), {"enabled", "type", "value", "xwcg_list", "disable_radio", "label", "width", "height", "maxLength"}, "xwcg_param_Text")
        End Function

        ''' <summary>The items of every list: xwcg_list_Id (the list's name), value, text.</summary>
        Public Shared Function getLists() As DataTable
            Dim items As List(Of XElement) = Elements("list_item").ToList
            Dim dt As DataTable = ToTable(items, {"xwcg_list_Id", "value", "text"})
            For i As Integer = 0 To items.Count - 1
                dt.Rows(i)("xwcg_list_Id") = CStr(items(i).Parent.Attribute("name"))
            Next
            Return dt
        End Function

        ''' <summary>The skip-list modes the template offers (type, enabled).</summary>
        Public Shared Function getRadios() As DataTable
            Return ToTable(Elements("xwcg_baseparams_radiobox"), {"type", "enabled"})
        End Function

        Public Shared Function getAudioCodecs() As DataTable
            Return ToTable(Elements("xwcg_codec"), {"code", "name", "enabled", "position"})
        End Function

        Public Shared Function getVideoCodecs() As DataTable
            Return ToTable(Elements("xwcg_video_codec"), {"code", "name", "enabled", "position"})
        End Function

    End Class

End Namespace
