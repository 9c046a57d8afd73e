Module MyUpdate

    Public APPNAME As String = "uneml"

    Public SITEAPP As String = $"http://downloads.example/{APPNAME}.latest"
    Public SITEURL As String = $"http://downloads.example"

    ''' <summary>
    ''' True when the current millisecond ends in 8; for example 538 gives 8. So about one call in
    ''' ten returns True.
    ''' </summary>
    Private Function Chance_10_Percent() As Boolean
        Dim rndm As Integer = DateTime.Now.Millisecond
        Return (rndm Mod 10) = 8
    End Function

    ''' <summary>
    ''' Prints whether the site offers a newer version. A "0.0.0" from GetSiteVersion marks a failed
    ''' check, and then nothing is printed. When a newer version exists, the download site opens in
    ''' the browser about one time in ten.
    ''' </summary>
    Public Sub CheckUpdate()
        Dim siteVersion As String = GetSiteVersion(SITEAPP)

        Dim appVersion As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
        If (siteVersion <> "0.0.0") Then

            If (FoundNewVersion(siteVersion, appVersion)) Then
                MyConsole.WriteLine(STRINGS.UpdateFound + ": " + siteVersion)

                If (Chance_10_Percent()) Then

                    'Open site in Browser
                    ShellOpen(SITEURL)
                End If
            Else
                MyConsole.WriteLine(STRINGS.UpdateNotFound + ": " + siteVersion)
            End If
        End If
    End Sub

    Public Function FoundNewVersion(SiteVersion As String, AppVersion As String) As Boolean
        Dim siteV As System.Version = New System.Version(SiteVersion)
        Dim appV As System.Version = New System.Version(AppVersion)
        Return appV.CompareTo(siteV) = -1
    End Function

    Public Function GetSiteVersion(aURL As String) As String
        Try
            Dim ret As String
            Dim webRequest = CType(System.Net.WebRequest.Create(aURL), System.Net.HttpWebRequest)
            ' Waits at most 850 ms. Any failure is shown shortened to 52 characters plus "...",
            ' logged, and reported as "0.0.0".
            webRequest.Timeout = 850
            Using response As System.Net.HttpWebResponse = CType(webRequest.GetResponse, System.Net.HttpWebResponse),
                  reader As New System.IO.StreamReader(response.GetResponseStream)
                ret = reader.ReadToEnd
            End Using
            ' Text that is not a version number fails here as well.
            System.Version.Parse(ret)
            Return ret
        Catch ex As Exception
            MyConsole.WriteError(STRINGS.UpdateError + aURL + " - " + HeadAndTail(ex.ToString, 52))
            MyLog.Logger.Error(ex)
            Return "0.0.0"

        End Try

    End Function
End Module
