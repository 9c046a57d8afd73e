Module MyDesktopLink
    Public Sub appShortcutToDesktop()
        ' The operating system test runs at call time, so a single build takes this branch only
        ' when running on Windows.
        If System.Runtime.InteropServices.RuntimeInformation.IsOSPlatform(System.Runtime.InteropServices.OSPlatform.Windows) Then
            ' An Internet Shortcut to the program, written anew at each start
            Dim theLink As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), MyInit.cAppName & ".url")
            IO.File.WriteAllText(theLink, "[InternetShortcut]" & vbCrLf & "URL=file:///" & Environment.ProcessPath & vbCrLf)
        End If

    End Sub
End Module
