Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Win32
Imports SharpCompress.Common
Imports SharpCompress.Writers

''' <summary>
''' The scanner's walks driven as TAVST and TAVRN drive them: a cFileSearch whose events are handled,
''' the shared state in TScanner.mMain set as the programs and the settings set it.
''' </summary>
Public Class ScannerTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards, so every test walks
    ''' its own empty folder, named with a fresh GUID, and Dispose deletes it with everything the
    ''' test wrote.
    ''' </summary>
    Private ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "scantest_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The Handles clauses below attach to whatever object this field holds, so the handlers are
    ''' wired up once the constructor assigns it.
    ''' </summary>
    Private WithEvents Search As TScanner.cFileSearch
    ''' <summary>One line per event, written as the event is raised.</summary>
    Private ReadOnly Seen As New List(Of String)
    ''' <summary>
    ''' Field initialisers run before the constructor body, so these capture the shared settings as
    ''' the test found them. Dispose writes them back because TScanner.mMain is shared by every test
    ''' in the process.
    ''' </summary>
    Private ReadOnly SavedUnpack As Boolean = TScanner.mMain.EnableUnpack
    Private ReadOnly SavedFormats As String = TScanner.mMain.UnpackFormats
    Private ReadOnly SavedLnkScan As Boolean = TScanner.mMain.EnableLnkScan
    ''' <summary>
    ''' Set only by the stop test; the onSearch handler then raises the stop flag at the first
    ''' reported file.
    ''' </summary>
    Private StopAtFirst As Boolean
    ''' <summary>The parent of the extraction folders, %TEMP%\tav, removed after the test if it made it.</summary>
    Private ReadOnly Extractions As String = IO.Path.Combine(Environment.GetEnvironmentVariable("TEMP"), "tav")
    ''' <summary>
    ''' Captured at construction, before any walk can create the folder, so Dispose removes it only
    ''' when this test brought it into being. That Delete is not recursive.
    ''' </summary>
    Private ReadOnly HadExtractions As Boolean = IO.Directory.Exists(Extractions)

    ''' <summary>
    ''' Resets the stop flag and every counter the assertions read, so counts start at zero and no
    ''' earlier cancel stops this walk.
    ''' </summary>
    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        Search = New TScanner.cFileSearch()
        ' As TAVST's clear_Statist and a scan's start leave them.
        TScanner.mMain.stop_Scan = False
        TScanner.mMain.FArchive = 0
        TScanner.mMain.mintTotalFiles = 0
        TScanner.mMain.mintHiddenFiles = 0
        TScanner.mMain.mintNormalFiles = 0
        TScanner.mMain.mintArchive = 0
    End Sub

    ''' <summary>
    ''' Puts back the three settings and clears the stop flag before deleting the folder, so a test
    ''' that raised the flag or changed the formats leaves nothing behind for the next one.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        TScanner.mMain.EnableUnpack = SavedUnpack
        TScanner.mMain.UnpackFormats = SavedFormats
        TScanner.mMain.EnableLnkScan = SavedLnkScan
        TScanner.mMain.stop_Scan = False
        IO.Directory.Delete(Folder, True)
        If Not HadExtractions AndAlso IO.Directory.Exists(Extractions) Then IO.Directory.Delete(Extractions)
    End Sub

    ''' <summary>
    ''' Records each scanned file as "search name|path|VirusScan|FileZipFile|BackUpZip|text". For a
    ''' plain file a.exe this is "search a.exe|&lt;folder&gt;/a.exe|True|False||", with the last two
    ''' fields empty.
    ''' </summary>
    Private Sub Search_onSearch(ByRef nEventName As String, ByRef nFileInfo As TScanner.cFileInfo) Handles Search.onSearch
        With nFileInfo
            ' Only an archive entry carries an extracted copy. Its text is read while the file
            ' still exists, so the assertions can see the entry's contents (as "hello") before the
            ' scanner removes the extraction folder.
            Dim extracted As String = If(.FileZipFile AndAlso IO.File.Exists(.FileZipPath), IO.File.ReadAllText(.FileZipPath), "")
            Seen.Add("search " & .FileName & "|" & .FilePath & "|" & .VirusScan & "|" & .FileZipFile & "|" & .BackUpZip & "|" & extracted)
        End With
        ' A walk that would not end is stopped, as the Cancel button stops it.
        If StopAtFirst OrElse Seen.Count = 100 Then TScanner.mMain.stop_Scan = True
    End Sub

    ''' <summary>
    ''' Records the announcement of an archive, raised before its entries, as the event's name and
    ''' the archive's path, e.g. "upx UPZip//|" followed by the zip's path.
    ''' </summary>
    Private Sub Search_onUPX(ByRef nEventName As String, ByRef nFileInfo As TScanner.cFileInfo) Handles Search.onUPX
        Seen.Add("upx " & nEventName & "|" & nFileInfo.FileName)
    End Sub

    ''' <summary>
    ''' Records a shortcut the scanner reports: the .lnk file, the target written in it and its
    ''' arguments.
    ''' </summary>
    Private Sub Search_onLNK(ByRef nPath As String, ByRef nFullLNKPath As String, ByRef nLNKArg As String) Handles Search.onLNK
        Seen.Add("lnk " & nPath & "|" & nFullLNKPath & "|" & nLNKArg)
    End Sub

    ''' <summary>
    ''' Records each registry check as its event name (Fixed, Scan, Delete or Failed in the
    ''' assertions), then root\subkey, the fix's name and the value text.
    ''' </summary>
    Private Sub Search_onRegFix(ByRef nEventName As String, ByRef nRegInfo As TScanner.cRegInfo) Handles Search.onRegFix
        Seen.Add(nEventName & " " & nRegInfo.UserRootKey & "\" & nRegInfo.SubKey & "|" & nRegInfo.FixState & "|" & nRegInfo.ExpandValue)
    End Sub

    ''' <summary>
    ''' Creating the parent folders first lets names such as "sub/c.dll" place a file below the test
    ''' folder. The default text "x" makes every file non-empty.
    ''' </summary>
    Private Function Touch(ByVal name As String, Optional ByVal text As String = "x") As String
        Dim path As String = IO.Path.Combine(Folder, name)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        IO.File.WriteAllText(path, text)
        Return path
    End Function

    ''' <summary>Writes a zip of the given entries (name, text) with SharpCompress.</summary>
    Private Function WriteZip(ByVal name As String, ByVal ParamArray entries() As String) As String
        ' Entries come as name, text pairs. The names are written as given, so names starting with
        ' "../" or "..\" land in the archive unchanged for the escape test.
        Dim path As String = IO.Path.Combine(Folder, name)
        ' Both resources are disposed in reverse order, the writer before the stream, so the zip
        ' is complete before the file is closed.
        Using output As IO.Stream = IO.File.Create(path), writer As IWriter = WriterFactory.Open(output, ArchiveType.Zip, New WriterOptions(CompressionType.Deflate))
            For i As Integer = 0 To entries.Length - 1 Step 2
                writer.Write(entries(i), New IO.MemoryStream(Encoding.UTF8.GetBytes(entries(i + 1))), Date.Now)
            Next
        End Using
        Return path
    End Function

    ''' <summary>
    ''' Writes a shell link as the shell does: the 76-byte header (flags: link info, arguments,
    ''' Unicode), the link info with a volume id and the target as local base path, then the arguments.
    ''' </summary>
    Private Function WriteLink(ByVal name As String, ByVal target As String, ByVal arguments As String) As String
        Dim path As String = IO.Path.Combine(Folder, name)
        ' The volume block is copied in as it stands; its 17 bytes fix the offsets computed below.
        Dim volume As Byte() = {&H11, 0, 0, 0, 3, 0, 0, 0, 0, 0, 0, 0, &H10, 0, 0, 0, 0}
        ' The target path, null-terminated in the default code page, becomes the link's local base
        ' path.
        Dim basePath As Byte() = Encoding.Default.GetBytes(target & vbNullChar)
        Dim info As New List(Of Byte)
        ' This is the total size of the link info: its 0x1C-byte header of seven 32-bit fields,
        ' the volume block, the path and one zero byte. For "C:\Windows\System32\cmd.exe" (27
        ' characters plus its null) that is 28 + 17 + 28 + 1 = 74.
        Dim size As Integer = &H1C + volume.Length + basePath.Length + 1
        ' The seven header fields, in order, are: total size, header size, flags 1 (volume and
        ' local base path present), volume offset 0x1C, base path offset 0x1C + 17 = 45, no
        ' network part (0), and the common path suffix at size - 1. That last offset points at the
        ' final zero byte, so the suffix is empty.
        For Each field As Integer In {size, &H1C, 1, &H1C, &H1C + volume.Length, 0, size - 1}
            info.AddRange(BitConverter.GetBytes(field))
        Next
        info.AddRange(volume) : info.AddRange(basePath) : info.Add(0)
        ' Bounds 0 to 75 give the header's 76 bytes; every field not set below stays zero.
        Dim header(75) As Byte
        BitConverter.GetBytes(&H4C).CopyTo(header, 0)
        ' The link's class identifier goes at offset 4, and the link flags at offset 20 below.
        Call New Guid("00021401-0000-0000-C000-000000000046").ToByteArray().CopyTo(header, 4)
        ' 0x2 marks link info, 0x20 arguments and 0x80 Unicode strings. No target ID list flag is
        ' set, so the link info follows the header directly.
        BitConverter.GetBytes(&H2 Or &H20 Or &H80).CopyTo(header, 20)
        Dim data As New List(Of Byte)(header)
        data.AddRange(info)
        ' The argument string's length is written as a 16-bit count of characters, not bytes. The
        ' text follows in UTF-16 because the Unicode flag is set; empty arguments give a zero
        ' count and no text.
        data.AddRange(BitConverter.GetBytes(CShort(arguments.Length)))
        data.AddRange(Encoding.Unicode.GetBytes(arguments))
        IO.File.WriteAllBytes(path, data.ToArray())
        Return path
    End Function

    ''' <summary>
    ''' Four files give four events. a.exe and b.txt may come in either order, but c.dll, in the
    ''' subfolder, must come last. The .exe and .dll are marked for virus scanning and the .txt is
    ''' not. Of the four files counted, the dot-file is the hidden one, and the other three fall
    ''' into the normal or archive counter.
    ''' </summary>
    <Fact>
    Public Sub FolderWalkRaisesEachFileBeforeItsSubfoldersAndCountsEach()
        Dim program As String = Touch("a.exe")
        Dim note As String = Touch("b.txt")
        Touch(".hidden")
        Dim deep As String = Touch("sub/c.dll")
        Search.DoCmdSearchFile(Folder)
        Assert.Equal(4, Seen.Count)
        Assert.Contains("search a.exe|" & program & "|True|False||", Seen)
        Assert.Contains("search b.txt|" & note & "|False|False||", Seen)
        Assert.Equal("search c.dll|" & deep & "|True|False||", Seen(3))
        Assert.Equal(4, TScanner.mMain.mintTotalFiles)
        Assert.Equal(1, TScanner.mMain.mintHiddenFiles)
        Assert.Equal(3, TScanner.mMain.mintNormalFiles + TScanner.mMain.mintArchive)
    End Sub

    ''' <summary>
    ''' The handler raises the stop flag on the first file, so neither the second top-level file nor
    ''' the subfolder is reported.
    ''' </summary>
    <Fact>
    Public Sub StopFlagEndsTheWalkAtOnce()
        Touch("a.exe") : Touch("b.exe") : Touch("sub/c.exe")
        StopAtFirst = True
        Search.DoCmdSearchFile(Folder)
        Assert.Equal(1, Seen.Count)
    End Sub

    ''' <summary>
    ''' The random name identifies this archive's extraction folder, %TEMP%\tav\&lt;name&gt;. With
    ''' .zip among the pipe-separated formats and unpack on, the archive is announced first. Each
    ''' entry then follows in archive order, with path "&lt;zip&gt;//&lt;entry&gt;", the archive as
    ''' its backup and its extracted text. FArchive counts the one archive.
    ''' </summary>
    <Fact>
    Public Sub ArchiveIsAnnouncedThenEachEntryExtractedUnderTempAndScanned()
        Dim name As String = "arc" & Guid.NewGuid().ToString("N")
        Dim zip As String = WriteZip(name & ".zip", "in/x.exe", "hello", "y.txt", "bye")
        TScanner.mMain.UnpackFormats = ".zip|.rar"
        TScanner.mMain.EnableUnpack = True
        Search.DoCmdSearchFile(Folder)
        Assert.Equal({"upx UPZip//|" & zip,
                      "search x.exe|" & zip & "//in/x.exe|True|True|" & zip & "|hello",
                      "search y.txt|" & zip & "//y.txt|True|True|" & zip & "|bye"}, Seen)
        Assert.Equal(1, TScanner.mMain.FArchive)
        ' The extraction folder goes once every entry is scanned.
        Assert.False(IO.Directory.Exists(IO.Path.Combine(Extractions, name)))
    End Sub

    ''' <summary>
    ''' With unpack off, the zip is counted as a file but raises no event: neither an announcement
    ''' nor a search of the archive itself.
    ''' </summary>
    <Fact>
    Public Sub ArchiveWithUnpackOffIsNeitherOpenedNorReported()
        WriteZip("a.zip", "x.exe", "hello")
        TScanner.mMain.UnpackFormats = ".zip"
        TScanner.mMain.EnableUnpack = False
        Search.DoCmdSearchFile(Folder)
        Assert.Empty(Seen)
        Assert.Equal(1, TScanner.mMain.mintTotalFiles)
    End Sub

    ''' <summary>
    ''' The two entries climbing out with "../" and "..\" would land in %TEMP%\tav itself, the
    ''' parent of this archive's extraction folder. Only ok.exe is extracted and reported, and
    ''' nothing appears in that parent.
    ''' </summary>
    <Fact>
    Public Sub ArchiveEntryLeavingTheExtractionFolderIsSkipped()
        Dim escape As String = "evil" & Guid.NewGuid().ToString("N") & ".exe"
        Dim zip As String = WriteZip("b.zip", "../" & escape, "bad", "..\" & escape, "bad", "ok.exe", "fine")
        TScanner.mMain.UnpackFormats = ".zip"
        TScanner.mMain.EnableUnpack = True
        Search.DoCmdSearchOneFile(zip)
        Assert.Equal({"upx UPZip//|" & zip, "search ok.exe|" & zip & "//ok.exe|True|True|" & zip & "|fine"}, Seen)
        Assert.False(IO.File.Exists(IO.Path.Combine(Extractions, escape)))
    End Sub

    ''' <summary>
    ''' The shortcut to the command shell raises only onLNK, with the target and arguments as
    ''' written in the link, and the .lnk file is gone after the walk.
    ''' </summary>
    <Fact>
    Public Sub ShortcutToCommandShellIsReportedAndDeleted()
        Dim link As String = WriteLink("evil.lnk", "C:\Windows\System32\cmd.exe", "/c del C:\x")
        Search.DoCmdSearchFile(Folder)
        Assert.Equal({"lnk " & link & "|C:\Windows\System32\cmd.exe|/c del C:\x"}, Seen)
        Assert.False(IO.File.Exists(link))
    End Sub

    ''' <summary>
    ''' The top-level folder scan does not enter out/ or far/, so tool.exe and inner.dll are reached
    ''' only through tool.lnk and far.lnk. The links themselves raise no event and stay on disk.
    ''' </summary>
    <Fact>
    Public Sub ShortcutToHarmlessTargetIsScannedNotDeleted()
        Dim target As String = Touch("out/tool.exe")
        Dim targetFolder As String = Touch("far/inner.dll")
        Dim link As String = WriteLink("tool.lnk", target, "")
        Dim folderLink As String = WriteLink("far.lnk", IO.Path.GetDirectoryName(targetFolder), "")
        TScanner.mMain.EnableLnkScan = False ' the folder scan follows links whatever it holds
        Search.DoCmdSearchFolder(Folder)
        Assert.Equal(2, Seen.Count)
        Assert.Contains("search tool.exe|" & target & "|True|False||", Seen)
        Assert.Contains("search inner.dll|" & targetFolder & "|True|False||", Seen)
        Assert.True(IO.File.Exists(link))
        Assert.True(IO.File.Exists(folderLink))
    End Sub

    <Fact>
    Public Sub ShortcutToAnAncestorOrBackAlongALinkIsNotWalkedAgain()
        ' A folder's own files come before its subfolders: a walk going round reports one each time round.
        Dim program As String = Touch("a.exe")
        ' The shortcut back to the test folder sits in a subfolder, so it is reached only after
        ' a.exe has been reported; following it would report a.exe a second time.
        IO.Directory.CreateDirectory(IO.Path.Combine(Folder, "sub"))
        WriteLink("sub/up.lnk", Folder, "")
        Search.DoCmdSearchFile(Folder)
        Assert.Equal({"search a.exe|" & program & "|True|False||"}, Seen)
        ' Two folders, each holding a shortcut to the other: the walk ends, each folder walked by itself
        ' and twice through the other's shortcut.
        Seen.Clear()
        ' p and q each hold one program, and their shortcuts sit one level down in "l", so each
        ' folder's program is reported before any shortcut in it is followed.
        Dim p As String = IO.Path.GetDirectoryName(Touch("pair/p/x.exe")), q As String = IO.Path.GetDirectoryName(Touch("pair/q/y.exe"))
        IO.Directory.CreateDirectory(IO.Path.Combine(p, "l")) : IO.Directory.CreateDirectory(IO.Path.Combine(q, "l"))
        WriteLink("pair/p/l/q.lnk", q, "") : WriteLink("pair/q/l/p.lnk", p, "")
        Search.DoCmdSearchFile(IO.Path.GetDirectoryName(p))
        Assert.Equal(6, Seen.Count)
    End Sub

    <Fact>
    Public Sub FolderThatDeniesAccessIsPassedOverAndTheWalkGoesOn()
        Dim closed As String = IO.Path.GetDirectoryName(Touch("closed/x.exe"))
        Dim open As String = Touch("open/y.exe")
        ' Root may read any folder: that right (CAP_DAC_OVERRIDE, CAP_DAC_READ_SEARCH) is taken from this
        ' thread for the walk, so the folder denies it as it denies any other account.
        Dim header As Integer() = {&H20080522, 0}, caps(1) As CapData
        capget(header, caps)
        Dim held As Integer = caps(0).Effective
        ' Only the effective set changes: &H6 clears bits 1 and 2, the two rights named above. The
        ' permitted set keeps them, which is what lets the Finally block raise them again.
        caps(0).Effective = held And Not &H6
        ' Mode 0 removes every permission bit from the closed folder, so once the rights are gone
        ' it cannot be listed.
        chmod(closed, 0)
        capset(header, caps)
        Try
            ' The walk runs synchronously on this thread, the one whose rights were dropped, so
            ' the scanner meets the denial.
            Search.DoCmdSearchFile(Folder)
        Finally
            ' Rights come back before the mode does. The mode is reset to &H1ED (octal 755) so
            ' Dispose's recursive delete can enter the folder.
            caps(0).Effective = held
            capset(header, caps)
            chmod(closed, &H1ED)
        End Try
        ' Only y.exe is reported: the closed folder yields nothing and the walk carries on to the
        ' open one.
        Assert.Equal({"search y.exe|" & open & "|True|False||"}, Seen)
    End Sub

    <Fact>
    Public Sub SystemVolumeInformationFolderIsGivenItsReadRight()
        IO.Directory.CreateDirectory(IO.Path.Combine(Folder, "System Volume Information"))
        Dim log As String = IO.Path.Combine(App, "TAV.log")
        ' Counts the log lines carrying the marker for that folder, before and after the walk, so
        ' lines left in the shared TAV.log by earlier runs cancel out. A missing log counts as
        ' zero.
        Dim tries As Func(Of Integer) = Function() If(IO.File.Exists(log), IO.File.ReadAllLines(log).Count(Function(line) line.Contains("| TScanner : System Volume Information |")), 0)
        Dim before As Integer = tries()
        Search.DoCmdSearchFile(Folder)
        ' Mono has no access rules on Linux, so giving the right fails and is logged: once, for that folder.
        Assert.Equal(before + 1, tries())
    End Sub

    ''' <summary>
    ''' Sequential layout, with three 32-bit fields in this order, matches the structure the
    ''' capability calls read and write.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Private Structure CapData
        Public Effective, Permitted, Inheritable As Integer
    End Structure
    ''' <summary>Linux's capability sets of the calling thread (header: version 3, thread 0 = this one).</summary>
    Private Declare Function capget Lib "libc" (ByVal header() As Integer, ByVal data() As CapData) As Integer
    Private Declare Function capset Lib "libc" (ByVal header() As Integer, ByVal data() As CapData) As Integer
    Private Declare Function chmod Lib "libc" (ByVal path As String, ByVal mode As Integer) As Integer

    ''' <summary>
    ''' The folder scan, given the folder with backslashes, reports only a.exe, with VirusScan
    ''' False. It reports neither b.txt, nor the file in sub/, nor the zip, though unpack is on. The
    ''' single-file scan then reports b.txt.
    ''' </summary>
    <Fact>
    Public Sub OneFileAndTopLevelFolderScans()
        Dim program As String = Touch("a.exe")
        Touch("b.txt") : Touch("sub/c.exe")
        WriteZip("z.zip", "x.exe", "hello")
        TScanner.mMain.UnpackFormats = ".zip"
        TScanner.mMain.EnableUnpack = True
        ' TAVRN hands on folders in the Windows form.
        Search.DoCmdSearchFolder(Folder.Replace("/", "\"))
        Assert.Equal({"search a.exe|" & program & "|False|False||"}, Seen)
        Seen.Clear()
        Search.DoCmdSearchOneFile(IO.Path.Combine(Folder, "b.txt"))
        Assert.Equal({"search b.txt|" & IO.Path.Combine(Folder, "b.txt") & "|False|False||"}, Seen)
    End Sub

    ''' <summary>
    ''' Gives a sub that puts back one registry value as it is now: the value, or its absence, or the
    ''' absence of its key (then the first missing key on its path is deleted).
    ''' </summary>
    Private Shared Function Restorer(ByVal root As RegistryKey, ByVal path As String, ByVal name As String) As Action
        Dim parts As String() = path.Split("\"c)
        Dim existing As Integer = 0
        ' Counts how many leading parts of the path exist as keys: for "A\B\C" with A and A\B
        ' present but not A\B\C, existing ends at 2.
        While existing < parts.Length AndAlso root.OpenSubKey(String.Join("\", parts, 0, existing + 1)) IsNot Nothing
            existing += 1
        End While
        If existing < parts.Length Then
            ' The first missing key ("A\B\C" in that example) is the one the test will create.
            ' Deleting its tree removes the key and anything beneath it, and the False argument
            ' keeps the call quiet if the key never appeared.
            Dim created As String = String.Join("\", parts, 0, existing + 1)
            Return Sub() root.DeleteSubKeyTree(created, False)
        End If
        ' Holds the value as it stands now, or Nothing when the key exists without it; the empty
        ' name is the key's default value.
        Dim old As Object = root.OpenSubKey(path).GetValue(name)
        Return Sub()
                   ' CreateSubKey opens the key or makes it again, so the restore works even after
                   ' a test deleted the key, as the failed-write test does with Winlogon.
                   Using key As RegistryKey = root.CreateSubKey(path)
                       If old Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, old)
                   End Using
               End Sub
    End Function

    ''' <summary>
    ''' Every value the scan may touch is captured before anything is written. A "1" under the
    ''' current user is fixed to "0", a UIHost of evil.exe is reset to logonui.exe, and a machine
    ''' value already "0" is only scanned. The scan gives twelve lines, two of them deletions.
    ''' </summary>
    <Fact>
    Public Sub RegistryScanResetsPolicyAndWinlogonValues()
        Const Policies As String = "Software\Microsoft\Windows\CurrentVersion\Policies\"
        Const Winlogon As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"
        Const Options As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Image File Execution Options"
        Dim lm As RegistryKey = Registry.LocalMachine, cu As RegistryKey = Registry.CurrentUser
        Dim restore As New List(Of Action) From {
            Restorer(lm, Options, ""), Restorer(lm, "SOFTWARE\Microsoft\Windows\CurrentVersion\policies\WinOldApp", "Disabled"),
            Restorer(lm, Policies & "System", "DisableRegistryTools"), Restorer(lm, Policies & "System", "DisableTaskMgr"),
            Restorer(lm, Policies & "System", "DisableRegedit"), Restorer(cu, Policies & "Explorer", "restrictrun"),
            Restorer(cu, Policies & "System", "DisableTaskMgr"), Restorer(lm, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\SystemRestore", "DisableSR"),
            Restorer(lm, Winlogon, "Shell"), Restorer(lm, Winlogon, "Userinit"), Restorer(lm, Winlogon, "UIHost")}
        Try
            lm.CreateSubKey(Options).Close() ' always there on Windows
            Registry.SetValue("HKEY_CURRENT_USER\" & Policies & "System", "DisableTaskMgr", "1")
            Registry.SetValue("HKEY_LOCAL_MACHINE\" & Policies & "System", "DisableRegedit", "0")
            Registry.SetValue("HKEY_LOCAL_MACHINE\" & Winlogon, "UIHost", "evil.exe")
            Search.DoCmdSearchREGFile()
            Assert.Contains("Fixed HKEY_CURRENT_USER\" & Policies & "System|Disable TaskManager|1 - Fixed", Seen)
            Assert.Equal("0", Registry.GetValue("HKEY_CURRENT_USER\" & Policies & "System", "DisableTaskMgr", Nothing))
            Assert.Contains("Fixed HKEY_LOCAL_MACHINE\" & Winlogon & "|logonui|evil.exe - Fixed", Seen)
            Assert.Equal("logonui.exe", Registry.GetValue("HKEY_LOCAL_MACHINE\" & Winlogon, "UIHost", Nothing))
            Assert.Equal(2, Seen.FindAll(Function(line) line.StartsWith("Delete ")).Count)
            ' A value already "0" is only scanned.
            Assert.Contains("Scan HKEY_LOCAL_MACHINE\" & Policies & "System|Disable Regedit Tool|0 - Scan", Seen)
            Assert.Equal(12, Seen.Count)
        Finally
            ' The restorers run in reverse order of capture, like a stack, so the Options
            ' restorer, captured first, runs last.
            restore.Reverse()
            restore.ForEach(Sub(undo) undo())
        End Try
    End Sub

    ''' <summary>
    ''' Winlogon is deleted and a file is put where its store folder would be, which makes writes
    ''' under that key fail. The scan then reports the shell value as Failed and gives no Fixed line
    ''' for that key.
    ''' </summary>
    <Fact>
    Public Sub RegistryScanReportsAValueItCannotWriteAsFailed()
        Const Winlogon As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"
        Const Options As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Image File Execution Options"
        Dim lm As RegistryKey = Registry.LocalMachine
        Dim restore As New List(Of Action) From {Restorer(lm, Options, ""), Restorer(lm, Winlogon, "Shell"), Restorer(lm, Winlogon, "Userinit"), Restorer(lm, Winlogon, "UIHost")}
        ' Mono keeps each key as a folder of its store: a file in the place of Winlogon's folder makes the
        ' writes to that key fail, as they fail on Windows for an account that is not an administrator.
        Dim blocked As String = IO.Path.Combine(If(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), "/etc/mono/registry"), "LocalMachine", "software", "microsoft", "windows nt", "currentversion", "winlogon")
        Try
            lm.CreateSubKey(Options).Close()
            ' Removing the key first removes its folder from the store, so the file written next
            ' can take its place.
            lm.DeleteSubKeyTree(Winlogon, False)
            IO.File.WriteAllText(blocked, "")
            Search.DoCmdSearchREGFile()
            Assert.Contains("Failed HKEY_LOCAL_MACHINE\" & Winlogon & "|Explorer|hello - Failed", Seen)
            Assert.DoesNotContain(Seen, Function(line) line.StartsWith("Fixed HKEY_LOCAL_MACHINE\" & Winlogon))
        Finally
            ' The file is deleted before the restorers run, since they recreate Winlogon's folder
            ' and its values in that place.
            IO.File.Delete(blocked)
            restore.Reverse()
            restore.ForEach(Sub(undo) undo())
        End Try
    End Sub

    ''' <summary>
    ''' Each thread of this process has an entry under /proc/self/task named by its id. Since the
    ''' process itself is listed, none of those ids may come back as a hidden process.
    ''' </summary>
    <Fact>
    Public Sub HiddenProcessSearchLeavesOutTheThreadsOfListedProcesses()
        Dim hidden As Dictionary(Of String, TScanner.processInfos) = New TScanner.cProcess().getHiddenPidList_bruteforce_method()
        For Each task As String In IO.Directory.GetDirectories("/proc/self/task")
            Assert.False(hidden.ContainsKey(IO.Path.GetFileName(task)), "thread " & task)
        Next
    End Sub
End Class
