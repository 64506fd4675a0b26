' Builds the loading popup page's control tree in code. The constructor records the page's virtual
' path and, guarded by the shared flag, wraps the .aspx file and its code file as dependencies.
' FrameworkInitialize then builds the tree and attaches those dependencies. The tree is literal
' HTML fragments around a head with an empty title and a form wrapping a centered image. The form
' and image builders also store their control in inherited fields, which lets the base class's
' Init handler set the image URL.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class editor_builder_popuploading_aspx
        Inherits Global.editor_builder_popupLoading

        ''' <summary>
        ''' Shared by all instances, so the dependency list is built by the first page constructed
        ''' and reused by every later one.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Read only in FrameworkInitialize, which runs after construction, so the constructor has
        ''' always set it by then.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/builder/popupLoading.aspx"
            If Not __initialized Then
                ' New String(1) gives an upper bound of 1, so two slots, matching the two paths
                ' assigned below.
                Dim dependencies As String() = New String(1) {}
                dependencies(0) = "~/editor/builder/popupLoading.aspx"
                dependencies(1) = "~/editor/builder/popupLoading.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' This sits outside the flag check, so it runs on every construction, not just the
            ' first.
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                ' Returning False turns off wiring Page_* methods by name; the base class's
                ' Page_Init still runs because it uses Handles Me.Init.
                Return False
            End Get
        End Property

        <DebuggerNonUserCode>
        Private Function __BuildControl__control2() As LiteralControl
            Return New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control4() As HtmlTitle
            Return New HtmlTitle()
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control3() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim title As HtmlTitle = __BuildControl__control4()
            Dim parser As IParserAccessor = head
            ' Adding through IParserAccessor puts the title into the head's Controls, the same way
            ' parsed markup would.
            parser.AddParsedSubObject(title)
            Return head
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control5() As LiteralControl
            Return New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control6() As LiteralControl
            Return New LiteralControl(vbCrLf & "    <div style=""width:100%; text-align:center; padding-top:48px"">" & vbCrLf & "        ")
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlimg_loading() As WebControls.Image
            Dim img As New WebControls.Image()
            ' The inherited img_loading field is set here so the base class's Init handler can
            ' reach the image and set its ImageUrl.
            img_loading = img
            img.ApplyStyleSheetSkin(Me)
            img.ID = "img_loading"
            Return img
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control7() As LiteralControl
            Return New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    ")
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            ' Render order follows these calls (opening div, image, closing div), so the image
            ' lands inside the centered div.
            parser.AddParsedSubObject(__BuildControl__control6())
            parser.AddParsedSubObject(__BuildControlimg_loading())
            parser.AddParsedSubObject(__BuildControl__control7())
            Return form
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control8() As LiteralControl
            Return New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(__ctrl As editor_builder_popuploading_aspx)
            ' Culture is initialized before any child control is created.
            InitializeCulture()
            Dim parser As IParserAccessor = __ctrl
            ' Children are added in document order; moving a call would move its HTML, e.g. adding
            ' control8 earlier would close body before the form.
            parser.AddParsedSubObject(__BuildControl__control2())
            parser.AddParsedSubObject(__BuildControl__control3())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControlform1())
            parser.AddParsedSubObject(__BuildControl__control8())
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            ' Base setup runs first, then the tree is built, then the dependencies from the
            ' constructor are attached.
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1515631908
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
