' The editor's own web-site helpers (Helpers): page title, input filters, the message-editor window,
' the error texts of the request logs and the editor's tool groups (the rights table is in 013: it lists its rights).
Imports System.Web
Imports System.Web.UI

Namespace Helpers

    Public Class Common
        ''' <summary>Sets the title of the current page (its head's title).</summary>
        Public Shared Sub SetPageTitle(title As String)
            Dim page As Page = TryCast(HttpContext.Current.CurrentHandler, Page)
            If page IsNot Nothing Then page.Title = title
        End Sub

        Public Shared Function ctrl_addLiteral(text As String) As WebControls.Literal
            Return New WebControls.Literal With {.Text = text}
        End Function
    End Class

    Public Class Scripts
        ''' <summary>The characters an input accepts (the client plugin ak_InputFilter takes the number).</summary>
        Public Enum InputFilterType
            Text = 0
            Numbers = 1
            Digits = 2
            [integer] = 3
            [DOUBLE] = 4
            Calendar = 5
            FullPathChars = 6
            MinMax32 = 7
        End Enum

        ''' <summary>Registers the client input filter on the input with the given client ID.</summary>
        Public Shared Sub RegisterInputFilterAJAX(clientID As String, filterType As InputFilterType)
            Dim page As Page = TryCast(HttpContext.Current.CurrentHandler, Page)
            If page Is Nothing Then Return
            Dim script As String = String.Format("$(document).ready(function(){{ if ($.fn.ak_InputFilter) $('#{0}').ak_InputFilter({1}); }});", clientID, CInt(filterType))
            ScriptManager.RegisterStartupScript(page, page.GetType, "inputFilter_" & clientID, script, True)
        End Sub
    End Class

    Public Class RadWindow
        ''' <summary>Registers the client function showMessageEditor(level, sid, gid, aid) that opens the pop-up
        ''' message editor (messageEditor.aspx) in a window; reload: reload the page when the window closes.</summary>
        Public Shared Sub RegisterShowMessageEditor(reload As Boolean)
            Dim page As Page = TryCast(HttpContext.Current.CurrentHandler, Page)
            If page Is Nothing Then Return
            Dim script As String = "function showMessageEditor(level, sid, gid, aid) {" &
                " var url = '../../editor/phone_params/messageEditor.aspx?level=' + level + '&sid=' + (sid || '') + '&gid=' + (gid || '') + '&aid=' + (aid || '');" &
                " if (typeof radWin_Open == 'function') radWin_Open(url, 'Message', 600, 500" & If(reload, ", function(){ location.reload(); }", "") & "); else window.open(url);" &
                " return false; }"
            ScriptManager.RegisterClientScriptBlock(page, page.GetType, "showMessageEditor", script, True)
        End Sub
    End Class

    Public Class Logs
        ''' <summary>The text of a request log's error index.</summary>
        Public Shared Function GetErrorString(errorType As AutoprovConsts.ErrorTypes) As String
            If Not [Enum].IsDefined(GetType(AutoprovConsts.ErrorTypes), errorType) Then Return CInt(errorType).ToString
            Return [Enum].GetName(GetType(AutoprovConsts.ErrorTypes), errorType).Replace("_", " ")
        End Function
    End Class

    Public Class RadEditor
        Public Shared ReadOnly Property ToolGroupMain As Telerik.Web.UI.EditorToolGroup
            Get
                Return NewGroup("Bold", "Italic", "Underline", "Cut", "Copy", "Paste", "Undo", "Redo")
            End Get
        End Property

        Public Shared ReadOnly Property ToolGroupFormating As Telerik.Web.UI.EditorToolGroup
            Get
                Return NewGroup("JustifyLeft", "JustifyCenter", "JustifyRight", "InsertOrderedList", "InsertUnorderedList", "ForeColor", "FontSize")
            End Get
        End Property

        Private Shared Function NewGroup(ParamArray tools() As String) As Telerik.Web.UI.EditorToolGroup
            Dim group As New Telerik.Web.UI.EditorToolGroup
            For Each t In tools
                group.Tools.Add(New Telerik.Web.UI.EditorTool(t))
            Next
            Return group
        End Function
    End Class

End Namespace
