' Builds the fixed control tree of a user control: an opening HTML table literal, a placeholder,
' and a closing literal. FrameworkInitialize calls the base first and then __BuildControlTree,
' which calls the three builder functions and passes each result to AddParsedSubObject in page
' order. Each builder also hands a five-element array to __PageInspector_SetTraceData. That method
' forwards the array by reflection to a static helper method, but only if the lookup stored in a
' shared field found one; otherwise it does nothing.
Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Partial Public Class editor_phone_params_paramseditorgroup_ascx
        Inherits Global.editor_phone_params_paramsEditorGroup

        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Resolved once, when the class's shared fields are initialized, and kept for every
        ''' instance. It stays Nothing when the helper type cannot be loaded, and then every trace
        ''' call is skipped.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/phone_params/paramsEditorGroup.ascx"
            If Not __initialized Then
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False tells the base template control not to bind event handlers automatically
        ''' by method name.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Dim result As Boolean = False
                Return result
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim result As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "<table cellpadding=""0"" cellspacing=""0"" style=""width: 100%"" class=""MultiPageHolder"">" & vbCrLf & "    <tr>" & vbCrLf & "        <td>")
            Dim owner As editor_phone_params_paramseditorgroup_ascx = Me
            ' Element 0 is the control just built. The other four values are passed through
            ' unchanged to the helper.
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 138
            traceData(3) = 109
            traceData(4) = True
            owner.__PageInspector_SetTraceData(traceData)
            result = literal
            Return result
        End Function

        Private Shared Function __PageInspector_LoadHelper(helperName As String) As System.Reflection.MethodInfo
            Dim result As System.Reflection.MethodInfo
            ' Passing False for throwOnError makes GetType return Nothing instead of throwing when
            ' the assembly is absent. The second False keeps the name match case-sensitive.
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                result = helperType.GetMethod(helperName)
            Else
                result = Nothing
            End If
            Return result
        End Function

        Private Sub __PageInspector_SetTraceData(parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                ' The target is Nothing because the helper is static. The array's elements become
                ' the call's arguments, so its length must match the helper's parameters.
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlph_params() As System.Web.UI.WebControls.PlaceHolder
            Dim result As System.Web.UI.WebControls.PlaceHolder
            Dim holder As System.Web.UI.WebControls.PlaceHolder = New System.Web.UI.WebControls.PlaceHolder()
            ' The new placeholder is stored in the ph_params field, so other code reaches the same
            ' instance that is inserted into the tree.
            ph_params = holder
            holder.ID = "ph_params"
            Dim owner As editor_phone_params_paramseditorgroup_ascx = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = holder
            traceData(1) = Nothing
            traceData(2) = 247
            traceData(3) = 49
            traceData(4) = False
            owner.__PageInspector_SetTraceData(traceData)
            result = holder
            Return result
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
            Dim result As System.Web.UI.LiteralControl
            ' Closes the cell, row and table opened by the literal in __BuildControl__control2.
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("</td>" & vbCrLf & "    </tr>" & vbCrLf & "</table>")
            Dim owner As editor_phone_params_paramseditorgroup_ascx = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 296
            traceData(3) = 26
            traceData(4) = True
            owner.__PageInspector_SetTraceData(traceData)
            result = literal
            Return result
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(__ctrl As editor_phone_params_paramseditorgroup_ascx)
            ' The order is required: the placeholder is added between the two literals, so
            ' anything put in it renders inside the table cell. Changing the order would render it
            ' outside the table.
            Dim openingLiteral As System.Web.UI.LiteralControl = __BuildControl__control2()
            Dim holder As System.Web.UI.WebControls.PlaceHolder
            Dim closingLiteral As System.Web.UI.LiteralControl
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(openingLiteral)
            holder = __BuildControlph_params()
            parser.AddParsedSubObject(holder)
            closingLiteral = __BuildControl__control3()
            parser.AddParsedSubObject(closingLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' Base initialization runs before the child controls are added.
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub

    End Class
End Namespace
