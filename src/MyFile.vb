Imports System.IO

Module MyFile
    ''' <summary>
    ''' Returns the path unchanged when no file exists there; otherwise it appends _1, _2 and so on
    ''' before the extension, so with "a.txt" and "a_1.txt" present it returns "a_2.txt".
    ''' </summary>
    Public Function GetFirstFreeFilename(ByVal filenameCompleto As String) As String
        If Not File.Exists(filenameCompleto) Then
            Return filenameCompleto
        Else
            Dim count As Integer = 1
            Dim pp As String = Path.GetDirectoryName(filenameCompleto)
            Dim n As String = Path.GetFileNameWithoutExtension(filenameCompleto)
            Dim e As String = Path.GetExtension(filenameCompleto)
            While File.Exists(Path.Combine(pp, n & "_" & count & e))
                count += 1
            End While
            Return Path.Combine(pp, n & "_" & count & e)
        End If
    End Function

    Public Function CreaDirectoryDaNomeFile(ByVal aFile As String) As String
        Dim sDir As String = Path.GetDirectoryName(aFile)
        ' With subfolders turned off, output goes into the file's own folder. Otherwise
        ' "C:\mail\x.eml" maps to "C:\mail\x", and if creating that folder fails, the file's own
        ' folder is returned instead.
        If Not MyOptions.bCreateSubdir Then Return sDir

        Dim sFileSenzaEstensione As String = Path.GetFileNameWithoutExtension(aFile)
        Dim theNewDir As String = Path.Combine(sDir, sFileSenzaEstensione)
        Try
            If Not System.IO.Directory.Exists(theNewDir) Then
                System.IO.Directory.CreateDirectory(theNewDir)
            End If
            Return theNewDir
        Catch ex As Exception
            Return sDir
        End Try
    End Function

End Module
