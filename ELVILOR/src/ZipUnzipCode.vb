' Extracts each entry of an archive read through SevenZipExtractor into Update\NewFile.tmp under
' the application folder, one entry at a time by its index.
Imports SevenZip

Module ZipUnzipCode

  Public Sub unpackFiles(ByVal zipetfile As String, ByVal pr1 As String, ByVal Component1 As String)
    On Error GoTo 100
    Dim StartuPath As String
    StartuPath = My.Application.Info.DirectoryPath

    Dim ArchiveName As String = System.IO.Path.GetFileNameWithoutExtension(zipetfile)
    Dim ExtractionFolder As String
    ExtractionFolder = StartuPath + "\Update\NewFile.tmp"
    ' From here on any error, including a failure to open the archive, is skipped instead of
    ' reaching the message at 100.
    On Error Resume Next
    Dim extractor As New SevenZipExtractor(zipetfile)

    Dim i As Integer
    For i = 0 To extractor.ArchiveFileData.Count - 1
      extractor.ExtractFiles(ExtractionFolder, extractor.ArchiveFileData(i).Index)
    Next
    Exit Sub
100:
    MsgBox(Err.Description + "  zips")

  End Sub
End Module
