Module Program
    Sub Main(args As String())

        ' Language comes first so that every later message uses the chosen strings. InitConfig
        ' must run before bDesktopLink is read, because it loads that flag.
        MyInit.InitLanguage()
        MyInit.InitVars()
        MyLog.InitLog()
        MyOptions.InitConfig()
        MyInit.InitEmbeddedFiles()

        MyConsole.ShowTitle()

        If (MyOptions.bDesktopLink) Then
            MyDesktopLink.appShortcutToDesktop()
        End If

        ' CheckUpdates
        MyUpdate.CheckUpdate()
        MyConsole.WriteLine("")


        If (args.Count < 1) Then
            MyConsole.ExitAppWithErrorMsg(STRINGS.MainNoArguments)
        End If
        'Process Switches with APPSWITCHES class
        MyArgsSwitches.ProcessSwitches(args)


        Dim totExtractedFiles As Integer = 0

        ' args contains one or more files or wildcards
        ' ExpandFilePaths:
        ' - expands wildcards e relative paths
        ' - unify args in one list
        ' - makes us aware of the number of files to process

        Dim fs = MyShell.ExpandFilePaths(args)
        Dim n As Integer = fs.Count
        ' Reached when arguments exist but none matches an existing file, for example a pattern
        ' with no hits.
        If (n < 1) Then
            MyConsole.ExitAppWithMsg(STRINGS.MainNoArguments)
        End If

        ' Launch the process for every file in the list

        For i As Integer = 0 To fs.Count - 1

            Dim f As String = fs(i)
            'Directory where to save attachments
            Dim attachDirName As String = MyFile.CreaDirectoryDaNomeFile(f)

            ' Each file gets a progress prefix, for example "3/10 - " for the third of ten. The
            ' count returned by LoadEMLAndExtract is added to the total.
            Console.Write((i + 1).ToString & "/" & n.ToString & " - ")
            totExtractedFiles = totExtractedFiles +
                    EMLExtractor.LoadEMLAndExtract(f, attachDirName)
        Next

        ' Silent mode skips the totals only; ExitApp runs in either case.
        If (Not MyOptions.bSilent) Then
            MyConsole.WriteLine(STRINGS.MainProcessedXFIles & n.ToString)
            MyConsole.WriteLine(STRINGS.MainExtracedXFIles & totExtractedFiles.ToString)

        End If
        MyConsole.ExitApp()

    End Sub

End Module
