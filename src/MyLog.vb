Imports NLog

Module MyLog

    ''' <summary>
    ''' The logger is created when the module is first used; messages logged before InitLog runs are
    ''' not written to this file.
    ''' </summary>
    Public Logger As Logger = LogManager.GetCurrentClassLogger()
    Public theLogFileName As String = "log.txt"

    Public Sub InitLog()
        theLogFileName = IO.Path.Combine(MyInit.cDocAppPath, MyInit.cAppName & "_log.txt")

        ' Write to file with minimal configuration
        Dim config = New NLog.Config.LoggingConfiguration()
        ' The file rolls over above 99999 bytes or once a day, keeping at most three archives that
        ' are no older than three days.
        Dim logfile = New NLog.Targets.FileTarget("logfile") With {
            .FileName = theLogFileName,
            .MaxArchiveFiles = 3,
            .ArchiveAboveSize = 99999,
            .CreateDirs = True,
            .KeepFileOpen = True,
            .MaxArchiveDays = 3,
            .ArchiveEvery = NLog.Targets.FileArchivePeriod.Day
        }
        ' Every logger ("*") writes levels Debug through Fatal to this file; Trace messages are
        ' dropped.
        config.AddRule(NLog.LogLevel.Debug, NLog.LogLevel.Fatal, logfile, "*")

        LogManager.Configuration = config
    End Sub

End Module
