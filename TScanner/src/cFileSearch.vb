' Finds files for a scan engine and hands them out through events rather than scanning them
' itself. DoCmdSearchFile walks a folder tree, while DoCmdSearchOneFile and DoCmdSearchFolder
' handle a single file or a single folder level. Each file goes through the extension tests and is
' then unpacked, followed as a shortcut, or raised through onSearch. getmyfileatr both lets a file
' through and adds it to the counters in mMain, so a file is counted each time it is reached.
' DoCmdSearchREGFile runs the registry checks separately, each of which raises onRegFix, and
' stop_Scan is read between steps so that a walk ends at the next check once it is set.
Option Explicit On
Imports TEngine
Imports SevenZip
Imports Microsoft.Win32
Imports System.IO

''' <summary>
''' Walks folders, archives and shortcuts and raises one event per file, counting attribute
''' statistics as it goes. It also checks and resets registry values, raising onRegFix with "Fixed",
''' "Failed" (the value could not be written), "Scan" or "Delete".
''' </summary>
Public Class cFileSearch
    ''' <summary>
    ''' Created in New; every error handler and scan log line in this class reports through it.
    ''' </summary>
    Friend WithEvents Engine32 As cEngine32
    ''' <summary>
    ''' Parameters are ByRef, so where the raiser passes a variable (cRegdat, cFInfo, sf), a handler
    ''' that assigns a new object changes what the raiser goes on using.
    ''' </summary>
    Public Event onRegFix(ByRef nEventName As String, ByRef nRegInfo As cRegInfo)
    Public Event onSearch(ByRef nEventName As String, ByRef nFileInfo As cFileInfo)
    ''' <summary>
    ''' Raised once per archive before any of its entries, with the archive tag (such as "UPZip//")
    ''' as the name and an info object whose FilePath is the archive path plus "//".
    ''' </summary>
    Public Event onUPX(ByRef nEventName As String, ByRef nFileInfo As cFileInfo)
    ''' <summary>
    ''' Raised only for shortcuts whose target path passes lnk_Access_FileSystem; it carries the
    ''' link path, the resolved target and the target's arguments.
    ''' </summary>
    Public Event onLNK(ByRef nPath As String, ByRef nFullLNKPath As String, ByRef nLNKArg As String)
    Dim varFileInfo As New cFileInfo
    Dim StopScan As Boolean
    Dim PauseScan As Boolean
    ''' <summary>
    ''' Keyed by "#" followed by a type ID, the form in which isFileTypeExist reads it.
    ''' </summary>
    Dim colTipeFile As Collection
    ''' <summary>
    ''' Set to "Unreadable " when getmyfileatr cannot read a file's attributes; no counter changes
    ''' in that case.
    ''' </summary>
    Dim ErrorINSc As String = ""


    ''' <summary>
    ''' Cuts the string at its first null character and returns what is left; the argument is ByRef,
    ''' so the caller's variable is cut too. An exception gives an empty string and a log line.
    ''' </summary>
    Private Function StripNulls(ByRef OriginalStr As String) As String
        Try
            ' This removes the extra Nulls so String comparisons will work
            If InStr(OriginalStr, Chr(0)) > 0 Then
                ' InStr is 1-based, so Left keeps only the characters before the null: "abc" &
                ' Chr(0) & "xyz" has its null at position 4, and Left keeps 3 characters, "abc".
                OriginalStr = Left(OriginalStr, InStr(OriginalStr, Chr(0)) - 1)
            End If

            'return the modified string
            Return OriginalStr
        Catch ex As Exception
            StripNulls = ""
            Engine32.onLog("TScanner : Strip Nulls", ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Setting it True also clears PauseScan; setting it False leaves the pause flag as it was.
    ''' </summary>
    Public Property StopSearch() As Boolean
        Get
            StopSearch = StopScan
        End Get
        Set(ByVal Value As Boolean)
            StopScan = Value
            If Value = True Then PauseScan = False
        End Set
    End Property

    Public Property PauseSearch() As Boolean
        Get
            PauseSearch = PauseScan
        End Get
        Set(ByVal Value As Boolean)
            PauseScan = Value
        End Set
    End Property
    ''' <summary>
    ''' Settings are read first, and then the engine that receives every log call below is created.
    ''' </summary>
    Public Sub New()
        ReadSetting()
        Engine32 = New cEngine32()
    End Sub

    Dim rimDir As String = ""
    ''' <summary>The shortcut targets whose walk is under way, so that no chain of links walks one twice.</summary>
    Dim lnkFolders As New List(Of String)
    ''' <summary>
    ''' Depth-first walk: all files of a folder are handled before its subfolders, and the stop flag
    ''' is checked after each step. rimDir is overwritten on every recursive call, so after a walk
    ''' it holds the last folder entered. A folder that cannot be read (access denied, a drive
    ''' that is not ready, a path that is gone) is logged and passed over, and the walk goes on
    ''' with the next one; any other error goes back to the caller.
    ''' </summary>
    Public Sub DoCmdSearchFile(ByRef SearchPath As String)
        ' An error jumps to the handler at the end, which ends this call for this folder, so the
        ' rest of its files and subfolders are not reached. The caller's own loop carries on.
        On Error GoTo 300

        rimDir = SearchPath

        Dim di As IO.DirectoryInfo
        Dim cFInfo As New cFileInfo
        Dim diFile As IO.FileInfo
        di = My.Computer.FileSystem.GetDirectoryInfo(SearchPath)

        ' The test is exact equality, so only a folder whose attributes are System alone (or
        ' Hidden alone, below) is reset to Normal; a folder that is both Hidden and System keeps
        ' its attributes.
        If di.Attributes = FileAttributes.System Then

            di.Attributes = FileAttributes.Normal

        End If

        If di.Attributes = FileAttributes.Hidden Then
            di.Attributes = FileAttributes.Normal
        End If

        If stop_Scan Then Exit Sub
        With My.Computer.FileSystem
            '--- Searching for any old file - [ext is not available in list][All]
            '[File Scanning]

            For Each xfil As String In .GetFiles(SearchPath)
                ' Every file is logged before it is classed, including archives and shortcuts.
                Engine32.onScanLog("File Scanning true:", xfil)

                If stop_Scan Then Exit Sub

                ' The order of the tests matters: archive formats from UnpackFormats come before
                ' .lnk, and everything else goes to the plain-file branch. An archive is unpacked
                ' only when getmyfileatr could read it and EnableUnpack is set, and the archive
                ' file itself is not raised through onSearch here.
                If gt_extension_zip(IO.Path.GetExtension(xfil)) Then
                    If stop_Scan Then Exit Sub
                    If getmyfileatr(xfil) = True Then
                        If EnableUnpack = True Then unpackFiles(xfil, "[scan]", "Scanner")
                    Else
                    End If
                    '2. extension link
                ElseIf gt_extension_link(IO.Path.GetExtension(xfil)) Then
                    If stop_Scan Then Exit Sub
                    ' Shortcuts are not counted by getmyfileatr, and ReadlnkFiles may come back
                    ' into this method through the link's target folder.
                    If EnableLnkScan = True Then ReadlnkFiles(xfil, "[scan]", "Scanner")
                Else
                    If stop_Scan Then Exit Sub
                    ' getmyfileatr returns False only when the attributes cannot be read, and then
                    ' no event is raised for the file.
                    If getmyfileatr(xfil) = True Then
                        ' cFInfo is a single object per folder call, reused for every file, so a
                        ' handler that keeps the reference sees the next file overwrite it.
                        With cFInfo 'store in cfinfo class
                            diFile = New IO.FileInfo(xfil)
                            .FileName = IO.Path.GetFileName(xfil)
                            .FilePath = xfil
                            .FileZipFile = False
                            .FileSize = diFile.Length
                            ' VirusScan is True only for extensions in gt_extension_Scan's list;
                            ' files outside it are still raised, with the flag set to False.
                            .VirusScan = gt_extension_Scan(IO.Path.GetExtension(xfil))
                        End With
                        RaiseEvent onSearch(System.IO.Path.GetFileName(xfil), cFInfo)
                    Else
                    End If
                End If

                If stop_Scan Then Exit Sub
            Next
            '--- Searching for folders and subfolders
            '[Folder Scanning]

            For Each xfolder In .GetDirectories(SearchPath)
                If stop_Scan Then Exit Sub
                ' The System Volume Information folder is first given read access for the drive
                ' root's owner so that it can be listed, and every other folder is entered
                ' directly. The name test is case-sensitive.
                If IO.Path.GetFileName(xfolder) = "System Volume Information" Then
                    SystemVolumeInformation(xfolder)
                    DoCmdSearchFile(xfolder)
                    If stop_Scan Then Exit Sub
                Else
                    DoCmdSearchFile(xfolder)
                    If stop_Scan Then Exit Sub
                End If
            Next
        End With
        Exit Sub
300:
        ' Only access and I/O errors are absorbed here. Any other error is rethrown and lands in
        ' the parent call's handler, which rethrows it again, until it reaches the first caller.
        If Not (TypeOf Err.GetException() Is UnauthorizedAccessException Or TypeOf Err.GetException() Is IOException) Then Throw Err.GetException()
        Engine32.onLog("TScanner : Do Cmd Search File", Err.Description)
    End Sub

    ''' <summary>
    ''' Handles one path the way DoCmdSearchFile handles one file of a folder, except that a .lnk
    ''' file has no branch of its own and is treated as a plain file. A path that does not exist
    ''' returns at once, with no log line.
    ''' </summary>
    Public Sub DoCmdSearchOneFile(ByRef SearchPath As String)
        ' Each error resumes at the next statement, so if one step fails (for example reading the
        ' length), the later steps still run and the event can be raised with some fields unset.
        On Error GoTo 200
        Dim diFile As IO.FileInfo
        Dim cFInfo As New cFileInfo
        If IO.File.Exists(SearchPath) = False Then Exit Sub
        Engine32.onScanLog("One File Scanning true:", SearchPath)

        With My.Computer.FileSystem
            If stop_Scan Then Exit Sub
            If gt_extension_zip(IO.Path.GetExtension(SearchPath)) Then
                If stop_Scan Then Exit Sub
                If getmyfileatr(SearchPath) = True Then
                    If EnableUnpack = True Then unpackFiles(SearchPath, "[scan]", "Scanner")
                Else
                End If

            Else
                If stop_Scan Then Exit Sub
                If getmyfileatr(SearchPath) = True Then
                    With cFInfo
                        diFile = New IO.FileInfo(SearchPath)
                        .FileName = System.IO.Path.GetFileName(SearchPath)
                        .FilePath = SearchPath
                        .FileSize = diFile.Length
                        .FileZipFile = False
                        .VirusScan = gt_extension_Scan(IO.Path.GetExtension(SearchPath))
                    End With
                    RaiseEvent onSearch(System.IO.Path.GetFileName(SearchPath), cFInfo)
                Else
                End If
            End If
        End With

        Exit Sub
200:
        Resume Next
    End Sub
    ''' <summary>
    ''' Puts a file into one attribute bucket and adds to the counters in mMain. It returns True
    ''' whenever the attributes could be read, so its result is a readability test and not a filter.
    ''' The tests run from the widest mix down to single flags and stop at the first match, and
    ''' mintTotalFiles rises by exactly one on every path that reads the attributes.
    ''' </summary>
    Public Function getmyfileatr(ByVal FilePath As String) As Boolean
        Try

            ' (attributes And mask) = mask is true only when every flag in the mask is set; here
            ' all four flags must be present, and then all four of their counters rise.
            If (IO.File.GetAttributes(FilePath) And (IO.FileAttributes.Hidden Or IO.FileAttributes.System Or IO.FileAttributes.Archive Or IO.FileAttributes.Compressed)) = (IO.FileAttributes.Hidden Or IO.FileAttributes.System Or IO.FileAttributes.Archive Or IO.FileAttributes.Compressed) Then
                mMain.mintCompressedFiles = mMain.mintCompressedFiles + 1
                mMain.mintHiddenFiles = mMain.mintHiddenFiles + 1
                mMain.mintSystemFiles = mMain.mintSystemFiles + 1
                mMain.mintTotalFiles = mMain.mintTotalFiles + 1
                mMain.mintArchive = mMain.mintArchive + 1
                getmyfileatr = True
                Exit Function

            End If


            If (IO.File.GetAttributes(FilePath) And (IO.FileAttributes.Hidden Or IO.FileAttributes.System)) = (IO.FileAttributes.Hidden Or IO.FileAttributes.System) Then
                mMain.mintHiddenFiles = mMain.mintHiddenFiles + 1
                mMain.mintSystemFiles = mMain.mintSystemFiles + 1
                mMain.mintTotalFiles = mMain.mintTotalFiles + 1
                getmyfileatr = True
                Exit Function

            End If

            ' Single flags are tested in the order Hidden, System, Archive, Compressed, Encrypted,
            ' and the first one found wins. Hidden|Archive, for example, counts only as hidden,
            ' because the Hidden test comes first.
            If (IO.File.GetAttributes(FilePath) And IO.FileAttributes.Hidden) = IO.FileAttributes.Hidden Then
                mMain.mintHiddenFiles = mMain.mintHiddenFiles + 1
                mMain.mintTotalFiles = mMain.mintTotalFiles + 1
                getmyfileatr = True
                Exit Function

            End If

            If (IO.File.GetAttributes(FilePath) And IO.FileAttributes.System) = IO.FileAttributes.System Then

                mMain.mintSystemFiles = mMain.mintSystemFiles + 1
                mMain.mintTotalFiles = mMain.mintTotalFiles + 1
                getmyfileatr = True
                Exit Function

            End If

            If (IO.File.GetAttributes(FilePath) And IO.FileAttributes.Archive) = IO.FileAttributes.Archive Then
                mMain.mintArchive = mMain.mintArchive + 1
                mMain.mintTotalFiles = mMain.mintTotalFiles + 1
                getmyfileatr = True
                Exit Function

            End If

            If (IO.File.GetAttributes(FilePath) And IO.FileAttributes.Compressed) = IO.FileAttributes.Compressed Then

                mMain.mintCompressedFiles = mMain.mintCompressedFiles + 1
                mMain.mintTotalFiles = mMain.mintTotalFiles + 1

                getmyfileatr = True
                Exit Function

            End If

            If (IO.File.GetAttributes(FilePath) And IO.FileAttributes.Encrypted) = IO.FileAttributes.Encrypted Then
                mMain.mintEncr = mMain.mintEncr + 1
                mMain.mintTotalFiles = mMain.mintTotalFiles + 1
                getmyfileatr = True
                Exit Function

            End If

            ' Reached only when none of the five tested flags is set, for example a file that is
            ' only ReadOnly, or a Normal one.
            mMain.mintNormalFiles = mMain.mintNormalFiles + 1
            mMain.mintTotalFiles = mMain.mintTotalFiles + 1
            getmyfileatr = True
            Exit Function
        Catch ex As Exception
            ' False marks a path whose attributes could not be read, such as a missing file or one
            ' without access.
            getmyfileatr = False
            ErrorINSc = "Unreadable "
            Engine32.onLog("TScanner : get my file atr", ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Extension must include the leading dot, as Path.GetExtension returns it. Matching is exact after
    ''' lowercasing, and an empty extension matches nothing.
    ''' </summary>
    Public Function gt_extension_Scan(ByVal Extension As String) As Boolean
        Try
            Dim isValid As Boolean = False
            Dim ExtList As String = LCase(".386|.BAT|.BIN|.BTM|.CLA|.COM|.CSC|.DLL|.DRV|.EXE|.EX_|.OCX|.OV?|.PIF|.SYS|.VXD|.CSH|.DOC|.DOT|.HLP|.HTA|.HTM|.HTML|.HTT|.INF|.INI|.JS|.JSE|.JTD|.MDB|.MP?|.MSO|.ODB|.OBT|.PL|.PM|.POT|.PPS|.PPT|.RTF|.SH|.SHB|.SHS|.SMM|.VBE|.VBS|.VSD|.VSS|.VST|.WSF|.WSH|.XLA|.XLS|.SCR|.SC_|.TMP|.JPG|.REG|.PIF|.LNK|.CPL")
            Dim cur_ext As String = LCase(Extension)
            gt_extension_Scan = False
            ' Split on "|" gives one entry per extension.
            Dim arrExt() As String = Split(ExtList, "|", , CompareMethod.Text)
            Dim lngCount As Short
            ' The whole list is scanned without stopping at a match, so a duplicate entry such as
            ' .PIF changes nothing.
            For lngCount = 0 To UBound(arrExt)
                If cur_ext = arrExt(lngCount) Then
                    isValid = True
                End If
            Next
            If isValid = True Then Return True Else Return False
        Catch ex As Exception
            ' After an exception the result stays at the False set above.
            Engine32.onLog("TScanner : gt extension Scan", ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Matches the extension against the "|"-separated UnpackFormats setting. The extension is
    ''' lowercased but the setting's entries are compared as they stand, so only entries written in
    ''' lowercase with a leading dot can match. An empty setting means no file is treated as an
    ''' archive.
    ''' </summary>
    Public Function gt_extension_zip(ByVal Extension As String) As Boolean
        On Error GoTo 200
        Dim cur_ext As String = LCase(Extension)
        Dim arrExt() As String
        Dim isValid As Boolean = False
        If UnpackFormats <> "" Then
            arrExt = Split(UnpackFormats, "|", , CompareMethod.Text)
            Dim lngCount As Short
            For lngCount = 0 To UBound(arrExt)
                If cur_ext = arrExt(lngCount) Then
                    isValid = True
                End If
            Next
        Else
            isValid = False
        End If
        Return isValid
200:
        ' Reached only after an error, which leaves the result at its default False.
        If Err.Number > 0 Then Engine32.onLog("TScanner : gt extension zip", Err.Description)
    End Function
    ''' <summary>
    ''' Case-insensitive test for .lnk only; any other extension, including an empty one, returns
    ''' the default False.
    ''' </summary>
    Public Function gt_extension_link(ByVal Extension As String) As Boolean
        On Error GoTo 200
        Select Case LCase(Extension)
            Case LCase(".lnk")
                Return True
        End Select

        Exit Function
200:
        If Err.Number > 0 Then Engine32.onLog("TScanner : gt extension link", Err.Description)

    End Function
    ''' <summary>
    ''' Extracts an archive entry by entry and raises onUPX for the archive first, then onSearch for
    ''' each extracted entry, named with the archive tag in front.
    ''' </summary>
    Public Sub unpackFiles(ByVal zipetfile As String, ByVal pr1 As String, ByVal Component1 As String)

        On Error GoTo 100
        Dim ArchiveName, ExtractionFolder As String
        ArchiveName = System.IO.Path.GetFileNameWithoutExtension(zipetfile)
        ' The folder is named after the archive without its extension, so archives with the same
        ' base name, such as a.zip and a.rar, share one extraction folder.
        ExtractionFolder = My.Application.GetEnvironmentVariable("TEMP") & "\tav\" & ArchiveName
        Dim sf As New cFileInfo
        Dim di0 As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(zipetfile)
        Dim ArchiveTag As String = ""
        Dim ExtractedFile As String
        ' Extensions outside this list leave ArchiveTag empty, so event names then carry no
        ' prefix. An .exe gets "UPX//" whenever UnpackFormats lists it.
        Select Case LCase(System.IO.Path.GetExtension(zipetfile))

            Case LCase(".zip")
                ArchiveTag = "UPZip//"
            Case LCase(".rar")
                ArchiveTag = "UPRar//"
            Case LCase(".LZH")
                ArchiveTag = "UPLzh//"
            Case LCase(".LHA")
                ArchiveTag = "UPLha//"
            Case LCase(".cab")
                ArchiveTag = "UPCab//"
            Case LCase(".GZIP")
                ArchiveTag = "UPGzip//"
            Case LCase(".TAR")
                ArchiveTag = "UPTar//"
            Case LCase(".ARJ")
                ArchiveTag = "UPArj//"
            Case LCase(".WIM")
                ArchiveTag = "UPWim//"

            Case LCase(".EXE")
                ArchiveTag = "UPX//"
            Case LCase(".7z")
                ArchiveTag = "UP7z//"
            Case LCase(".iso")
                ArchiveTag = "UPIso//"
            Case LCase(".nrg")
                ArchiveTag = "UPNrg//"
            Case LCase(".daa")
                ArchiveTag = "UPDaa//"
            Case LCase(".ace")
                ArchiveTag = "UPAce//"
            Case LCase(".bz2")
                ArchiveTag = "UPBz2//"
            Case LCase(".gz")
                ArchiveTag = "UPGz//"
            Case LCase(".uue")
                ArchiveTag = "UPUue//"

        End Select

        ' The archive is counted before the extractor opens it, so it is counted even if opening
        ' fails.
        FArchive = FArchive + 1

        ' From here on, an error resumes at the next statement instead of leaving the method, so
        ' one failed entry does not end the loop.
        On Error GoTo 200
        Dim extractor As New SevenZipExtractor(zipetfile)
        With sf
            .FileName = zipetfile
            ' The trailing "//" marks the archive itself, in the same form as the entry paths
            ' below: archive path, "//", entry name.
            .FilePath = zipetfile & "//"
            .FileSize = di0.Length
            .VirusScan = True
        End With

        RaiseEvent onUPX(ArchiveTag, sf)
        If stop_Scan Then Exit Sub

        Dim EntryIndex As Integer = 0
        ' EntryIndex is the position in ArchiveFileData, while ExtractFiles takes the entry's own
        ' Index property, passed as a one-element array so that only that entry is written.
        For EntryIndex = 0 To extractor.ArchiveFileData.Count - 1
            ' Entries that would land outside ExtractionFolder are never extracted or reported.
            If Not EntryStaysInFolder(ExtractionFolder, extractor.ArchiveFileData(EntryIndex).FileName) Then Continue For
            extractor.ExtractFiles(ExtractionFolder, New Int32() {extractor.ArchiveFileData(EntryIndex).Index})
            ' Built from the entry name as stored in the archive; an entry "d\x.txt" gives
            ' ExtractionFolder & "\d\x.txt".
            ExtractedFile = ExtractionFolder & "\" & extractor.ArchiveFileData(EntryIndex).FileName

            ' sf is reused across entries, so a handler that keeps it sees later entries overwrite
            ' it.
            With sf 'stores in cfile class
                .FileName = System.IO.Path.GetFileName(ExtractedFile)
                .FilePath = zipetfile & "//" & extractor.ArchiveFileData(EntryIndex).FileName
                .FileZipPath = ExtractedFile
                .BackUpZip = zipetfile
                .FileZipFile = True
                ' FileSize is the length of the archive, not of the entry.
                .FileSize = di0.Length
                .VirusScan = True
            End With
            ' The event name joins the tag and the entry name, as in "UPZip//d\x.txt".
            RaiseEvent onSearch(ArchiveTag & extractor.ArchiveFileData(EntryIndex).FileName, sf)

            System.Threading.Thread.Sleep(10)
            If (stop_Scan) Then Exit Sub
        Next
200:
        Resume Next
        DeletePermantly(ExtractionFolder)
        Exit Sub
100:
        If Err.Number > 0 Then Engine32.onLog("TScanner : unpack Files", Err.Description)
    End Sub

    ''' <summary>
    ''' Checks that an archive entry name resolves to a path inside the extraction folder (and that a
    ''' shortcut lies inside its target folder). Entries
    ''' with ".." or rooted names would otherwise be written outside it. Example: base %TEMP%\tav\a
    ''' and entry "..\..\x.exe" resolve to %TEMP%\x.exe, which lacks the base prefix, so the result
    ''' is False. Any exception from path resolution also gives False, so that entry is skipped.
    ''' </summary>
    Private Function EntryStaysInFolder(ByVal baseFolder As String, ByVal entryName As String) As Boolean
        Try
            ' The base path gets exactly one trailing separator, so a sibling such as ...\tav\ab
            ' is not taken as inside ...\tav\a.
            Dim basePath As String = IO.Path.GetFullPath(baseFolder).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
            Dim target As String = IO.Path.GetFullPath(IO.Path.Combine(basePath, entryName))
            ' Case is ignored in the prefix test, as it is in Windows paths.
            Return target.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Resolves a .lnk target through Shell32. When the target path names cmd.exe, regsvr32.exe or
    ''' rundll32.exe, the link is reported and deleted, and the file or folder of the same name
    ''' without ".lnk" gets Normal attributes. Any other target is scanned: a file through
    ''' DoCmdSearchOneFile, anything else through DoCmdSearchFile, unless that folder holds the link or
    ''' is already being walked through a link. Example: C:\X\Photos.lnk gives relfile C:\X\Photos.
    ''' </summary>
    Public Sub ReadlnkFiles(ByVal linktfile As String, ByVal pr1 As String, ByVal Component1 As String)
        ' An error while reading the link's file info is logged. From the next On Error on, every
        ' error resumes at the next statement, so a failed Shell32 step leaves the later steps to
        ' run.
        On Error GoTo 100

        Dim path As String
        Dim ext As String
        Dim name As String
        Dim di0 As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(linktfile)
        On Error GoTo 200
        Dim FileinF As New IO.FileInfo(linktfile)
        ext = FileinF.Extension
        ' path ends in a backslash, so path & name rebuilds the full link path, and relfile below
        ' is built the same way.
        path = FileinF.DirectoryName & "\"
        name = FileinF.Name
        If ext.ToLower = ".lnk" Then

            '<<<< GET TARGET >>>>

            Dim oShell As New Shell32.Shell
            Dim oFolder As Shell32.Folder
            Dim oFolderItem As Shell32.FolderItem
            Dim objLink As Shell32.ShellLinkObject
            ' Shell32 resolves the link through the folder namespace: the folder is opened by its
            ' path, the link is found by its file name, and GetLink yields the target and its
            ' arguments.
            oFolder = oShell.NameSpace(path)
            oFolderItem = oFolder.ParseName(name)
            objLink = oFolderItem.GetLink


            If lnk_Access_FileSystem(objLink.Path) = True Then

                RaiseEvent onLNK(linktfile, objLink.Path, objLink.Arguments)

                System.Threading.Thread.Sleep(100)

                Dim relfile As String = IO.Path.GetFileNameWithoutExtension(path & name)
                relfile = path & relfile

                ' A file target resets the attributes of the sibling file relfile; any other
                ' target resets those of the sibling folder.
                If IO.File.Exists(objLink.Path) Then
                    Dim f As New IO.FileInfo(relfile)
                    f.Attributes = IO.FileAttributes.Normal
                Else
                    Dim objFolder As New IO.DirectoryInfo(relfile)
                    objFolder.Attributes = IO.FileAttributes.Normal
                End If


                ' The link is set to Normal before Kill so that no attribute it carried can block
                ' the delete.
                If IO.File.Exists(relfile & ".lnk") Then
                    Dim fi As New IO.FileInfo(relfile & ".lnk")
                    fi.Attributes = IO.FileAttributes.Normal
                    Kill(relfile & ".lnk")
                End If
            Else

                If IO.File.Exists(objLink.Path) Then
                    ' A file target is scanned on its own and leads to no further walk.
                    DoCmdSearchOneFile(objLink.Path)
                ElseIf Not EntryStaysInFolder(objLink.Path, linktfile) And Not lnkFolders.Contains(objLink.Path) Then
                    ' A folder that holds the link itself, or one this walk already entered through a
                    ' link, is not walked again: the walk would come back to the same link without end.
                    lnkFolders.Add(objLink.Path)
                    DoCmdSearchFile(objLink.Path)
                    ' The target is removed after its walk, so the same folder can still be
                    ' reached later through another link; only targets in the current chain are
                    ' blocked.
                    lnkFolders.Remove(objLink.Path)
                End If
            End If
        End If

200:
        Resume Next
100:
        If Err.Number > 0 Then Engine32.onLog("TScanner : Readlnk Files", Err.Description)

    End Sub

    ''' <summary>
    ''' Deletes the folder and everything in it without using the recycle bin; OnlyErrorDialogs lets
    ''' the shell show its error dialogs, and a cancel there does nothing.
    ''' </summary>
    Public Sub DeletePermantly(ByVal FilePath As String)
        On Error GoTo 100
        My.Computer.FileSystem.DeleteDirectory(FilePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
100:
        ' The label is also reached after a successful delete, with Err.Number 0, so nothing is
        ' logged then. Error 76 (path not found) is passed over silently, and any other error is
        ' logged.
        If Err.Number <> 0 Then
            If Err.Number > 0 Then
                If Err.Number = 76 Then Exit Sub
                Engine32.onLog("TScanner : Delete Permantly", Err.Description)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes the files directly inside zpath and then the folder itself, without entering
    ''' subfolders. A folder that still holds a subfolder is not removed, and that error is logged.
    ''' </summary>
    Public Sub del_temp_folder(ByVal zpath As String)
        On Error GoTo 22
        Dim objDirInfo As New DirectoryInfo(zpath)
        Dim objFileInfo() As FileInfo = objDirInfo.GetFiles()
        Dim objTempFile As FileInfo
        For Each objTempFile In objFileInfo
            Kill(objTempFile.ToString)
        Next ' Next File Object
        Directory.Delete(zpath)
22:
        ' Error 57 (device I/O error) is passed over without a log line.
        If Err.Number = 57 Then
        Else
            If Err.Number > 0 Then Engine32.onLog("TScanner : del temp folder", Err.Description)
        End If
    End Sub
    ''' <summary>
    ''' The owner of the folder's parent (the drive root) is given the right to read the folder, so
    ''' that the walk can list it. No other account and no right beyond reading is added.
    ''' </summary>
    Public Sub SystemVolumeInformation(ByVal Dir As String)
        Try
            Dim oUser As String = ""
            Dim ParentDir As String = ""

            ParentDir = System.IO.Path.GetDirectoryName(Dir)
            Dim di As New IO.DirectoryInfo(ParentDir)
            ' GetOwner with NTAccount turns the owner's SID into an account name string, and that
            ' string is what AddDirectorySecurity receives.
            Dim UserIDRef As System.Security.Principal.IdentityReference = di.GetAccessControl.GetOwner(GetType(System.Security.Principal.NTAccount))
            oUser = UserIDRef.ToString

            AddDirectorySecurity(Dir, oUser, System.Security.AccessControl.FileSystemRights.ReadAndExecute, System.Security.AccessControl.AccessControlType.Allow)
        Catch ex As Exception
            Engine32.onLog("TScanner : System Volume Information", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Gives the path's own owner the right to read it; no other account and no right beyond reading.
    ''' </summary>
    Public Sub SystemSecurityFile(ByVal Files As String)
        Try
            Dim oUser As String = ""
            Dim FullPath As String = ""

            ' The owner is read from the full path but the grant is made on the path as given; a
            ' relative path resolves against the current directory in both cases.
            FullPath = System.IO.Path.GetFullPath(Files)
            Dim di As New IO.FileInfo(FullPath)
            Dim UserIDRef As System.Security.Principal.IdentityReference = di.GetAccessControl.GetOwner(GetType(System.Security.Principal.NTAccount))
            oUser = UserIDRef.ToString

            AddDirectorySecurity(Files, oUser, System.Security.AccessControl.FileSystemRights.ReadAndExecute, System.Security.AccessControl.AccessControlType.Allow)

        Catch ex As Exception
            Engine32.onLog("TScanner : System Security File", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Sets StopScan directly, which, unlike the StopSearch setter, leaves PauseScan as it is.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        StopScan = True
    End Sub
    ''' <summary>
    ''' Returns True when colTipeFile holds the key "#" &amp; ID. A missing key raises an error,
    ''' which is logged and gives the default False.
    ''' </summary>
    Private Function isFileTypeExist(ByRef ID As String) As Boolean
        On Error GoTo 100
        Dim FilType As String
        FilType = CType(colTipeFile.Item("#" & ID), String)
        Return True
100:
        Engine32.onLog("TScanner : is File Type Exist", Err.Description)
    End Function
    ''' <summary>
    ''' Runs the registry checks in a fixed order: the subkeys of Image File Execution Options go to
    ''' chk_debug one by one, then chk_reestr2 and chk_reestr3 run. If that key is missing,
    ''' OpenSubKey returns Nothing and PrintKeys fails, so a message box and a log line appear and
    ''' neither chk_reestr method runs.
    ''' </summary>
    Public Sub DoCmdSearchREGFile()
        On Error GoTo 105

        Dim rkey2 As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Image File Execution Options")

        PrintKeys(rkey2)
        rkey2.Close()
        chk_reestr2()
        chk_reestr3()

        Exit Sub
105:
        MsgBox(ErrorToString, MsgBoxStyle.Critical)

        Engine32.onLog("TScanner : Do CmdSearch REGFile", Err.Description)

    End Sub
    ''' <summary>
    ''' Shared, so it touches no instance state; it passes each subkey's name, not the key itself,
    ''' to chk_debug.
    ''' </summary>
    Shared Sub PrintKeys(ByVal rkey As Microsoft.Win32.RegistryKey)
        Dim skey As String
        Dim N_skey() As String
        N_skey = rkey.GetSubKeyNames()
        For Each skey In N_skey
            chk_debug(skey)
        Next skey

    End Sub
    Shared Sub chk_debug(ByVal s1 As String)
        On Error GoTo 100


        Exit Sub
100:
        MsgBox(ErrorToString, MsgBoxStyle.Critical)
    End Sub
    ''' <summary>
    ''' Checks seven policy values and writes "0" over any that are not clear, raising one onRegFix
    ''' per value with "Fixed" or "Scan". A value counts as clear only when its text is "0" or
    ''' "00000000"; a DWORD 1, for example, reads as "1" and is reset. The single cRegdat object is
    ''' reused for all seven checks, so a handler that keeps it sees later checks overwrite it.
    ''' </summary>
    Private Sub chk_reestr3()

        On Error GoTo 101

        Dim cRegdat As New cRegInfo
        Dim winOldAppDisabled As String
        Dim disableRegistryTools As String
        Dim disableTaskMgr As String
        Dim disableRegedit As String
        Dim userDisableTaskMgr As String
        Dim restrictRun As String
        Dim disableSR As String

        ' A missing value under an existing key reads as the default "0" and counts as clear. If
        ' the key itself is missing, GetValue returns Nothing, LCase turns that into an empty
        ' string that is not "0", and the value is written and reported as Fixed.
        winOldAppDisabled = CType(Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\policies\WinOldApp", "Disabled", "0"), String)

        If LCase(winOldAppDisabled) <> LCase("0") And LCase(winOldAppDisabled) <> LCase("00000000") Then
            ' Registry.SetValue creates the key if needed and stores "0" as a string value, so a
            ' DWORD value it overwrites becomes a string.
            Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\policies\WinOldApp", "Disabled", "0")
            With cRegdat
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\policies\WinOldApp"
                .FixState = "Disabled"
                .ExpandValue = winOldAppDisabled & " - Fixed"
            End With
            RaiseEvent onRegFix("Fixed", cRegdat)
        Else
            With cRegdat
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\policies\WinOldApp"
                .FixState = "Disabled"
                .ExpandValue = winOldAppDisabled & " - Scan"
            End With
            RaiseEvent onRegFix("Scan", cRegdat)
        End If

        disableRegistryTools = CType(Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Windows\CurrentVersion\Policies\System", "DisableRegistryTools", "0"), String)

        If LCase(disableRegistryTools) <> LCase("0") And LCase(disableRegistryTools) <> LCase("00000000") Then
            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Windows\CurrentVersion\Policies\System", "DisableRegistryTools", "0")
            With cRegdat
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "Software\Microsoft\Windows\CurrentVersion\Policies\System"
                .FixState = "Disable Registry Tools"
                .ExpandValue = disableRegistryTools & " - Fixed"
            End With
            RaiseEvent onRegFix("Fixed", cRegdat)
        Else
            With cRegdat
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "Software\Microsoft\Windows\CurrentVersion\Policies\System"
                .FixState = "Disable Registry Tools"
                .ExpandValue = disableRegistryTools & " - Scan"
            End With
            RaiseEvent onRegFix("Scan", cRegdat)
        End If

        disableTaskMgr = CType(Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Windows\CurrentVersion\Policies\System", "DisableTaskMgr", "0"), String)

        If LCase(disableTaskMgr) <> LCase("0") And LCase(disableTaskMgr) <> LCase("00000000") Then
            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Windows\CurrentVersion\Policies\System", "DisableTaskMgr", "0")
            With cRegdat 'stores in cregdat class
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "Software\Microsoft\Windows\CurrentVersion\Policies\System"
                .FixState = "Disable TaskManager"
                .ExpandValue = disableTaskMgr & " - Fixed"
            End With
            RaiseEvent onRegFix("Fixed", cRegdat)
        Else
            With cRegdat 'stores in cregdat class
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "Software\Microsoft\Windows\CurrentVersion\Policies\System"
                .FixState = "Disable TaskManager"
                .ExpandValue = disableTaskMgr & " - Scan"
            End With
            RaiseEvent onRegFix("Scan", cRegdat)
        End If

        disableRegedit = CType(Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Windows\CurrentVersion\Policies\System", "DisableRegedit", "0"), String)

        If LCase(disableRegedit) <> LCase("0") And LCase(disableRegedit) <> LCase("00000000") Then
            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Windows\CurrentVersion\Policies\System", "DisableRegedit", "0")
            With cRegdat
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "Software\Microsoft\Windows\CurrentVersion\Policies\System"
                .FixState = "Disable Regedit Tool"
                .ExpandValue = disableRegedit & " - Fixed"
            End With
            RaiseEvent onRegFix("Fixed", cRegdat)
        Else
            With cRegdat
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "Software\Microsoft\Windows\CurrentVersion\Policies\System"
                .FixState = "Disable Regedit Tool"
                .ExpandValue = disableRegedit & " - Scan"
            End With
            RaiseEvent onRegFix("Scan", cRegdat)
        End If

        ' This value and the next one live under HKEY_CURRENT_USER, so they affect only the
        ' account running the scan.
        restrictRun = CType(Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", "restrictrun", "0"), String)
        If LCase(restrictRun) <> LCase("0") And LCase(restrictRun) <> LCase("00000000") Then
            Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", "restrictrun", "0")
            With cRegdat
                .UserRootKey = "HKEY_CURRENT_USER"
                .SubKey = "Software\Microsoft\Windows\CurrentVersion\Policies\Explorer"
                .FixState = "Restrict Run"
                .ExpandValue = restrictRun & " - Fixed"
            End With
            RaiseEvent onRegFix("Fixed", cRegdat)
        Else
            With cRegdat
                .UserRootKey = "HKEY_CURRENT_USER"
                .SubKey = "Software\Microsoft\Windows\CurrentVersion\Policies\Explorer"
                .FixState = "Restrict Run"
                .ExpandValue = restrictRun & " - Scan"
            End With
            RaiseEvent onRegFix("Scan", cRegdat)
        End If

        userDisableTaskMgr = CType(Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Policies\System", "DisableTaskMgr", "0"), String)
        If LCase(userDisableTaskMgr) <> LCase("0") And LCase(userDisableTaskMgr) <> LCase("00000000") Then
            Dim k As Microsoft.Win32.RegistryKey
            ' This check writes through CreateSubKey on CurrentUser instead of Registry.SetValue;
            ' both create the key when it is missing.
            k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\System")
            k.SetValue("DisableTaskMgr", "0")
            k.Close()

            With cRegdat
                .UserRootKey = "HKEY_CURRENT_USER"
                .SubKey = "Software\Microsoft\Windows\CurrentVersion\Policies\System"
                .FixState = "Disable TaskManager"
                .ExpandValue = userDisableTaskMgr & " - Fixed"
            End With
            RaiseEvent onRegFix("Fixed", cRegdat)

        Else
            With cRegdat
                .UserRootKey = "HKEY_CURRENT_USER"
                .SubKey = "Software\Microsoft\Windows\CurrentVersion\Policies\System"
                .FixState = "Disable TaskManager"
                .ExpandValue = userDisableTaskMgr & " - Scan"
            End With
            RaiseEvent onRegFix("Scan", cRegdat)
        End If


        disableSR = CType(Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\SystemRestore", "DisableSR", "0"), String)

        If LCase(disableSR) <> LCase("0") And LCase(disableSR) <> LCase("00000000") Then
            Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\SystemRestore", "DisableSR", "0")

            With cRegdat
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\SystemRestore"
                .FixState = "Disable SR"
                .ExpandValue = disableSR & " - Fixed"
            End With
            RaiseEvent onRegFix("Fixed", cRegdat)
        Else
            With cRegdat
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\SystemRestore"
                .FixState = "Disable SR"
                .ExpandValue = disableSR & " - Scan"
            End With
            RaiseEvent onRegFix("Scan", cRegdat)
        End If
        Exit Sub
101:
        ' Any error skips all the checks after it, so a failed write, for example without rights
        ' on HKEY_LOCAL_MACHINE, is only logged and raises no Failed event, unlike in chk_reestr2.
        Engine32.onLog("TScanner : chk reestr3", Err.Description)

    End Sub
    ''' <summary>
    ''' Checks three Winlogon values against their expected text and writes the expected value over
    ''' any other, then deletes the MountPoints2 trees of the current user and of .DEFAULT.
    ''' </summary>
    Private Sub chk_reestr2()
        On Error GoTo 101

        ' This replaces the handler set just above, so every error here continues at the next
        ' statement. Err is cleared before each write, so Err.Number after it tells whether that
        ' write alone failed.
        On Error Resume Next
        Dim cRegdat As New cRegInfo
        Dim winlogonShell As String
        ' A missing value reads as "hello", which matches neither expected form, so it is written
        ' and reported.
        winlogonShell = CType(Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", "Shell", "hello"), String)


        ' Only the bare name or %windir%\explorer.exe, in any case, counts as expected.
        ' "C:\Windows\explorer.exe" passes when windir is C:\Windows, while a value with anything
        ' appended after the file name is rewritten.
        If LCase(winlogonShell) <> LCase("Explorer.exe") And LCase(winlogonShell) <> LCase(My.Application.GetEnvironmentVariable("windir") & "\explorer.exe") Then
            ' Without the right to write the machine's values (an account that is not an administrator)
            ' the write fails and the value stays as it was: it is then reported as Failed, not Fixed.
            Err.Clear()
            Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", "Shell", "Explorer.exe")
            With cRegdat
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"
                .FixState = "Explorer"
                .ExpandValue = winlogonShell & If(Err.Number = 0, " - Fixed", " - Failed")
            End With
            RaiseEvent onRegFix(If(Err.Number = 0, "Fixed", "Failed"), cRegdat)
        Else
            With cRegdat
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"
                .FixState = "Explorer"
                .ExpandValue = winlogonShell & " - Scan"
            End With
            RaiseEvent onRegFix("Scan", cRegdat)
        End If


        Dim userinit As String
        userinit = CType(Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", "Userinit", "hello"), String)
        If LCase(userinit) <> LCase("userinit.exe") And LCase(userinit) <> LCase(My.Application.GetEnvironmentVariable("windir") & "\system32\userinit.exe") Then

            Err.Clear()
            Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", "Userinit", "userinit.exe")
            With cRegdat
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"
                .FixState = "Userinit"
                .ExpandValue = userinit & If(Err.Number = 0, " - Fixed", " - Failed")
            End With
            RaiseEvent onRegFix(If(Err.Number = 0, "Fixed", "Failed"), cRegdat)
        Else
            With cRegdat
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"
                .FixState = "Userinit"
                .ExpandValue = userinit & " - Scan"
            End With
            RaiseEvent onRegFix("Scan", cRegdat)
        End If

        Dim uiHost As String
        uiHost = CType(Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", "UIHost", "hello"), String)

        ' UIHost has a single expected form, so even a full path to logonui.exe is rewritten.
        If LCase(uiHost) <> LCase("logonui.exe") Then
            Err.Clear()
            Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", "UIHost", "logonui.exe")
            With cRegdat
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"
                .FixState = "logonui"
                .ExpandValue = uiHost & If(Err.Number = 0, " - Fixed", " - Failed")
            End With
            RaiseEvent onRegFix(If(Err.Number = 0, "Fixed", "Failed"), cRegdat)
        Else
            With cRegdat
                .UserRootKey = "HKEY_LOCAL_MACHINE"
                .SubKey = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"
                .FixState = "logonui"
                .ExpandValue = uiHost & " - Scan"
            End With
            RaiseEvent onRegFix("Scan", cRegdat)
        End If

        ' DeleteSubKeyTree raises an error when the key is missing. Under Resume Next the Delete
        ' event is raised either way, so it does not show that anything was removed.
        My.Computer.Registry.CurrentUser.DeleteSubKeyTree("Software\Microsoft\Windows\CurrentVersion\Explorer\MountPoints2")
        My.Computer.Registry.CurrentUser.Close()
        ' The Delete event carries the Winlogon key and the shell value; only FixState names
        ' MountPoints2.
        With cRegdat
            .UserRootKey = "HKEY_LOCAL_MACHINE"
            .SubKey = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"
            .FixState = "Explorer\MountPoints2"
            .ExpandValue = winlogonShell & " - Delete"
        End With
        RaiseEvent onRegFix("Delete", cRegdat)
        My.Computer.Registry.Users.DeleteSubKeyTree(".DEFAULT\Software\Microsoft\Windows\CurrentVersion\Explorer\MountPoints2")
        My.Computer.Registry.Users.Close()
        With cRegdat
            .UserRootKey = "HKEY_LOCAL_MACHINE"
            .SubKey = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"
            .FixState = "Explorer\MountPoints2"
            .ExpandValue = winlogonShell & " - Delete"
        End With
        RaiseEvent onRegFix("Delete", cRegdat)

        Exit Sub
101:
        Engine32.onLog("TScanner : chk reestr2", Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Case-sensitive substring tests on the target path. "C:\Windows\System32\cmd.exe" matches,
    ''' but "CMD.EXE" in upper case does not, and any path with no match returns the default False.
    ''' </summary>
    Public Function lnk_Access_FileSystem(ByVal TargetPath As String) As Boolean
        On Error GoTo 200

        If TargetPath.Contains("cmd.exe") Then Return True
        If TargetPath.Contains("regsvr32.exe") Then Return True
        If TargetPath.Contains("rundll32.exe") Then Return True

        Exit Function

200:
        If Err.Number > 0 Then Engine32.onLog("TScanner : lnk Access FileSystem", Err.Description)
    End Function
    ''' <summary>
    ''' Scans only the files directly in one folder, without entering subfolders. Archives are
    ''' passed over rather than unpacked, shortcuts are followed whether or not EnableLnkScan is
    ''' set, and of the remaining files only extensions accepted by gt_exe are counted and raised.
    ''' </summary>
    Public Sub DoCmdSearchFolder(ByRef SearchFolder As String)
        On Error GoTo 200

        Dim cFInfo As New cFileInfo
        With My.Computer.FileSystem
            If stop_Scan Then Exit Sub
            For Each xfilz As String In .GetFiles(SearchFolder)
                Engine32.onScanLog("Folder Scanning true:", xfilz)

                If stop_Scan Then Exit Sub
                If gt_extension_zip(IO.Path.GetExtension(xfilz)) Then
                    If stop_Scan Then Exit Sub
                Else
                    If gt_extension_link(IO.Path.GetExtension(xfilz)) Then
                        If stop_Scan Then Exit Sub
                        ReadlnkFiles(xfilz, "[scan]", "Scanner")
                    Else
                        If gt_exe(IO.Path.GetExtension(xfilz)) Then
                            If stop_Scan Then Exit Sub
                            ' The result is not tested, so a file whose attributes cannot be read
                            ' is still raised. The shared cFInfo gets no FileSize or VirusScan
                            ' from this method.
                            getmyfileatr(xfilz)
                            With cFInfo
                                .FileName = IO.Path.GetFileName(xfilz)
                                .FilePath = xfilz
                                .FileZipFile = False
                            End With
                            RaiseEvent onSearch(System.IO.Path.GetFileName(xfilz), cFInfo)
                        End If
                    End If
                End If
150:
                If stop_Scan Then Exit Sub
            Next
        End With
        Exit Sub
200:
        ' Errors 57 (device I/O), 76 (path not found) and 91 (object variable not set) end the
        ' call silently. Any other error is logged with its number, and the loop resumes at the
        ' next statement.
        If Err.Number > 0 Then
            If Err.Number = 57 Then
                Exit Sub
            ElseIf Err.Number = 76 Then
                Exit Sub
            ElseIf Err.Number = 91 Then
                Exit Sub
            Else
                Engine32.onLog("TScanner : Do Cmd Search Folder", Err.Description & " - " & CStr(Err.Number))
                Resume Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Case-insensitive match against seven extensions; any other extension, including an empty
    ''' one, gives False.
    ''' </summary>
    Public Function gt_exe(ByVal Extension As String) As Boolean
        Try
            gt_exe = False
            Select Case LCase(Extension)

                Case LCase(".exe")
                    gt_exe = True
                    Exit Function
                Case LCase(".msi")
                    gt_exe = True
                    Exit Function
                Case LCase(".cmd")
                    gt_exe = True
                    Exit Function
                Case LCase(".pif")
                    gt_exe = True
                    Exit Function
                Case LCase(".dll")
                    gt_exe = True
                    Exit Function
                Case LCase(".com")
                    gt_exe = True
                    Exit Function
                Case LCase(".inf")
                    gt_exe = True
                    Exit Function
            End Select
        Catch ex As Exception
            Engine32.onLog("TScanner : gt exe", ex.Message)
        End Try
    End Function
End Class
