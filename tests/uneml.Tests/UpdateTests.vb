''' <summary>
''' Runs the program once per test against the local update-site server, using a temporary folder
''' that may hold a uneml.latest file, and checks what the program reports about the version it
''' finds. RunAgainstSite first picks a free loopback port and starts the server on it. It then
''' waits for the server's first output line, points http_proxy at the server and extracts a small
''' mail. The server process is killed whether or not the run succeeds. The collection definition
''' makes xUnit run these tests without other collections running at the same time.
''' </summary>
<CollectionDefinition("update site", DisableParallelization:=True)>
Public Class UpdateSiteCollection
End Class

''' <summary>
''' The update check at every start, against the stand-in for the download site, reached
''' through http_proxy. These run alone, because the check waits at most 850 ms. BROWSER=true keeps
''' the one-in-ten opening of the site from starting anything.
''' </summary>
<Collection("update site")>
Public Class UpdateTests

    Private Shared Function RunAgainstSite(latest As String) As (Code As Integer, Out As String, Err As String)
        Using s As New Sandbox()
            Dim site = Path.Combine(s.Root, "site")
            Directory.CreateDirectory(site)
            If latest IsNot Nothing Then File.WriteAllText(Path.Combine(site, "uneml.latest"), latest)
            ' Port 0 lets the system pick a free loopback port, which is read back and released so
            ' the server can bind it.
            Dim free As New TcpListener(IPAddress.Loopback, 0)
            free.Start()
            Dim port = CType(free.LocalEndpoint, IPEndPoint).Port
            free.Stop()
            Dim psi As New ProcessStartInfo("dotnet") With {.RedirectStandardOutput = True}
            psi.ArgumentList.Add(Path.Combine(AppContext.BaseDirectory, "update-site.dll"))
            psi.ArgumentList.Add(site)
            psi.ArgumentList.Add(port.ToString())
            Using stub = Process.Start(psi)
                Try
                    ' The server prints one line once it is listening, so after this read the port
                    ' is open before the program starts.
                    stub.StandardOutput.ReadLine()
                    s.Env("http_proxy") = "http://127.0.0.1:" & port
                    s.Env("BROWSER") = "true"
                    s.WriteMail("mail", "body")
                    Return s.Run("mail.eml")
                Finally
                    stub.Kill()
                End Try
            End Using
        End Using
    End Function

    <Fact>
    Public Sub NewerVersion_IsReported()
        Dim r = RunAgainstSite("99.0.0")
        Assert.Contains("Found on the site an update to version : 99.0.0", r.Out)
        Assert.Equal("", r.Err)
    End Sub

    <Fact>
    Public Sub OwnVersion_IsUpToDate()
        Dim r = RunAgainstSite("1.0.0.0")
        Assert.Contains("The app is yet updated at version : 1.0.0.0", r.Out)
        Assert.DoesNotContain("Found on the site", r.Out)
    End Sub

    <Fact>
    Public Sub MissingFileOrNoVersion_GivesErrorAndTheRunGoesOn()
        ' With Nothing, no uneml.latest is written, so the server answers 404; with "Not Found",
        ' the file exists but holds no version. Both cases must print the error, and the run still
        ' extracts 2 files, the text body and the HTML body.
        For Each latest In {Nothing, "Not Found"}
            Dim r = RunAgainstSite(latest)
            Assert.Contains("! Error updating from site http://downloads.example/uneml.latest", r.Err)
            Assert.Contains("Extracted files are n. 2", r.Out)
        Next
    End Sub

End Class
