' Stand-in for the 7-Zip extractor (a wrapper of the native 7-Zip library, which is not to be had here).
' Only the members the suite calls; the real work is handed on to SharpCompress, which reads zip, 7z,
' rar, tar, gz and bz2. Only the archive's files are listed (not its folders), in the archive's order.
Imports SharpCompress.Archives

Namespace SevenZip

    Public Class ArchiveFileInfo
        Public Property Index As Integer
        Public Property FileName As String
    End Class

    Public Class SevenZipExtractor
        Implements IDisposable
        Private ReadOnly archivePath As String
        Public ReadOnly ArchiveFileData As New List(Of ArchiveFileInfo)

        Public Sub New(ByVal archiveFullName As String)
            archivePath = archiveFullName
            Using archive As IArchive = ArchiveFactory.Open(archivePath)
                Dim i As Integer = 0
                For Each entry As IArchiveEntry In archive.Entries
                    If Not entry.IsDirectory Then ArchiveFileData.Add(New ArchiveFileInfo With {.Index = i, .FileName = entry.Key})
                    i += 1
                Next
            End Using
        End Sub

        ' Writes each entry of the given indexes under the folder, keeping its path inside the archive.
        Public Sub ExtractFiles(ByVal directory As String, ByVal ParamArray indexes() As Integer)
            Using archive As IArchive = ArchiveFactory.Open(archivePath)
                Dim entries As List(Of IArchiveEntry) = archive.Entries.ToList()
                For Each index As Integer In indexes
                    Dim target As String = IO.Path.Combine(directory.Replace("\", "/"), entries(index).Key)
                    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(target))
                    Using output As IO.Stream = IO.File.Create(target), input As IO.Stream = entries(index).OpenEntryStream()
                        input.CopyTo(output)
                    End Using
                Next
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
