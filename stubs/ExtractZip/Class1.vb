' Stand-in for the ExtractZip library, which can't be had here: it extracts a ZIP for real with
' the framework's System.IO.Compression.
Imports System.IO
Imports System.IO.Compression

Public Class Class1

    ''' <summary>
    ''' Extracts every entry of zipFile into targetFolder, keeping the entries' folders. A file that
    ''' already stands there is replaced.
    ''' </summary>
    Public Sub Extract(ByVal zipFile As String, ByVal targetFolder As String)
        Using archive As ZipArchive = Compression.ZipFile.OpenRead(zipFile)
            For Each entry As ZipArchiveEntry In archive.Entries
                Dim destination As String = Path.Combine(targetFolder, entry.FullName)
                If entry.Name = "" Then
                    Directory.CreateDirectory(destination)
                Else
                    Directory.CreateDirectory(Path.GetDirectoryName(destination))
                    entry.ExtractToFile(destination, True)
                End If
            Next
        End Using
    End Sub

End Class
