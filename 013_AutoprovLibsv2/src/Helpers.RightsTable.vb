Namespace Global.Helpers

    Public Class RightsTable
        ''' <summary>The agent whose rights the table offers (a super-admin is offered every right).</summary>
        Public Shared Property Agent As HelpersObnorelPublic.Structures.Agent

        ''' <summary>The rights an agent can be given: a row per right number with its name ("right", "label").</summary>
        Public Shared Function GetPbData(language As Object, onlyAgentRights As Boolean) As DataTable
            Dim dt As New DataTable("rights")
            dt.Columns.Add("right", GetType(Integer))
            dt.Columns.Add("label", GetType(String))
            For Each name In [Enum].GetNames(GetType(AutoprovLibs.v2.Enums.Rights))
                Dim value As Integer = CInt([Enum].Parse(GetType(AutoprovLibs.v2.Enums.Rights), name))
                If value = 0 Then Continue For
                If onlyAgentRights AndAlso Agent IsNot Nothing AndAlso Not HelpersObnorelPublic.PageRights.HasRight(Agent, value) Then Continue For
                dt.Rows.Add(value, name)
            Next
            Return dt
        End Function
    End Class

End Namespace
