' The maker's general helper library (HelpersObnorelPublic): the agents' page rights.
' An agent holds rights by number (Structures.Agent.Rights); a super-admin holds every right.
Imports System.Web.UI

Namespace HelpersObnorelPublic

    Public Class PageRights

        ''' <summary>The show and edit rights of the parameters editor.</summary>
        Public Enum Right
            scheme_phone_params_16_show = 43
            scheme_phone_params_16_edit = 44
        End Enum

        ''' <summary>The show and edit rights of groups and group parameters.</summary>
        Public Enum UserRights
            Groups_ShowGroups = 33
            Groups_EditGroups = 34
            Groups_ShowGroupsParams = 35
            Groups_EditGroupsParams = 36
        End Enum

        ''' <summary>True when the agent holds the right (or, when given, the other right); super-admins hold all.</summary>
        Public Shared Function HasRight(agent As Structures.Agent, right As Integer, Optional otherRight As Integer = 0) As Boolean
            If agent Is Nothing Then Return False
            If agent.AgentType = Enums.AgentType.SuperAdmin Then Return True
            If agent.Rights Is Nothing Then Return False
            Return agent.Rights.Contains(right) OrElse (otherRight > 0 AndAlso agent.Rights.Contains(otherRight))
        End Function

        ''' <summary>
        ''' Clears the page and shows <paramref name="message"/> when the agent may neither see nor edit it.
        ''' <paramref name="show"/> and <paramref name="edit"/> are each a Boolean (the right already
        ''' checked) or a number: a right number above 0, else its truth value (0 = no, -1 = yes).
        ''' </summary>
        Public Shared Sub HasPageRights(agent As Structures.Agent, show As Object, edit As Object, message As String)
            If Not (Granted(agent, show) OrElse Granted(agent, edit)) Then ClearPageControls(message)
        End Sub

        Private Shared Function Granted(agent As Structures.Agent, value As Object) As Boolean
            If TypeOf value Is Boolean Then Return CBool(value)
            Dim n As Integer = Convert.ToInt32(value)
            If n > 0 Then Return HasRight(agent, n)
            Return n <> 0
        End Function

        ''' <summary>
        ''' Hides the page's content (the content areas of its master page, or the whole form) and puts
        ''' <paramref name="message"/> (HTML) in its place. The controls stay in the tree, so page code that
        ''' still runs on them does not fail.
        ''' </summary>
        Public Shared Sub ClearPageControls(message As String)
            Dim page As Page = Scripts.CurrentPage()
            If page Is Nothing Then Exit Sub
            Dim areas As New List(Of Control)
            If page.Master IsNot Nothing Then FindContentAreas(page.Master, areas)
            If areas.Count = 0 AndAlso page.Form IsNot Nothing Then areas.Add(page.Form)
            For Each area As Control In areas
                For Each c As Control In area.Controls
                    c.Visible = False
                Next
            Next
            If areas.Count > 0 AndAlso Not String.IsNullOrEmpty(message) Then
                areas(0).Controls.Add(New LiteralControl(String.Format("<div class=""pageRightsMessage"">{0}</div>", message)))
            End If
        End Sub

        Private Shared Sub FindContentAreas(parent As Control, areas As List(Of Control))
            For Each child As Control In parent.Controls
                If TypeOf child Is WebControls.ContentPlaceHolder Then
                    areas.Add(child)
                Else
                    FindContentAreas(child, areas)
                End If
            Next
        End Sub

    End Class

End Namespace
