''' <summary>What a run on .eml files saves, prints and logs.</summary>
Public Class ExtractTests

    <Fact>
    Public Sub Extract_SavesBodiesAndAttachmentsOfEveryMatchedMail()
        Using s As New Sandbox()
            ' Each mail gives three files, its text body, its HTML body and its attachment, so two
            ' mails give the 6 extracted files checked below.
            s.WriteMail("one", "first body", Sandbox.Attachment("a.bin", {0, 1, 2, 255}))
            s.WriteMail("two", "second body", Sandbox.Attachment("b.txt", Text.Encoding.UTF8.GetBytes("bee")))
            Dim r = s.Run("*.eml")
            Assert.Equal(0, r.Code)
            Assert.Contains("first body", s.ReadWork("one/one.txt"))
            Assert.Contains("<p>first body</p>", s.ReadWork("one/one.html"))
            ' The zero bytes and the 255 byte show that the attachment is written as raw bytes,
            ' not decoded as text.
            Assert.Equal(New Byte() {0, 1, 2, 255}, File.ReadAllBytes(Path.Combine(s.Work, "one/a.bin")))
            Assert.Contains("second body", s.ReadWork("two/two.txt"))
            Assert.Contains("<p>second body</p>", s.ReadWork("two/two.html"))
            Assert.Equal("bee", s.ReadWork("two/b.txt"))
            Assert.Contains("Processed files are n. 2", r.Out)
            Assert.Contains("Extracted files are n. 6", r.Out)

            ' A name already taken gets _1, so a second run keeps the first files.
            s.Run("one.eml")
            Assert.Contains("first body", s.ReadWork("one/one_1.txt"))
            ' Only the length of the renamed copy is checked; its content was already compared
            ' byte for byte as a.bin in the first run.
            Assert.Equal(4, File.ReadAllBytes(Path.Combine(s.Work, "one/a_1.bin")).Length)
        End Using
    End Sub

    <Fact>
    Public Sub Extract_ExpandsRelativePathsQuestionMarksAndEnvironmentVariables()
        Using s As New Sandbox()
            Directory.CreateDirectory(Path.Combine(s.Work, "sub"))
            s.WriteMail("sub/m1", "via question mark")
            s.WriteMail("sub/other", "via variable")
            s.Env("MAILS") = Path.Combine(s.Work, "sub")
            ' A folder that does not exist adds nothing.
            Dim r = s.Run("-nd", "missing/m1.eml", "sub/m?.eml", "%MAILS%/other.eml")
            ' Count 2: missing/m1.eml adds nothing, sub/m?.eml matches m1.eml but not other.eml,
            ' and %MAILS% expands to the sub folder. Because -nd is given, each text body is
            ' written beside its mail in sub.
            Assert.Contains("Processed files are n. 2", r.Out)
            Assert.Contains("via question mark", s.ReadWork("sub/m1.txt"))
            Assert.Contains("via variable", s.ReadWork("sub/other.txt"))
        End Using
    End Sub

    Private Shared Sub WriteNestedMail(s As Sandbox)
        ' The inner message has its own attachment, so inner.bin can only appear if recursion
        ' opens fwd.eml. The two zips differ only in entry count, 3 against 4, and the recursive
        ' test shows they are unpacked differently.
        Dim inner = Sandbox.Mail("inner body", Sandbox.Attachment("inner.bin", {7, 7}))
        s.WriteMail("mail", "outer", Sandbox.AttachedMail("fwd.eml", inner),
                    Sandbox.Zip("small.zip", 3), Sandbox.Zip("big.zip", 4))
    End Sub

    <Fact>
    Public Sub Recursive_ExtractsAttachedMailAndUnpacksZips()
        Using s As New Sandbox()
            WriteNestedMail(s)
            Dim r = s.Run("-r", "mail.eml")
            Assert.Contains("Auto recursive extract => ON", r.Out)
            Assert.True(s.HasFile("mail/fwd.eml"))
            Assert.Equal(New Byte() {7, 7}, File.ReadAllBytes(Path.Combine(s.Work, "mail/inner.bin")))
            ' The attached message's body is named after the attachment fwd.eml, not after the
            ' outer mail.
            Assert.Contains("inner body", s.ReadWork("mail/fwd.txt"))
            ' The 3 entries of small.zip land directly in the mail folder, and no small subfolder
            ' is made.
            For i = 0 To 2
                Assert.Equal("entry " & i, s.ReadWork("mail/small.zip.e" & i & ".txt"))
            Next
            Assert.False(Directory.Exists(Path.Combine(s.Work, "mail/small")))
            ' The 4 entries of big.zip go into their own big folder instead.
            For i = 0 To 3
                Assert.Equal("entry " & i, s.ReadWork("mail/big/big.zip.e" & i & ".txt"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub NoRecursion_SavesAttachedMailAndZipsOnly()
        Using s As New Sandbox()
            WriteNestedMail(s)
            ' With -nr the attached mail and the zips are saved as plain files, and each False
            ' check covers one of the three kinds of unpacking that the recursive test sees.
            Dim r = s.Run("-nr", "mail.eml")
            Assert.Contains("Auto recursive extract => OFF", r.Out)
            Assert.True(s.HasFile("mail/fwd.eml"))
            Assert.True(s.HasFile("mail/small.zip"))
            Assert.False(s.HasFile("mail/inner.bin"))
            Assert.False(s.HasFile("mail/small.zip.e0.txt"))
            Assert.False(Directory.Exists(Path.Combine(s.Work, "mail/big")))
        End Using
    End Sub

    <Fact>
    Public Sub NoLink_LeavesRecursionOn()
        Using s As New Sandbox()
            s.WriteMail("mail", "body", Sandbox.Zip("small.zip", 1))
            ' -nl only turns off the desktop shortcut; the zip is still unpacked, which shows that
            ' this switch and recursion are independent.
            Dim r = s.Run("-nl", "mail.eml")
            Assert.Contains("Shortcut created on desktop => OFF", r.Out)
            Assert.Equal("entry 0", s.ReadWork("mail/small.zip.e0.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub SkipJunk_SkipsP7sAndXmlOnlyWhenOn()
        Using s As New Sandbox()
            s.WriteMail("mail", "body", Sandbox.Attachment("smime.p7s", {1}), Sandbox.Attachment("meta.xml", {2}),
                        Sandbox.Attachment("keep.pdf", {3}))
            ' Count 3: the text body, the HTML body and keep.pdf. The skipped .p7s and .xml are
            ' not counted, and only the .p7s skip line is asserted.
            Dim r = s.Run("-sj", "mail.eml")
            Assert.Contains("Skipped junk file: smime.p7s", r.Out)
            Assert.False(s.HasFile("mail/smime.p7s"))
            Assert.False(s.HasFile("mail/meta.xml"))
            Assert.True(s.HasFile("mail/keep.pdf"))
            Assert.Contains("Extracted files are n. 3", r.Out)

            ' -ns on the same mail gives 5 files, the 3 above plus smime.p7s and meta.xml. Those
            ' two names are still free because the first run never wrote them.
            r = s.Run("-ns", "mail.eml")
            Assert.True(s.HasFile("mail/smime.p7s"))
            Assert.True(s.HasFile("mail/meta.xml"))
            Assert.Contains("Extracted files are n. 5", r.Out)
        End Using
    End Sub

    <Fact>
    Public Sub Subdir_PutsOutputInFolderNamedAfterMailOrBesideIt()
        Using s As New Sandbox()
            s.WriteMail("mail", "body")
            ' -cs sends output into a folder named after the mail, so mail.txt ends up at
            ' mail/mail.txt.
            s.Run("-cs", "mail.eml")
            Assert.True(s.HasFile("mail/mail.txt"))
            Assert.False(s.HasFile("mail.txt"))

            ' With -nd, mail.txt is written beside the .eml. That name is still free, so it gets
            ' no _1 suffix, and nothing new is added to the mail folder.
            s.Run("-nd", "mail.eml")
            Assert.True(s.HasFile("mail.txt"))
            Assert.False(s.HasFile("mail/mail_1.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub Silent_HidesLinesFromConsoleButLogsThem()
        Using s As New Sandbox()
            s.WriteMail("mail", "body", Sandbox.Attachment("a.bin", {1}))
            ' -s keeps the per-part lines off the console, but they still reach uneml_log.txt in
            ' AppDir, and the attachment is still saved.
            Dim r = s.Run("-s", "mail.eml")
            Assert.Equal(0, r.Code)
            Assert.DoesNotContain("found ", r.Out)
            Assert.DoesNotContain("Attachment saved to", r.Out)
            Assert.True(s.HasFile("mail/a.bin"))
            Dim log = File.ReadAllText(Path.Combine(s.AppDir, "uneml_log.txt"))
            Assert.Contains("found  Mimepart - Content-Type: application/octet-stream", log)
            Assert.Contains("Attachment saved to: Content-Type: text/plain", log)

            ' On the next run, -v brings the same lines back to standard output.
            r = s.Run("-v", "mail.eml")
            Assert.Contains("found  Mimepart - Content-Type: application/octet-stream", r.Out)
            Assert.Contains("Attachment saved to: Content-Type: text/plain", r.Out)
        End Using
    End Sub

    <Fact>
    Public Sub Errors_NoArgumentsNoMatchAndNotAnEmail()
        Using s As New Sandbox()
            Dim r = s.Run()
            ' With no arguments the exit code is 255 and the message goes to standard error.
            Assert.Equal(255, r.Code)
            Assert.Contains("! Error No arguments or file to process", r.Err)

            r = s.Run("*.nothing")
            ' A pattern that matches nothing ends with code 0, and the same text goes to standard
            ' output instead.
            Assert.Equal(0, r.Code)
            Assert.Contains("No arguments or file to process", r.Out)

            ' These four bytes are not a mail. The run still counts the file as processed, reports
            ' it with its full path on standard error, extracts nothing and ends with code 0.
            File.WriteAllBytes(Path.Combine(s.Work, "bad.eml"), {0, 255, 0, 255})
            r = s.Run("bad.eml")
            Assert.Equal(0, r.Code)
            Assert.Contains("! Error The file has wrong format: " & Path.Combine(s.Work, "bad.eml"), r.Err)
            Assert.Contains("Processed files are n. 1", r.Out)
            Assert.Contains("Extracted files are n. 0", r.Out)
        End Using
    End Sub

    <Fact>
    Public Sub Help_ShowsSwitchesAndPersistedOptionStates()
        Using s As New Sandbox()
            Dim r = s.Run("--help")
            Assert.Equal(0, r.Code)
            Assert.Contains("-r      |--recursive", r.Out)
            Assert.Contains("-cs     |--subdir", r.Out)
            Assert.Contains("Auto silent => OFF", r.Out)
            Assert.Contains("Auto recursive extract => ON", r.Out)
            Assert.Contains("Create subdir where extract => ON", r.Out)

            ' A run with only switches and no file still saves -nr and -nd to the settings, so the
            ' next -h shows both as OFF, while SkipJunk, left untouched, stays ON.
            s.Run("-nr", "-nd")
            r = s.Run("-h")
            Assert.Contains("Auto recursive extract => OFF", r.Out)
            Assert.Contains("Create subdir where extract => OFF", r.Out)
            Assert.Contains("Auto skip p7s & .xml files => ON", r.Out)
        End Using
    End Sub

End Class
