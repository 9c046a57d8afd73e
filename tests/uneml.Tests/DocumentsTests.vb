''' <summary>
''' The first start, the switches that open files and the Italian texts.
''' Without a desktop, xdg-open hands a file to the command in BROWSER, so BROWSER=cat prints it.
''' </summary>
Public Class DocumentsTests

    <Fact>
    Public Sub FirstStart_MakesSettingsLogAndDocuments()
        Using s As New Sandbox()
            s.Run()
            ' The first start is given no arguments, yet it must still leave both language
            ' versions of the readme and the licence, the settings file and the log in
            ' Documents/uneml under the sandbox HOME.
            For Each f In {"README.html", "LEGGIMI.html", "license.txt", "licenza.txt", "uneml.dll.config", "uneml_log.txt"}
                Assert.True(File.Exists(Path.Combine(s.AppDir, f)), f)
            Next
            Dim config = File.ReadAllText(Path.Combine(s.AppDir, "uneml.dll.config"))
            ' The first start writes these four options as on (value 1), while Silent must not
            ' appear in the file at all.
            For Each key In {"SkipJunk", "Recursive", "DesktopLink", "CreateSubdir"}
                Assert.Contains("<add key=""" & key & """ value=""1"" />", config)
            Next
            Assert.DoesNotContain("Silent", config)
            Assert.DoesNotContain("The file is corrupted", File.ReadAllText(Path.Combine(s.AppDir, "uneml_log.txt")))
        End Using
    End Sub

    <Theory>
    <InlineData("--readme", "en_US.UTF-8", "<title>uneml - README</title>")>
    <InlineData("--license", "en_US.UTF-8", "uneml - LICENSE AGREEMENT")>
    <InlineData("--license", "it_IT.UTF-8", "uneml - ACCORDO DI LICENZA")>
    <InlineData("--log", "en_US.UTF-8", "|INFO|uneml.MyLog|*** uneml - 1.0.0.0")>
    <InlineData("--openopt", "en_US.UTF-8", "<add key=""CreateSubdir"" value=""1"" />")>
    Public Sub OpenSwitches_OpenTheirFileWithXdgOpen(switch As String, lang As String, expected As String)
        Using s As New Sandbox()
            ' LANG picks which language's file is opened, as the two licence rows show; with
            ' BROWSER=cat the file's contents arrive on standard output, which is what r.Out is
            ' checked against.
            s.Env("LANG") = lang
            s.Env("BROWSER") = "cat"
            Dim r = s.Run(switch)
            Assert.Equal(0, r.Code)
            Assert.Contains(expected, r.Out)
        End Using
    End Sub

    <Fact>
    Public Sub Italian_HelpIsItalian()
        Using s As New Sandbox()
            ' Only LANG has to be set, because Sandbox.Run already removes LC_ALL, LC_MESSAGES and
            ' LANGUAGE, so nothing else can override the language.
            s.Env("LANG") = "it_IT.UTF-8"
            Dim r = s.Run("--help")
            Assert.Contains("*** Sintassi:", r.Out)
            Assert.Contains("Modo ricorsivo di estrazione => ON", r.Out)
            Assert.Contains("Linguaggio corrente: it", r.Out)
        End Using
    End Sub

End Class
