' The application's helper library (HelpersAutoprov): software template versions. In this project, beside the
' Structures.SoftwareTemplateFileInfo that GetVersionInfo gives.
Namespace Global.HelpersAutoprov

    Partial Public Class SoftwareNEW

        ''' <summary>"major.minor.build" as one comparable number (major*1000000 + minor*1000 + build);
        ''' missing or non-numeric parts count as 0.</summary>
        Public Shared Function SoftwareVersionToInteger(version As String) As Integer
            Dim parts() As String = If(version, "").Split("."c)
            Dim result As Integer = 0
            For i As Integer = 0 To 2
                Dim n As Integer = 0
                If i < parts.Length Then Integer.TryParse(parts(i).Trim, n)
                result = result * 1000 + Math.Min(n, 999)
            Next
            Return result
        End Function

    End Class

End Namespace
