Module MyInit
    ''' <summary>
    ''' These start as bare names and become full paths under the user's Documents folder only once
    ''' InitVars has run.
    ''' </summary>
    Public cAppName As String = Reflection.Assembly.GetExecutingAssembly().GetName().Name
    Public cDocAppPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), cAppName)

    Public readmehtm_FILE As String = "README.html"
    ''' <summary>
    ''' Manifest resource names carry the root namespace prefix "uneml." in front of the embedded
    ''' file name.
    ''' </summary>
    Public readmehtm_RES As String = "uneml.README.html"
    Public leggimihtm_FILE As String = "LEGGIMI.html"
    Public leggimihtm_RES As String = "uneml.LEGGIMI.html"

    Public licenza_FILE As String = "licenza.txt"
    Public licenza_RES As String = "uneml.licenza.txt"
    Public license_FILE As String = "license.txt"
    Public license_RES As String = "uneml.license.txt"

    Public Sub InitVars()
        cAppName = Reflection.Assembly.GetExecutingAssembly().GetName().Name
        cDocAppPath = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), cAppName)
        Try
            ' If the folder cannot be created, the error is shown and the app waits for Enter,
            ' then ends with exit code -1.
            If Not System.IO.Directory.Exists(cDocAppPath) Then
                System.IO.Directory.CreateDirectory(cDocAppPath)
            End If
        Catch ex As Exception
            MyConsole.WriteError(STRINGS.Main_BLOCKINGERRORCREATINGDIRCTORY + cDocAppPath + System.Environment.NewLine + ex.ToString())
            Console.ReadLine()
            Environment.Exit(-1)
        End Try

        ' Reassigning here turns each documentation path into an absolute path inside cDocAppPath,
        ' and the --readme and --license switches depend on that.
        readmehtm_FILE = IO.Path.Combine(cDocAppPath, "README.html")
        leggimihtm_FILE = IO.Path.Combine(cDocAppPath, "LEGGIMI.html")
        licenza_FILE = IO.Path.Combine(cDocAppPath, "licenza.txt")
        license_FILE = IO.Path.Combine(cDocAppPath, "license.txt")
    End Sub

    Public Sub InitLanguage()
        ' l'inglese e' il default, in un secondo tempo gestire il multilingua
        If System.Globalization.CultureInfo.InstalledUICulture.TwoLetterISOLanguageName = "it" Then
            STRINGS.SetLangIta()
        End If
    End Sub

    Public Function CopyResourceStreamToFileIfNeeded(ByVal sDestFile As String, ByVal sResourceName As String) As Boolean
        ' An existing file is never overwritten, so an edited copy survives, and the method
        ' returns True in that case as well.
        If Not System.IO.File.Exists(sDestFile) Then
            Try
                Using theStream As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(sResourceName)
                    ' A missing resource is only logged, and control then reaches the final Return
                    ' True.
                    If (theStream IsNot Nothing) Then
                        ' il file esiste in risorsa
                        Using outputStream As IO.FileStream = System.IO.File.Create(sDestFile)
                            theStream.CopyTo(outputStream)
                            MyLog.Logger.Info("OK copy " & sDestFile)
                            Return True
                        End Using
                    Else
                        ' non ho trovato il file come risorsa, brutto segno...
                        MyLog.Logger.Error(STRINGS.FileGenericError + sDestFile)
                    End If
                End Using
            Catch ex As Exception
                MyLog.Logger.Error(STRINGS.FileGenericError + sDestFile + Environment.NewLine + ex.ToString())
                Return False
            End Try
        End If
        Return True
    End Function

    Public Function InitEmbeddedFiles() As Boolean
        Dim result As Boolean = False ' vero alla fine qualcosa e' stato copiato
        ' Or, unlike OrElse, evaluates every call, so all four files are attempted; the result is
        ' False only when all four copies throw.
        result = result Or CopyResourceStreamToFileIfNeeded(readmehtm_FILE, readmehtm_RES)
        result = result Or CopyResourceStreamToFileIfNeeded(leggimihtm_FILE, leggimihtm_RES)
        result = result Or CopyResourceStreamToFileIfNeeded(license_FILE, license_RES)
        result = result Or CopyResourceStreamToFileIfNeeded(licenza_FILE, licenza_RES)
        Return result
    End Function

End Module
