''' <summary>
''' A temporary user for one test: HOME holds a Documents folder, Work is the working folder where
''' the .eml files are written, and Run starts the built program there as "dotnet uneml.dll ARGS",
''' with an English locale, no proxy and no input.
''' </summary>
Public Class Sandbox
    Implements IDisposable

    ''' <summary>
    ''' Each sandbox gets its own randomly named folder under the temp path, so two sandboxes share
    ''' no files; Dispose deletes the whole tree.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "uneml-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Home As String = Path.Combine(Root, "home")
    Public ReadOnly Work As String = Path.Combine(Root, "work")
    ''' <summary>
    ''' Where the program keeps its settings, log and documents: inside the Documents folder of the
    ''' sandbox HOME.
    ''' </summary>
    Public ReadOnly AppDir As String = Path.Combine(Home, "Documents", "uneml")
    ''' <summary>
    ''' Tests fill Env before calling Run. Its entries are applied last, so they override both the
    ''' inherited environment and the variables Run removes.
    ''' </summary>
    Public ReadOnly Env As New Dictionary(Of String, String) From {{"LANG", "en_US.UTF-8"}}

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Home, "Documents"))
        Directory.CreateDirectory(Work)
    End Sub

    Public Function Run(ParamArray args() As String) As (Code As Integer, Out As String, Err As String)
        Dim psi As New ProcessStartInfo("dotnet") With {
            .WorkingDirectory = Work,
            .RedirectStandardInput = True,
            .RedirectStandardOutput = True,
            .RedirectStandardError = True
        }
        ' uneml.dll is taken from the test assembly's own output folder.
        psi.ArgumentList.Add(Path.Combine(AppContext.BaseDirectory, "uneml.dll"))
        For Each a In args
            psi.ArgumentList.Add(a)
        Next
        psi.Environment("HOME") = Home
        ' Locale and proxy variables inherited from the machine are removed, so only LANG from Env
        ' sets the language, and no proxy is used unless a test adds one to Env.
        For Each v In {"LC_ALL", "LC_MESSAGES", "LANGUAGE", "http_proxy", "HTTP_PROXY", "all_proxy", "ALL_PROXY"}
            psi.Environment.Remove(v)
        Next
        For Each kv In Env
            psi.Environment(kv.Key) = kv.Value
        Next
        Using p = Process.Start(psi)
            ' Closing standard input at once gives the program end of input, so a read from the
            ' console returns instead of blocking.
            p.StandardInput.Close()
            ' Both streams are drained at the same time before the wait. Reading one to the end
            ' first could stall if the process fills the other pipe.
            Dim out = p.StandardOutput.ReadToEndAsync()
            Dim err = p.StandardError.ReadToEndAsync()
            p.WaitForExit()
            Return (p.ExitCode, out.Result, err.Result)
        End Using
    End Function

    ''' <summary>Writes NAME.eml in Work: a text and an HTML body, then the given attachments.</summary>
    Public Sub WriteMail(name As String, body As String, ParamArray attachments() As MimeEntity)
        Mail(body, attachments).WriteTo(Path.Combine(Work, name & ".eml"))
    End Sub

    Public Shared Function Mail(body As String, ParamArray attachments() As MimeEntity) As MimeMessage
        ' The HTML body wraps the text in a p element, which ExtractTests looks for in the saved
        ' .html file.
        Dim b As New BodyBuilder With {.TextBody = body, .HtmlBody = "<p>" & body & "</p>"}
        For Each a In attachments
            b.Attachments.Add(a)
        Next
        Dim m As New MimeMessage()
        m.From.Add(MailboxAddress.Parse("a@example.org"))
        m.To.Add(MailboxAddress.Parse("b@example.org"))
        m.Subject = body
        m.Body = b.ToMessageBody()
        Return m
    End Function

    Public Shared Function Attachment(fileName As String, data As Byte()) As MimeEntity
        ' Every attachment, including the zips and whatever Zip builds, is typed
        ' application/octet-stream and sent as Base64.
        Return New MimePart("application", "octet-stream") With {
            .FileName = fileName,
            .Content = New MimeContent(New MemoryStream(data)),
            .ContentTransferEncoding = ContentEncoding.Base64
        }
    End Function

    Public Shared Function AttachedMail(fileName As String, message As MimeMessage) As MimeEntity
        ' The message is wrapped as an attached message part whose disposition carries fileName.
        Dim part As New MessagePart With {.Message = message}
        part.ContentDisposition = New ContentDisposition(ContentDisposition.Attachment) With {.FileName = fileName}
        Return part
    End Function

    ''' <summary>A .zip whose entries, FILENAME.e0.txt, FILENAME.e1.txt…, hold "entry 0", "entry 1"…</summary>
    Public Shared Function Zip(fileName As String, entries As Integer) As MimeEntity
        Dim ms As New MemoryStream()
        ' Passing True for leaveOpen keeps ms usable after the archive is disposed. Disposing is
        ' what finishes the zip, so ToArray must come after End Using.
        Using archive As New ZipArchive(ms, ZipArchiveMode.Create, True)
            For i = 0 To entries - 1
                Using w As New StreamWriter(archive.CreateEntry(fileName & ".e" & i & ".txt").Open())
                    w.Write("entry " & i)
                End Using
            Next
        End Using
        Return Attachment(fileName, ms.ToArray())
    End Function

    Public Function HasFile(relative As String) As Boolean
        Return File.Exists(Path.Combine(Work, relative))
    End Function

    Public Function ReadWork(relative As String) As String
        Return File.ReadAllText(Path.Combine(Work, relative))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' An IOException during cleanup is swallowed so that it does not fail a test that has
            ' already passed its asserts.
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
