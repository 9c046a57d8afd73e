Imports System.IO

''' <summary>
''' Holds the option flags shared across the program; InitConfig fills them from the settings file
''' and AddOrUpdateAppSettings writes values back.
''' </summary>
Public Module MyOptions
    Public theConfigFile As String = ""
    ''' <summary>
    ''' These defaults apply only until InitConfig runs. Silent is not in the file InitConfig
    ''' writes, so it reads as False unless a Silent key set to "1" is added later.
    ''' </summary>
    Public bSilent As Boolean = False
    Public bSkipJunk As Boolean = True
    Public bRecursive As Boolean = True
    Public bDesktopLink As Boolean = True
    Public bCreateSubdir As Boolean = True

    Public Sub InitConfig()

        ' The settings file sits in MyInit.cDocAppPath and is named after MyInit.cAppName plus
        ' ".dll.config". A missing file is created with four options, all set to "1".
        theConfigFile = Path.Combine(MyInit.cDocAppPath, MyInit.cAppName & ".dll.config")
        If Not File.Exists(theConfigFile) Then
            File.WriteAllText(theConfigFile, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf &
    "    <configuration>" & vbCrLf &
    "        <appSettings>" & vbCrLf &
    "            <add key=""SkipJunk"" value=""1"" />" & vbCrLf &
    "            <add key=""Recursive"" value=""1"" />" & vbCrLf &
    "            <add key=""DesktopLink"" value=""1"" />" & vbCrLf &
    "            <add key=""CreateSubdir"" value=""1"" />" & vbCrLf &
        "        </appSettings>" & vbCrLf &
    "    </configuration>")
        End If
        ' The file is set before the first AppSettings read below, because those reads depend on
        ' which file is loaded. A flag is True only for the exact text "1"; a missing key gives
        ' Nothing, which is not equal to "1", so the flag becomes False.
        AppDomain.CurrentDomain.SetData("APP_CONFIG_FILE", theConfigFile)
        bSilent = (System.Configuration.ConfigurationManager.AppSettings("Silent") = "1")
        bSkipJunk = (System.Configuration.ConfigurationManager.AppSettings("SkipJunk") = "1")
        bRecursive = (System.Configuration.ConfigurationManager.AppSettings("Recursive") = "1")
        bDesktopLink = (System.Configuration.ConfigurationManager.AppSettings("DesktopLink") = "1")
        bCreateSubdir = (System.Configuration.ConfigurationManager.AppSettings("CreateSubdir") = "1")
    End Sub
    ''' <summary>
    ''' These functions read the stored value, not the cached b fields. So after
    ''' AddOrUpdateAppSettings they report the new setting while the fields keep their InitConfig
    ''' values. Only "1" yields "ON".
    ''' </summary>
    Public Function GetAutoSilentState() As String
        If (System.Configuration.ConfigurationManager.AppSettings("Silent") <> "1") Then
            Return "OFF"
        End If
        Return "ON"

    End Function
    Public Function GetAutoSkipJunkState() As String
        If (System.Configuration.ConfigurationManager.AppSettings("SkipJunk") <> "1") Then
            Return "OFF"
        End If
        Return "ON"
    End Function
    Public Function GetAutoRecursiveState() As String
        If (System.Configuration.ConfigurationManager.AppSettings("Recursive") <> "1") Then
            Return "OFF"
        End If
        Return "ON"
    End Function
    Public Function GetAutoDesktopLinkState() As String
        If (System.Configuration.ConfigurationManager.AppSettings("DesktopLink") <> "1") Then
            Return "OFF"
        End If
        Return "ON"
    End Function

    Public Function GetAutoCreateSubdirState() As String
        If (System.Configuration.ConfigurationManager.AppSettings("CreateSubdir") <> "1") Then
            Return "OFF"
        End If
        Return "ON"
    End Function

    Public Sub AddOrUpdateAppSettings(ByVal key As String, ByVal value As String)
        Try
            ' Adds the key if absent, otherwise overwrites it, then saves only the changed part.
            ' The refresh makes later AppSettings reads return the new value.
            Dim configFile As System.Configuration.Configuration = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)
            Dim settings As System.Configuration.KeyValueConfigurationCollection = configFile.AppSettings.Settings
            If (settings(key) Is Nothing) Then
                settings.Add(key, value)
            Else
                settings(key).Value = value
            End If
            configFile.Save(System.Configuration.ConfigurationSaveMode.Modified)
            System.Configuration.ConfigurationManager.RefreshSection(configFile.AppSettings.SectionInformation.Name)
        Catch e As System.Configuration.ConfigurationErrorsException

            ' Only configuration errors are caught here.
            System.Console.WriteLine(STRINGS.OptionsWriteError & e.ToString())
        End Try

    End Sub

End Module
