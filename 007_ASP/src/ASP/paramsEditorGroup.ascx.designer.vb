Option Strict On
Option Explicit On


Namespace ASP
    Partial Public Class editor_phone_params_paramseditorgroup_ascx
        
    End Class
End Namespace
