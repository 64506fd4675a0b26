' The application's software setup: signing a downloaded template for the vendor.
Partial Public Class Setup

    ''' <summary>Signs the program at path (Authenticode) with the vendor's certificate (codesign.spc) and key
    ''' (codesign.pvk) from the app-data folder, through Mono's signcode; without them the file stays as it is.</summary>
    Public Shared Sub SignSoftware(path As String)
        Dim spc As String = Consts.ConfigManager.APP_DATA_FOLDER & "codesign.spc"
        Dim pvk As String = Consts.ConfigManager.APP_DATA_FOLDER & "codesign.pvk"
        If Not IO.File.Exists(spc) OrElse Not IO.File.Exists(pvk) Then Exit Sub
        Dim psi As New Diagnostics.ProcessStartInfo("signcode", String.Format("-spc ""{0}"" -v ""{1}"" ""{2}""", spc, pvk, path)) With {.UseShellExecute = False}
        Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
            p.WaitForExit()
        End Using
    End Sub

End Class
