Imports NLog

Module MyArgsSwitches
    Public Sub ProcessSwitches(ByVal args As String())
        ' Arguments are handled from left to right, so a switch's effect depends on where it
        ' appears. An option switch placed before a help or file-opening switch is already saved,
        ' and nothing after such a switch is ever read. When both forms of a pair appear, for
        ' example --silent followed by -v, the later one wins.
        For Each s In args
            ' ********************** HELP & CO
            Dim theArg As String = s.ToLower
            ' Help ends the process right after printing, with exit code 0.
            If theArg.Equals("--help") OrElse theArg.Equals("-h") Then
                MyConsole.ShowHelp()
                MyConsole.ExitApp()
            End If
            If theArg.Equals("--log") Then
                ' The log path is a full path only after MyLog.InitLog has run; before that it is
                ' the bare name "log.txt", looked up in the current directory.
                If System.IO.File.Exists(MyLog.theLogFileName) Then
                    MyShell.ShellOpen(MyLog.theLogFileName)
                    MyConsole.ExitApp()
                Else
                    MyConsole.ExitAppWithErrorMsg(STRINGS.FileNotExists & MyLog.theLogFileName)
                End If
            End If
            If theArg.Equals("--license") Then
                Dim theFile As String
                ' An Italian installed UI culture picks the Italian license, and every other
                ' language gets the English one. These paths come from MyInit.InitVars and stay
                ' bare file names if it has not run.
                If System.Globalization.CultureInfo.InstalledUICulture.TwoLetterISOLanguageName = "it" Then
                    theFile = MyInit.licenza_FILE
                Else
                    theFile = MyInit.license_FILE
                End If
                If System.IO.File.Exists(theFile) Then
                    MyShell.ShellOpen(theFile)
                    MyConsole.ExitApp()
                Else
                    MyConsole.ExitAppWithErrorMsg(STRINGS.FileNotExists & theFile)
                End If
            End If
            If theArg.Equals("--readme") Then
                Dim theFile As String
                ' The same rule as for the license applies here: only an "it" culture gets
                ' LEGGIMI.html.
                If System.Globalization.CultureInfo.InstalledUICulture.TwoLetterISOLanguageName = "it" Then
                    theFile = MyInit.leggimihtm_FILE
                Else
                    theFile = MyInit.readmehtm_FILE
                End If
                If System.IO.File.Exists(theFile) Then
                    MyShell.ShellOpen(theFile)
                    MyConsole.ExitApp()
                Else
                    MyConsole.ExitAppWithErrorMsg(STRINGS.FileNotExists & theFile)
                End If
            End If
            If theArg.Equals("--openopt") OrElse theArg.Equals("-oo") Then
                ' This opens the options file itself with the shell so its persisted settings can
                ' be edited directly; if the file is absent, the app exits with -1 and an error.
                Dim theFileWithPath As String = MyOptions.theConfigFile
                If System.IO.File.Exists(theFileWithPath) Then
                    MyShell.ShellOpen(theFileWithPath)
                    MyConsole.ExitApp()
                Else
                    MyConsole.ExitAppWithErrorMsg(STRINGS.FileNotExists & theFileWithPath)
                End If
            End If

            ' ********************** OPTIONS
            If theArg.Equals("--silent") OrElse theArg.Equals("-s") Then
                ' Each option switch changes the in-memory flag for this run and also writes "1"
                ' or "0" under its key, so the next run starts with the same setting.
                MyOptions.bSilent = True
                MyOptions.AddOrUpdateAppSettings("Silent", "1")
                ' bSilent is already True at this point, so MyConsole.WriteLine sends this
                ' confirmation only to the log, while the -v confirmation below is also printed.
                MyConsole.WriteLine(STRINGS.OptionsSilent & MyOptions.GetAutoSilentState)
            ElseIf theArg.Equals("--verbose") OrElse theArg.Equals("-v") Then
                MyOptions.bSilent = False
                MyOptions.AddOrUpdateAppSettings("Silent", "0")
                MyConsole.WriteLine(STRINGS.OptionsSilent & MyOptions.GetAutoSilentState)
            End If
            If theArg.Equals("--skipjunk") OrElse theArg.Equals("-sj") Then
                MyOptions.bSkipJunk = True
                MyOptions.AddOrUpdateAppSettings("SkipJunk", "1")
                MyConsole.WriteLine(STRINGS.OptionsSkipJunk & MyOptions.GetAutoSkipJunkState)
            ElseIf theArg.Equals("--noskip") OrElse theArg.Equals("-ns") Then
                MyOptions.bSkipJunk = False
                MyOptions.AddOrUpdateAppSettings("SkipJunk", "0")
                MyConsole.WriteLine(STRINGS.OptionsSkipJunk & MyOptions.GetAutoSkipJunkState)
            End If
            If theArg.Equals("--recursive") OrElse theArg.Equals("-r") Then
                MyOptions.bRecursive = True
                MyOptions.AddOrUpdateAppSettings("Recursive", "1")
                MyConsole.WriteLine(STRINGS.OptionsRecursive & MyOptions.GetAutoRecursiveState)
            ElseIf theArg.Equals("--norec") OrElse theArg.Equals("-nr") Then
                MyOptions.bRecursive = False
                MyOptions.AddOrUpdateAppSettings("Recursive", "0")
                MyConsole.WriteLine(STRINGS.OptionsRecursive & MyOptions.GetAutoRecursiveState)
            End If

            If theArg.Equals("--desklink") OrElse theArg.Equals("-dl") Then
                MyOptions.bDesktopLink = True
                MyOptions.AddOrUpdateAppSettings("DesktopLink", "1")
                MyConsole.WriteLine(STRINGS.OptionLinkOnDesktop & MyOptions.GetAutoDesktopLinkState)
            ElseIf theArg.Equals("--nolink") OrElse theArg.Equals("-nl") Then
                MyOptions.bDesktopLink = False
                MyOptions.AddOrUpdateAppSettings("DesktopLink", "0")
                MyConsole.WriteLine(STRINGS.OptionLinkOnDesktop & MyOptions.GetAutoDesktopLinkState)
            End If

            If theArg.Equals("--subdir") OrElse theArg.Equals("-cs") Then
                MyOptions.bCreateSubdir = True
                MyOptions.AddOrUpdateAppSettings("CreateSubdir", "1")
                MyConsole.WriteLine(STRINGS.OptionCreateSubdir & MyOptions.GetAutoCreateSubdirState)
            ElseIf theArg.Equals("--nodir") OrElse theArg.Equals("-nd") Then
                MyOptions.bCreateSubdir = False
                MyOptions.AddOrUpdateAppSettings("CreateSubdir", "0")
                MyConsole.WriteLine(STRINGS.OptionCreateSubdir & MyOptions.GetAutoCreateSubdirState)
            End If
        Next
    End Sub

End Module
