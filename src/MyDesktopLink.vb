Module MyDesktopLink
    Public Sub appShortcutToDesktop()
        ' The operating system test runs at call time, so a single build takes this branch only
        ' when running on Windows.
        If System.Runtime.InteropServices.RuntimeInformation.IsOSPlatform(System.Runtime.InteropServices.OSPlatform.Windows) Then
            ' runs on Windows
        End If

    End Sub
End Module
