''' <summary>
''' A scheme's params text: an optional first line "\SkipList=\Name=MODE::\Name=MODE…" followed by
''' one "\Path\Name=value" line per param.
''' </summary>
Public Class libParams

    Public Class AprParam
        Public Property Name As String = ""
        Public Property Value As String = ""
    End Class

    Public Class AprSkip
        Public Property Name As String = ""
        Public Property Value As String = ""

        Public Sub New(name As String, value As String)
            Me.Name = name
            Me.Value = value
        End Sub

        ''' <summary>The mode as the enum: ALWAYS, DEFAULTVALUE, NOTEXISTS, EXISTS; other text is NotSet.</summary>
        Public ReadOnly Property ValueType As HelpersAutoprov.Enums.SkipListValue
            Get
                Select Case UCase(Trim(Value))
                    Case "ALWAYS" : Return HelpersAutoprov.Enums.SkipListValue.AlwaysValue
                    Case "DEFAULTVALUE" : Return HelpersAutoprov.Enums.SkipListValue.DefaultValue
                    Case "NOTEXISTS" : Return HelpersAutoprov.Enums.SkipListValue.NotIfExists
                    Case "EXISTS" : Return HelpersAutoprov.Enums.SkipListValue.OnlyIfExists
                    Case Else : Return HelpersAutoprov.Enums.SkipListValue.NotSet
                End Select
            End Get
        End Property
    End Class

    Public Property AprParams As New List(Of AprParam)
    Public Property AprSkipList As New List(Of AprSkip)

    Public Sub New()
    End Sub

    Public Sub New(ByVal params As String)
        For Each line As String In Split(If(params, "").Replace(vbCrLf, vbLf), vbLf)
            Dim pos As Integer = line.IndexOf("="c)
            If pos < 1 Then Continue For
            Dim name As String = line.Substring(0, pos), value As String = line.Substring(pos + 1)
            If String.Equals(name, "\SkipList", StringComparison.OrdinalIgnoreCase) Then
                For Each skip As String In Split(value, "::")
                    Dim sp As Integer = skip.LastIndexOf("="c)
                    If sp > 0 Then AprSkipList.Add(New AprSkip(skip.Substring(0, sp), skip.Substring(sp + 1)))
                Next
            Else
                AprParams.Add(New AprParam With {.Name = name, .Value = value})
            End If
        Next
    End Sub

    ''' <summary>The scheme's params of the structured editor (type DefaultParams).</summary>
    Public Shared Function GetParams(ByVal schemeGUID As String) As libParams
        Return New libParams(Queries2.Params.getParams(schemeGUID, AutoprovConsts.ParamsTypes.DefaultParams))
    End Function

    Public Shared Function GetParamValue(ByVal params As List(Of AprParam), ByVal paramName As String) As String
        Dim param As AprParam = params.Find(Function(x) String.Equals(x.Name, paramName, StringComparison.OrdinalIgnoreCase))
        Return If(param Is Nothing, "", param.Value)
    End Function

    Public Function GetParamValue(ByVal paramName As String) As String
        Return GetParamValue(AprParams, paramName)
    End Function

    Public Function ParamValueIsTrue(ByVal paramName As String) As Boolean
        Dim value As String = GetParamValue(paramName)
        Return value = "1" OrElse String.Equals(value, "true", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>Sets the value of a param the text holds; a param it does not hold is left out.</summary>
    Public Sub SetParamValue(ByVal paramName As String, ByVal value As String)
        Dim param As AprParam = AprParams.Find(Function(x) String.Equals(x.Name, paramName, StringComparison.OrdinalIgnoreCase))
        If param IsNot Nothing Then param.Value = value
    End Sub

    ''' <summary>An existing skip entry is changed only when overwrite is set; a missing one is added only when forceAdd is set.</summary>
    Public Sub SetSkipValue(ByVal paramName As String, ByVal value As String, ByVal overwrite As Boolean, ByVal forceAdd As Boolean)
        Dim skip As AprSkip = AprSkipList.Find(Function(x) String.Equals(x.Name, paramName, StringComparison.OrdinalIgnoreCase))
        If skip IsNot Nothing Then
            If overwrite Then skip.Value = value
        ElseIf forceAdd Then
            AprSkipList.Add(New AprSkip(paramName, value))
        End If
    End Sub

End Class
