' The application's helper library (HelpersAutoprov): the params template base_params.xml in the
' app-data folder (xwcg_param elements: the param's name as text, its default in "value").
Namespace HelpersAutoprov

    Public Class XmlParams2

        Private Shared Function TemplatePath() As String
            Return IO.Path.Combine(If(System.Configuration.ConfigurationManager.AppSettings("APP_DATA_FOLDER"), ""), "base_params.xml")
        End Function

        ''' <summary>The default value of the param in the template, or "" when the template or the param is missing.</summary>
        Public Shared Function getParamValue(paramName As String) As String
            If Not IO.File.Exists(TemplatePath) Then Return ""
            Dim doc = XDocument.Load(TemplatePath)
            For Each p In doc.Descendants("xwcg_param")
                If String.Equals(Trim(p.Value), paramName, StringComparison.OrdinalIgnoreCase) Then Return If(CStr(p.Attribute("value")), "")
            Next
            Return ""
        End Function

    End Class

End Namespace
