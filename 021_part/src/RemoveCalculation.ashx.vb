Imports HelpersObnorelPublic.json

Public Class removeCalculation
    Implements System.Web.IHttpHandler

    Sub ProcessRequest(ByVal context As System.Web.HttpContext) Implements System.Web.IHttpHandler.ProcessRequest
        Dim sGuid As String = context.Request("guid")
        Dim nSuccess As Integer = 0

        ' Deletes the SYS_Calculations row whose GUID column matches the request's guid value;
        ' nSuccess becomes 1 only when this call returns True, otherwise it stays 0.
        If Queries2.Common.DELETE_FROM_TABLE("RemoveCalculation.ProcessRequest", AutoprovConsts.dbTables.SYS_Calculations, sGuid, "GUID") Then
            nSuccess = 1
        End If

        Dim nFields(0) As String
        ' The Integer flag is converted to the string "1" or "0", so the response is a one-element
        ' array.
        nFields(0) = nSuccess
        ResponseJSonObject(nFields)
    End Sub

    ReadOnly Property IsReusable() As Boolean Implements System.Web.IHttpHandler.IsReusable
        Get
            ' False means ASP.NET does not reuse this handler instance for later requests.
            Return False
        End Get
    End Property

End Class
