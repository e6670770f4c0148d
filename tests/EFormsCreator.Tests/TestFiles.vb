Imports System.IO.Compression

''' <summary>
''' Writes the inputs that the tests upload: XML files and ZIPs of files.
''' </summary>
Friend Module TestFiles

    Friend Function WriteFile(ByVal path As String, ByVal text As String) As String
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        File.WriteAllText(path, text)
        Return path
    End Function

    ''' <summary>
    ''' Zips the files under their own names and returns the ZIP's path.
    ''' </summary>
    Friend Function WriteZip(ByVal zipPath As String, ByVal ParamArray files() As String) As String
        Using archive As ZipArchive = ZipFile.Open(zipPath, ZipArchiveMode.Create)
            For Each f As String In files
                archive.CreateEntryFromFile(f, Path.GetFileName(f))
            Next
        End Using
        Return zipPath
    End Function

End Module
