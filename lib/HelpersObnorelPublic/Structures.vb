' The maker's general helper library (HelpersObnorelPublic): shared structures.
Namespace HelpersObnorelPublic.Structures

    ''' <summary>The logged-in editor user kept in the session.</summary>
    <Serializable>
    Public Class Agent
        Public GUID As String = ""
        Public AgentType As Enums.AgentType = Enums.AgentType.Guest
        ''' <summary>The right numbers the agent holds.</summary>
        Public Rights As New List(Of Integer)
        ''' <summary>The GUIDs of the schemes the agent may see.</summary>
        Public Schemes As New ArrayList
        Public Firstname As String = ""
        Public Lastname As String = ""
        Public Email As String = ""
        Public ValidUntil As Date = New Date(1899, 12, 31)

        Public Sub New()
        End Sub

        ''' <summary>Rights and schemes come as ';'-separated lists, as they are stored.</summary>
        Public Sub New(guid As String, agentType As Enums.AgentType, rights As Object, schemes As Object,
                       firstname As Object, lastname As Object, email As Object, validUntil As Date)
            Me.GUID = guid
            Me.AgentType = agentType
            For Each r In Common.StringToArrayList(If(IsDBNull(rights), "", CStr(rights)), ";", GetType(Integer))
                Me.Rights.Add(CInt(r))
            Next
            Me.Schemes = Common.StringToArrayList(If(IsDBNull(schemes), "", CStr(schemes)), ";", GetType(String))
            Me.Firstname = Common.NotNullValue(firstname, GetType(String))
            Me.Lastname = Common.NotNullValue(lastname, GetType(String))
            Me.Email = Common.NotNullValue(email, GetType(String))
            Me.ValidUntil = validUntil
        End Sub
    End Class

    ''' <summary>One member of an enum: its name and value.</summary>
    <Serializable>
    Public Class Enumm
        Public Property Name As String
        Public Property Value As Integer
    End Class

End Namespace
