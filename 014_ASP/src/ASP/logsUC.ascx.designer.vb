Option Strict On
Option Explicit On


Namespace ASP
Public Class editor_logs_logsuc_ascx
    Inherits Global.editor_logs_logsUC

    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/editor/logs/logsUC.ascx"
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    Private Function BuildLiteralTop() As Global.System.Web.UI.LiteralControl
        Dim literal As New Global.System.Web.UI.LiteralControl(vbCrLf & "<table cellpadding=""0"" cellspacing=""0"" class=""holderContent"">" & vbCrLf & "    <tr>" & vbCrLf & "        <td>")
        Return literal
    End Function

    Private Function BuildGrid() As Global.Telerik.Web.UI.RadGrid
        Dim grid As New Global.Telerik.Web.UI.RadGrid()
        rGrid = grid
        grid.ApplyStyleSheetSkin(Me.Page)
        grid.ID = "rGrid"
        Return grid
    End Function

    Private Function BuildLiteralBottom() As Global.System.Web.UI.LiteralControl
        Dim literal As New Global.System.Web.UI.LiteralControl("</td>" & vbCrLf & "    </tr>" & vbCrLf & "</table>")
        Return literal
    End Function

    Private Sub BuildControlTree(ByVal ctrl As editor_logs_logsuc_ascx)
        Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(BuildLiteralTop())
        parser.AddParsedSubObject(BuildGrid())
        parser.AddParsedSubObject(BuildLiteralBottom())
    End Sub

    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree(Me)
    End Sub
End Class
End Namespace
