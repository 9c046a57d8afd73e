Imports NLog

Module MyConsole
    ''' <summary>
    ''' Logs and prints the error, then ends the process with exit code -1, so nothing after a call
    ''' to it ever runs.
    ''' </summary>
    Public Sub ExitAppWithErrorMsg(ByVal anExitMsg As String)
        WriteError(anExitMsg)
        Environment.Exit(-1)
    End Sub

    Public Sub ExitAppWithMsg(ByVal anExitMsg As String)
        WriteLine(anExitMsg)
        Environment.Exit(0)
    End Sub

    Public Sub ExitApp()
        Environment.Exit(0)
    End Sub

    Public Sub ShowTitle()
        Dim appName As String = Reflection.Assembly.GetExecutingAssembly.GetName.Name
        Dim appVersion As String = Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
        WriteLine("**************************************************************************************")
        WriteLine("*** " & appName & " - " & appVersion)
        WriteLine(STRINGS.ConsoleCopyright)
        WriteLine("**************************************************************************************")
    End Sub

    Public Sub ShowHelp()
        ' Help goes straight to Console instead of through WriteLine, so it is printed even in
        ' silent mode and is never logged.
        Console.WriteLine(STRINGS.ConsoleHelp)
        Console.WriteLine(STRINGS.OptionsSilent & MyOptions.GetAutoSilentState)
        Console.WriteLine(STRINGS.OptionsSkipJunk & MyOptions.GetAutoSkipJunkState)
        Console.WriteLine(STRINGS.OptionsRecursive & MyOptions.GetAutoRecursiveState)
        Console.WriteLine(STRINGS.OptionLinkOnDesktop & MyOptions.GetAutoDesktopLinkState)
        Console.WriteLine(STRINGS.OptionCreateSubdir & MyOptions.GetAutoCreateSubdirState)
        Console.WriteLine(STRINGS.ConsoleLanguage & Globalization.CultureInfo.InstalledUICulture.TwoLetterISOLanguageName)
    End Sub

    ''' <summary>
    ''' Silent mode only hides console output; every line is still written to the log at Info level.
    ''' </summary>
    Public Sub WriteLine(ByVal s As String)
        If Not MyOptions.bSilent Then
            Console.WriteLine(s)
        End If
        ' Write to log file using the NLog Logger instance 
        MyLog.Logger.Info(s)
    End Sub

    Public Sub WriteError(ByVal s As String)
        If Not MyOptions.bSilent Then
            ' Errors go to standard error rather than standard output, and the console text is
            ' passed through HeadAndTail with 2040, while the log always receives the full
            ' message.
            Console.Error.WriteLine(STRINGS.ConsoleError & StringExt.HeadAndTail(s, 2040))
        End If
        ' *** Scrive nel file di Log
        MyLog.Logger.Error(s)
    End Sub

End Module
