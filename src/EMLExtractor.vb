Imports System.IO
Imports MimeKit

Module EMLExtractor

    ''' <summary>
    ''' Keeps only the last path segment of a name, so "docs\a.pdf" gives "a.pdf" and the file is
    ''' written directly into the target folder; an empty name, "." or ".." throws
    ''' ArgumentException, which the caller's catch turns into a failed save.
    ''' </summary>
    Private Function LocalFileName(ByVal aName As String) As String
        Dim n As String = Path.GetFileName(aName)
        If String.IsNullOrEmpty(n) OrElse n = "." OrElse n = ".." Then
            Throw New ArgumentException(aName)
        End If
        Return n
    End Function

    Public Function ExtractZipFile(ByVal sFileWithPath As String) As Boolean
        Try
            MyConsole.WriteLine(STRINGS.MainFoundZipFile & sFileWithPath)
            Using archive As System.IO.Compression.ZipArchive = System.IO.Compression.ZipFile.OpenRead(sFileWithPath)
                ' Archives with at most three entries are unpacked next to the zip file; with four
                ' or more, for example "C:\out\pack.zip", they go into a new folder "C:\out\pack".
                ' Any failure, including an entry whose file already exists, ends in the catch and
                ' returns False.
                If archive.Entries.Count <= 3 Then
                    System.IO.Compression.ZipFileExtensions.ExtractToDirectory(archive, System.IO.Path.GetDirectoryName(sFileWithPath))
                    MyConsole.WriteLine(" - " & STRINGS.MainZipSaved & sFileWithPath)
                Else
                    Dim theDir As String
                    theDir = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(sFileWithPath), System.IO.Path.GetFileNameWithoutExtension(sFileWithPath))
                    System.IO.Directory.CreateDirectory(theDir)
                    System.IO.Compression.ZipFileExtensions.ExtractToDirectory(archive, theDir)
                    MyConsole.WriteLine(" - " & STRINGS.MainZipSaved & theDir)
                End If

            End Using
            Return True
        Catch ex As Exception
            MyConsole.WriteError(" - " & STRINGS.FileWrong & sFileWithPath)
            Return False
        End Try
    End Function

    Public Function SaveMimePartAsText(ByVal part As MimeEntity, ByVal aFileWithPath As String, ByVal aPath As String) As Boolean
        Try
            ' Any content type containing "text/plain" is saved as .txt and everything else, in
            ' practice text/html, as .html. The name comes from the source file, so "mail.eml"
            ' yields "mail.txt", and a second plain part yields "mail_1.txt".
            Dim fileType = If(part.ContentType?.ToString().Contains("text/plain"), ".txt", ".html")
            Dim fileName As String = Path.GetFileNameWithoutExtension(aFileWithPath) & fileType
            Dim filenameFinale As String = MyFile.GetFirstFreeFilename(Path.Combine(aPath, fileName))

            ' The cast throws for a part that is not a TextPart, and the catch reports that as a
            ' failed save.
            Dim textPart As TextPart = CType(part, TextPart)
            File.WriteAllText(filenameFinale, textPart.Text)
            MyConsole.WriteLine(" - " + STRINGS.MainAttachSaved & part.ContentType?.ToString())
            Return True
        Catch ex As Exception
            MyConsole.WriteError(STRINGS.FileWrong & aFileWithPath & " - " & ex.Message)
            Return False
        End Try
    End Function

    Public Function SaveMimePartAsAttachment(ByVal filePart As MimePart, ByVal aFileWithPath As String, ByVal aPath As String) As Boolean
        If MyOptions.bSkipJunk Then
            ' Junk filtering compares the extensions case-sensitively, so "sig.P7S" is still
            ' saved; skipped parts return False and are not counted by the caller.
            If filePart.FileName?.EndsWith(".p7s") OrElse filePart.FileName?.EndsWith(".xml") Then
                MyConsole.WriteLine(" - " & STRINGS.MainSkipped & filePart.FileName)
                Return False
            End If
        End If

        Try
            ' A part without a file name writes nothing and falls through to the final Return
            ' False.
            If Not String.IsNullOrEmpty(filePart.FileName) Then
                Dim filenameCompleto As String = Path.Combine(aPath, LocalFileName(filePart.FileName))
                filenameCompleto = MyFile.GetFirstFreeFilename(filenameCompleto)

                Using outputStream As FileStream = File.Create(filenameCompleto)
                    filePart.Content.DecodeTo(outputStream)
                End Using

                If MyOptions.bRecursive Then
                    ' In recursive mode a saved file ending in lowercase ".zip" is unpacked beside
                    ' it; the outcome of unpacking does not change the True returned for the save.
                    If filenameCompleto?.EndsWith(".zip") Then
                        ExtractZipFile(filenameCompleto)
                    End If
                End If
                Return True
            End If
        Catch ex As Exception
            MyConsole.WriteError(STRINGS.FileWrong & aFileWithPath & " - " & ex.Message)
            Return False
        End Try
        Return False
    End Function

    Public Function SaveMessagePartAsEML(ByVal part As MimeEntity, ByVal aFileWithPath As String, ByVal aPath As String) As Boolean
        ' Trailing dots are stripped from the folder path before any file name is built from it.
        aPath = aPath.TrimEnd("."c)
        Try
            Dim message As MimeMessage = CType(part, MessagePart).Message
            ' The name comes from the Content-Disposition file name, else the Content-Type name,
            ' with directories removed; when neither gives a usable name, a unique
            ' "all_<guid>.eml" is used.
            Dim filename As String = Path.GetFileName(If(part.ContentDisposition?.FileName, part.ContentType.Name))
            If String.IsNullOrEmpty(filename) OrElse filename = "." OrElse filename = ".." Then
                filename = "all_" & Guid.NewGuid.ToString & ".eml"
            End If
            Dim filenameCompleto As String = Path.Combine(aPath, filename)
            filenameCompleto = MyFile.GetFirstFreeFilename(filenameCompleto)

            Using outputStream As FileStream = File.Create(filenameCompleto)
                message.WriteTo(outputStream)
            End Using
            MyConsole.WriteLine(" - " & STRINGS.MainEMLSaved & StringExt.HeadAndTail(filenameCompleto, 60))
            If MyOptions.bRecursive Then
                ' Recursion reloads the saved .eml and extracts into the same folder, so nested
                ' messages of any depth all land in aPath; their counts are not added to the
                ' caller's.
                LoadEMLAndExtract(filenameCompleto, aPath)
            End If
            Return True
        Catch ex As Exception
            MyConsole.WriteError(STRINGS.FileWrong & aFileWithPath & " - " & ex.Message)
            Return False
        End Try
    End Function

    Public Function LoadEMLAndExtract(ByVal aFileWithPath As String, ByVal aPath As String) As Integer
        ' This extra silent check also keeps the line out of the log in silent mode, unlike other
        ' WriteLine calls, which always log.
        If Not MyOptions.bSilent Then MyConsole.WriteLine(STRINGS.MainProcessingFile & StringExt.HeadAndTail(aFileWithPath, 60))
        Dim countAttachments As Integer = 0
        Try
            Dim theMessage As MimeMessage = MimeMessage.Load(aFileWithPath)
            ' BodyParts yields the leaf parts of the message with multipart containers flattened,
            ' so each text part, attachment and attached message is visited once here.
            For Each part As MimeEntity In theMessage.BodyParts
                If TypeOf part Is MimePart Then
                    MyConsole.WriteLine(" - " & STRINGS.MainFound & " Mimepart - " & part.ContentType?.ToString())

                    If part.ContentType?.ToString().Contains("text/plain") OrElse part.ContentType?.ToString().Contains("text/html") Then
                        If SaveMimePartAsText(part, aFileWithPath, aPath) Then
                            countAttachments += 1
                        End If
                    End If

                    ' The text and attachment checks are independent, so a text part that also
                    ' carries a file name is saved both ways and counted twice.
                    Dim filePart As MimePart = CType(part, MimePart)
                    If Not filePart.FileName Is Nothing Then
                        If SaveMimePartAsAttachment(filePart, aFileWithPath, aPath) Then countAttachments += 1
                    End If
                End If

                If TypeOf part Is MessagePart Then
                    MyConsole.WriteLine(" - " & STRINGS.MainFound & " MessagePart - " & part.ContentType.ToString())
                    If SaveMessagePartAsEML(part, aFileWithPath, aPath) Then countAttachments += 1
                End If
            Next
        Catch ex As Exception
            ' A load or parse failure is logged and the count reached so far is returned, so 0 can
            ' mean either a message with no parts or an unreadable file.
            MyConsole.WriteError(STRINGS.FileWrong & aFileWithPath & " - " & ex.Message)
        End Try
        Return countAttachments
    End Function

End Module
