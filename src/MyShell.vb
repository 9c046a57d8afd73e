Imports System.IO

Module MyShell
    ''' <summary>
    ''' Expands environment variables and uses the full current directory when there is no folder
    ''' part, so "a.eml" becomes the working directory joined with "a.eml". Returns an empty string
    ''' when no such file exists.
    ''' </summary>
    Function ExpandFilePath(ByVal arg As String) As String
        Dim a As String = Environment.ExpandEnvironmentVariables(arg)
        Dim path As String = System.IO.Path.GetDirectoryName(a)
        If path.Length = 0 Then
            path = System.IO.Path.GetFullPath(".")
        End If
        Dim fp = System.IO.Path.GetFileName(a)
        Dim f = System.IO.Path.Combine(path, fp)
        If (Not File.Exists(f)) Then
            Return ""
        End If
        Return f
    End Function
    ''' <summary>
    ''' Passes each argument's file-name part to Directory.GetFiles as a search pattern, so * and ?
    ''' work in the name only: "mail\*.eml" yields every .eml in mail. Matches keep argument order.
    ''' An argument matching nothing, or naming a folder that does not exist, adds nothing, and a
    ''' file matched by two arguments appears twice.
    ''' </summary>
    Function ExpandFilePaths(ByVal args() As String) As List(Of String)
        Dim ret As New List(Of String)
        For Each arg As String In args
            Dim a As String = Environment.ExpandEnvironmentVariables(arg)
            Dim path As String = System.IO.Path.GetDirectoryName(a)
            If path.Length = 0 Then
                path = System.IO.Path.GetFullPath(".")
            End If

            Dim fp = System.IO.Path.GetFileName(a)
            If Not Directory.Exists(path) Then Continue For
            Dim fls = Directory.GetFiles(path, fp)

            For Each f In fls
                If (File.Exists(f)) Then ret.Add(f)
            Next

        Next

        Return ret
    End Function

    ''' <summary>
    ''' Starts the platform's opener and does not wait for it: xdg-open on Linux, open on macOS, and
    ''' shell execution with the OPEN verb on Windows, minimized, in the file's folder.
    ''' </summary>
    Sub ShellOpen(ByVal aFile As String)
        Using p As New Process
            p.StartInfo.UseShellExecute = False

            If (System.Runtime.InteropServices.RuntimeInformation.IsOSPlatform(System.Runtime.InteropServices.OSPlatform.Linux)) Then
                p.StartInfo.FileName = "xdg-open"
                p.StartInfo.ArgumentList.Add(aFile)


            ElseIf (System.Runtime.InteropServices.RuntimeInformation.IsOSPlatform(System.Runtime.InteropServices.OSPlatform.OSX)) Then
                p.StartInfo.FileName = "open"
                p.StartInfo.ArgumentList.Add(aFile)

            ElseIf (System.Runtime.InteropServices.RuntimeInformation.IsOSPlatform(System.Runtime.InteropServices.OSPlatform.Windows)) Then
                p.StartInfo.UseShellExecute = True
                p.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
                p.StartInfo.WorkingDirectory = System.IO.Path.GetDirectoryName(aFile)
                p.StartInfo.FileName = aFile
                p.StartInfo.Verb = "OPEN"
            End If
            MyLog.Logger.Info("Starting " & p.StartInfo.FileName)
            p.Start()
        End Using
    End Sub
End Module
