Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports TEngine

''' <summary>
''' The engine's jobs through cEngine32's own members, and the rules they rest on. The database
''' jobs begin behind the licence check (Support.OpenBehindCheck); the quarantine folder, which QuarantineShow
''' makes only behind that check, is made here. Each test puts back the settings it changes.
''' </summary>
Public Class EngineTests
    Implements IDisposable

    ''' <summary>
    ''' WithEvents lets the three Handles methods below collect what the engine raises into Found,
    ''' Blocked and Errors. xUnit builds a new instance of this class for each test, so every test
    ''' starts with an empty engine and empty lists.
    ''' </summary>
    Private WithEvents Engine As New cEngine32
    ''' <summary>
    ''' A folder for this instance only, named with a GUID in "N" form (32 hex digits, no hyphens),
    ''' so concurrent or leftover runs never share files. Dispose deletes it with all its contents.
    ''' </summary>
    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "EngineTests" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Found As New List(Of cFileInfo)
    Private ReadOnly Blocked As New List(Of cUrlInfo)
    Private ReadOnly Errors As New List(Of String)
    ''' <summary>
    ''' Processes launched by RunAs; Dispose kills each one and waits for it to end.
    ''' </summary>
    Private ReadOnly Started As New List(Of Process)
    ''' <summary>
    ''' The quarantine files that existed before the test. Dispose deletes only the files added
    ''' since, and tests use Except against this list to find the one box they made.
    ''' </summary>
    Private ReadOnly Quarantined() As String
    ''' <summary>
    ''' Tells Dispose whether to remove the whole quarantine folder or only the files the test
    ''' added.
    ''' </summary>
    Private ReadOnly HadQuarantine As Boolean
    ''' <summary>
    ''' The prior TAV_WINDOWS value, put back by Dispose; if it was Nothing, setting it back removes
    ''' the variable.
    ''' </summary>
    Private ReadOnly Windows As String = Environment.GetEnvironmentVariable("TAV_WINDOWS")

    ' The engine's settings and its start entries, as they were before the test.
    Private Shared ReadOnly SavedKeys() As String = {"Software\TAV", "SOFTWARE\Microsoft\Windows\CurrentVersion\Run", "Software\Microsoft\Windows\CurrentVersion\Run"}
    ''' <summary>
    ''' Each tuple holds key path, value name, data and value kind, so Dispose can write every value
    ''' back with its original registry type.
    ''' </summary>
    Private ReadOnly Saved As New List(Of Tuple(Of String, String, Object, RegistryValueKind))

    Public Sub New()
        Directory.CreateDirectory(Work)
        For Each name As String In SavedKeys
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(name)
                If key Is Nothing Then Continue For
                For Each v As String In key.GetValueNames()
                    Saved.Add(Tuple.Create(name, v, key.GetValue(v), key.GetValueKind(v)))
                Next
            End Using
        Next
        ' This must run before the next line creates the folder, or HadQuarantine would always be
        ' True.
        HadQuarantine = Directory.Exists(Engine.SystemQuarantine)
        Directory.CreateDirectory(Engine.SystemQuarantine)
        ' GetFiles gives full paths, the same form Dispose and the tests get later, so Except can
        ' match them as plain strings.
        Quarantined = Directory.GetFiles(Engine.SystemQuarantine)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each name As String In SavedKeys
            ' The key is opened writable. Every value is cleared first and then only the saved
            ' ones are written back, so values a test added disappear and changed values return to
            ' their old data and kind.
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(name, True)
                If key Is Nothing Then Continue For
                For Each v As String In key.GetValueNames()
                    key.DeleteValue(v)
                Next
                For Each s In Saved.Where(Function(x) x.Item1 = name)
                    key.SetValue(s.Item2, s.Item3, s.Item4)
                Next
            End Using
        Next
        ' Each copy of sleep would otherwise run for its full 60 seconds. WaitForExit makes sure
        ' it has ended before Work is deleted below.
        For Each p As Process In Started
            p.Kill() : p.WaitForExit()
        Next
        Environment.SetEnvironmentVariable("TAV_WINDOWS", Windows)
        Engine.dbConn.Close() : Engine.CuConn.Close()
        ' Only boxes made during the test are removed; entries that were there before stay.
        For Each f As String In Directory.GetFiles(Engine.SystemQuarantine).Except(Quarantined)
            File.Delete(f)
        Next
        ' The folder is removed as a whole only when the constructor created it.
        If Not HadQuarantine Then Directory.Delete(Engine.SystemQuarantine, True)
        Directory.Delete(Work, True)
    End Sub

    ''' <summary>
    ''' The event passes the name ByRef; only the cFileInfo is kept, for the asserts.
    ''' </summary>
    Private Sub Engine_onVirusFound(ByRef nFileName As String, ByVal nFileInfo As cFileInfo) Handles Engine.onVirusFound
        Found.Add(nFileInfo)
    End Sub

    Private Sub Engine_onUrlBlock(ByRef nUrl As String, ByRef nUrlInfo As cUrlInfo) Handles Engine.onUrlBlock
        Blocked.Add(nUrlInfo)
    End Sub

    Private Sub Engine_onEngineError(ByRef nstr As String) Handles Engine.onEngineError
        Errors.Add(nstr)
    End Sub

    ''' <summary>
    ''' Writes the text into Work under the given name and returns the full path. Calling it twice
    ''' with one name overwrites the first file, as UseWindows relies on.
    ''' </summary>
    Private Function MakeFile(ByVal name As String, ByVal text As String) As String
        Dim file As String = Path.Combine(Work, name)
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    ''' <summary>
    ''' The hash is written as uppercase hex, two characters per byte (a byte of 10 gives "0A"), so
    ''' 16 bytes become 32 characters. Tests store this value in the definition's virus_crc_check
    ''' column.
    ''' </summary>
    Private Shared Function Md5Of(ByVal file As String) As String
        Using md5 As MD5 = MD5.Create()
            Return String.Concat(md5.ComputeHash(IO.File.ReadAllBytes(file)).Select(Function(b) b.ToString("X2")))
        End Using
    End Function

    ''' <summary>One definition: head and detail row, the patterns at their own index (virus_like0..9).</summary>
    Private Sub AddVirus(ByVal id As Integer, ByVal action As String, ByVal crc As String, ByVal script As String, ByVal ParamArray likes() As String)
        ' Head and detail share one number as id and id_virus, which is why a match on definition
        ' 7 reports both VirusID and VirusIDDet as "7".
        Exec(Engine.dbConn, "INSERT INTO vdb_virus_collection_head (id, virus_name) VALUES (?, ?)", id, "Virus" & id)
        Exec(Engine.dbConn, "INSERT INTO vdb_virus_collection_detail (id, id_virus, virus_alias, virus_type, removal_script, virus_crc_check, default_action) VALUES (?, ?, ?, ?, ?, ?, ?)",
             id, id, "Alias" & id, "Worm", script, crc, action)
        ' likes(i) goes into the column virus_like{i}. For example, AddVirus(3, "QUARANTINE", "",
        ' "", "", "format c:", "del /s") gives likes = {"", "format c:", "del /s"}, filling
        ' virus_like0 with "", virus_like1 with "format c:" and virus_like2 with "del /s".
        For i As Integer = 0 To likes.Length - 1
            Exec(Engine.dbConn, "UPDATE vdb_virus_collection_detail SET virus_like" & i & " = ? WHERE id_virus = ?", likes(i), id)
        Next
    End Sub

    Private Sub AddUrl(ByVal host As String, ByVal access As String)
        ' url_ID is always 5, and each test calls AddUrl at most once. The error and navigate
        ' columns get fixed text that no test checks.
        Exec(Engine.dbConn, "INSERT INTO url_tb (url_ID, Url_String, Url_Access, Url_Error, Url_Navigate) VALUES (?, ?, ?, ?, ?)", 5, host, access, "error", "navigate")
    End Sub

    ''' <summary>The open browser windows, as the SHDocVw/NDde stand-ins read them; gives the list file.</summary>
    Private Function UseWindows(ByVal line As String) As String
        ' Each line of the list is "browser exe|address". Tests read the file back afterwards to
        ' see which address the engine gave the window.
        Dim list As String = MakeFile("windows.txt", line)
        Environment.SetEnvironmentVariable("TAV_WINDOWS", list)
        Return list
    End Function

    ''' <summary>A process that shows under the given name (a copy of sleep), ended by Dispose.</summary>
    Private Sub RunAs(ByVal name As String)
        Dim exe As String = Path.Combine(Work, name)
        ' The copy's file name is what the process shows as its name. The argument keeps it alive
        ' for 60 seconds, and the 300 ms pause gives it time to appear before the engine lists
        ' processes.
        IO.File.Copy("/bin/sleep", exe)
        Started.Add(Process.Start(New ProcessStartInfo(exe, "60") With {.UseShellExecute = False}))
        Threading.Thread.Sleep(300)
    End Sub

    <Fact>
    Public Sub AFileFoundByItsMD5IsMovedIntoTheQuarantine()
        ' Every test that touches the database begins with OpenBehindCheck.
        OpenBehindCheck(Engine)
        Dim file As String = MakeFile("sample.exe", "MZ the infected sample")
        AddVirus(7, "QUARANTINE", Md5Of(file), "")
        ' The second argument is the path reported in FilePath, not the file's real place. The
        ' empty third argument and False mean this is not an archive entry, and the True result
        ' means a definition matched.
        Assert.True(Engine.CekOneFile(file, "C:\shown\sample.exe", "", False))
        Dim info As cFileInfo = Assert.Single(Found)
        Assert.Equal({"sample.exe", "C:\shown\sample.exe", "QUARANTINE", "Virus7", "Alias7", "7", "7", "Worm", "True"},
                     {info.FileName, info.FilePath, info.VirusAction, info.VirusName, info.VirusAlias, info.VirusID, info.VirusIDDet, info.VirusType, info.VirusClean})
        Assert.False(IO.File.Exists(file))
        ' For a quarantined file, VirusPakin holds the path of the new box, which ends in ".tq".
        Assert.EndsWith(".tq", info.VirusPakin)
        Assert.True(IO.File.Exists(info.VirusPakin))
    End Sub

    <Theory>
    <InlineData("DELETE")>
    <InlineData("QUARANTINE-REMOVE")>
    <InlineData("BUNDLE")>
    Public Sub TheRemovalScriptOfTheRowDeletesTheFile(ByVal action As String)
        OpenBehindCheck(Engine)
        ' Adding the action to the text gives each theory case its own content and so its own MD5.
        Dim file As String = MakeFile("dropper.exe", "MZ the dropper " & action)
        Dim companion As String = MakeFile("dropper.exe.cfg", "settings of the dropper")
        ' The script lines are separated by LF. %filename% stands for the scanned file's path, so
        ' the second remove line deletes the companion file named path plus ".cfg"; both deletions
        ' are asserted below.
        AddVirus(8, action, Md5Of(file), "alias main" & vbLf & "remove ""%filename%""" & vbLf & "remove ""%filename%.cfg""")
        Assert.True(Engine.CekOneFile(file, file, "", False))
        ' The row's action is reported unchanged for all three actions.
        Assert.Equal(action, Assert.Single(Found).VirusAction)
        Assert.False(IO.File.Exists(file))
        Assert.False(IO.File.Exists(companion))
    End Sub

    <Fact>
    Public Sub AnArchiveEntryStaysWhileTheLicenceCheckIsNotPassed()
        OpenBehindCheck(Engine)
        Dim entry As String = MakeFile("inner.exe", "MZ the packed sample")
        Dim archive As String = MakeFile("outer.zip", "PK archive")
        AddVirus(9, "QUARANTINE", Md5Of(entry), "")
        ' The entry is checked as an archive member: the shown path joins archive and entry, the
        ' third argument names the archive, and True marks it as archived.
        Assert.True(Engine.CekOneFile(entry, "outer.zip\inner.exe", archive, True))
        Dim info As cFileInfo = Assert.Single(Found)
        ' ZipVirusVault moves the archive only after LoadDataBase has accepted the engine access key.
        Assert.Equal({"QUARANTINE FAILD!", archive, "Virus9"}, {info.VirusAction, info.VirusPakin, info.VirusName})
        Assert.True(info.FileZipFile)
        Assert.True(IO.File.Exists(archive))
    End Sub

    <Fact>
    Public Sub AScriptFileIsFoundByThePatternsOfARow()
        OpenBehindCheck(Engine)
        ' The file writes "FORMAT C:" in capitals while the row holds "format c:", so the passing
        ' test shows that pattern matching ignores case.
        Dim file As String = MakeFile("run.bat", "@echo off" & vbCrLf & "FORMAT C: /q" & vbCrLf & "del /s *.doc")
        ' An empty crc leaves only the patterns; they land in virus_like1 and virus_like2, with
        ' virus_like0 empty.
        AddVirus(3, "QUARANTINE", "", "", "", "format c:", "del /s")
        Assert.True(Engine.CekOneFile(file, file, "", False))
        Dim info As cFileInfo = Assert.Single(Found)
        Assert.Equal({"Virus3", "QUARANTINE", "True"}, {info.VirusName, info.VirusAction, info.VirusClean})
        Assert.False(IO.File.Exists(file))
    End Sub

    <Fact>
    Public Sub NothingIsFoundForAnUnknownMD5OrAnEmptyPath()
        OpenBehindCheck(Engine)
        ' The stored MD5 cannot match the file written below.
        AddVirus(1, "DELETE", "0123456789ABCDEF0123456789ABCDEF", "")
        Dim file As String = MakeFile("clean.exe", "MZ a clean program")
        ' The read-only flag is checked again at the end, showing that a scan with no match leaves
        ' the file's attributes as they were.
        IO.File.SetAttributes(file, FileAttributes.ReadOnly)
        Assert.False(Engine.CekOneFile(file, file, "", False))
        ' An empty path returns False and raises no error.
        Assert.False(Engine.CekOneFile("", "", "", False))
        Assert.Empty(Found)
        Assert.True(IO.File.Exists(file))
        Assert.Equal(FileAttributes.ReadOnly, IO.File.GetAttributes(file))
    End Sub

    <Fact>
    Public Sub APatternRowMatchesOnlyWhenAllItsPatternsArePresent()
        OpenBehindCheck(Engine)
        ' The likes fill virus_like0 to virus_like9: "format c:" in virus_like1, "del /s" in
        ' virus_like9, and the rest empty. part.cmd holds only the first pattern, so it is not
        ' found; whole.cmd holds both, in the other order and in other case, so it is found.
        AddVirus(4, "QUARANTINE", "", "", "", "format c:", "", "", "", "", "", "", "", "del /s")
        Dim part As String = MakeFile("part.cmd", "format c: /q")
        Assert.False(Engine.CekOneFile(part, part, "", False))
        Dim whole As String = MakeFile("whole.cmd", "del /s x" & vbCrLf & "FORMAT C: /q")
        Assert.True(Engine.CekOneFile(whole, whole, "", False))
        Assert.Equal(whole, Assert.Single(Found).FilePath)
    End Sub

    <Fact>
    Public Sub AQuarantinedFileIsRestoredToItsPath()
        Dim file As String = Path.Combine(Work, "restore.dll")
        ' The bytes run 0 to 250 and then start again at 0, 1001 bytes in all. A restore that
        ' changed, lost or added any byte would fail the Equal below.
        Dim data() As Byte = Enumerable.Range(0, 1001).Select(Function(i) CByte(i Mod 251)).ToArray()
        IO.File.WriteAllBytes(file, data)
        ' Quarantine and restore run without OpenBehindCheck; no database work is needed for them.
        Assert.True(Engine.QuarantineFile("Alias1", file))
        Assert.False(IO.File.Exists(file))
        Dim box As String = Assert.Single(Directory.GetFiles(Engine.SystemQuarantine, "*.tq").Except(Quarantined))
        ' RestoreFiles takes the box path, puts the bytes back at the recorded path and removes
        ' the box.
        Assert.True(Engine.RestoreFiles(box))
        Assert.Equal(data, IO.File.ReadAllBytes(file))
        Assert.False(IO.File.Exists(box))
    End Sub

    ''' <summary>
    ''' A file restored where another file now stands: the box's YES writes it over that file, NO beside it
    ''' under a new name. The box is answered as the user would.
    ''' </summary>
    <Fact>
    Public Sub ARestoreOverAnExistingFileReplacesItOrTakesANewName()
        Dim file As String = Path.Combine(Work, "restore.dll")
        Dim data() As Byte = Enumerable.Range(0, 501).Select(Function(i) CByte(i Mod 241)).ToArray()
        Dim answer As DialogResult
        ' The WinForms timer ticks every 100 ms while RestoreFiles shows its box. Each tick sets
        ' DialogResult on any open form whose type is named "MessageBoxForm", which closes it with
        ' the current answer. The lambda captures the loop variable, so the first pass answers Yes
        ' and the second answers No.
        Using answerer As New Timer With {.Interval = 100, .Enabled = True}
            AddHandler answerer.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList().ForEach(Sub(f) f.DialogResult = answer)
            ' The Yes pass writes the restored bytes over the file. The No pass keeps the new text
            ' and restores beside it as "restore (1).dll", which is why the file ends with the
            ' text checked at the end.
            For Each answer In {DialogResult.Yes, DialogResult.No}
                IO.File.WriteAllBytes(file, data)
                Assert.True(Engine.QuarantineFile("Alias1", file))
                IO.File.WriteAllText(file, "the file now at that path")
                Assert.True(Engine.RestoreFiles(Assert.Single(Directory.GetFiles(Engine.SystemQuarantine, "*.tq").Except(Quarantined))))
                Assert.Equal(data, IO.File.ReadAllBytes(If(answer = DialogResult.Yes, file, Path.Combine(Work, "restore (1).dll"))))
            Next
        End Using
        Assert.Equal("the file now at that path", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub AFileThatCannotBeOpenedContainsNoText()
        ' Running on a task with a 5-second wait makes a hang fail the test instead of blocking
        ' it. A file that cannot be opened gives False.
        Dim search As Task(Of Boolean) = Task.Run(Function() Engine.ContainsText(Path.Combine(Work, "missing.txt"), "text"))
        Assert.True(search.Wait(5000))
        Assert.False(search.Result)
    End Sub

    <Fact>
    Public Sub ABarredAddressIsRecordedAndInternetExplorerSentToTheErrorPage()
        OpenBehindCheck(Engine)
        ' The access is stored as "NotAllow" and reported as "Not Allow".
        AddUrl("bad.example", "NotAllow")
        Dim list As String = UseWindows("C:\Program Files\Internet Explorer\iexplore.exe|http://bad.example/page")
        Assert.True(Engine.CekOneURL("http://bad.example/page", "Internet Explorer"))
        Assert.Equal("Not Allow", Assert.Single(Blocked).UrlAccess)
        ' The engine rewrote the window's address in the list to the local Help/Error.html page,
        ' and the next line checks that page exists under App.
        Assert.EndsWith("/Help/Error.html", IO.File.ReadAllText(list).Trim())
        Assert.True(IO.File.Exists(Path.Combine(App, "Help", "Error.html")))
        ' The engine's own handler writes the history only for an administrator (root here).
        Dim history As DataRow() = Rows(Engine.CuConn, "SELECT * FROM tblUrlHistory").Cast(Of DataRow).ToArray()
        If AdminRight.IsRunningAsAdmin() Then
            ' "Borwser" is the column name as the table spells it.
            Assert.Equal({"bad.example", "Not Allow", "Internet Explorer"}, {Assert.Single(history)("Url_String"), history(0)("Url_Access"), history(0)("Borwser")})
        Else
            Assert.Empty(history)
        End If
    End Sub

    <Fact>
    Public Sub ABlockedAddressSendsFirefoxToTheErrorPageOverDde()
        OpenBehindCheck(Engine)
        AddUrl("bad.example", "Block")
        Dim list As String = UseWindows("C:\Program Files\Mozilla Firefox\firefox.exe|http://bad.example/")
        ' Starts a running process named firefox before the address is checked.
        RunAs("firefox")
        ' The address comes in three quoted fields: the address, a title and an empty field. The
        ' error page is still reached, so the engine reads the address from the first field.
        Assert.True(Engine.CekOneURL("""http://bad.example/"",""Bad"",""""", "Mozilla Firefox"))
        Assert.EndsWith("/Help/Error.html", IO.File.ReadAllText(list).Trim())
    End Sub

    <Fact>
    Public Sub TheHostOfTheAddressIsWhatIsLookedUp()
        OpenBehindCheck(Engine)
        AddUrl("bad.example", "Allow")
        Dim list As String = UseWindows("C:\Program Files\Internet Explorer\iexplore.exe|http://bad.example/deep/page")
        ' good.example is the host here even though the path holds bad.example, so nothing
        ' matches. On the next line the path and query are ignored and the host alone matches.
        Assert.False(Engine.CekOneURL("http://good.example/bad.example", "Internet Explorer"))
        Assert.True(Engine.CekOneURL("http://bad.example/deep/page?q=1", "Internet Explorer"))
        Assert.Equal("bad.example", Assert.Single(Blocked).UrlString)
        ' With "Allow" the address is still reported, but the window keeps its address and is not
        ' sent to the error page.
        Assert.EndsWith("|http://bad.example/deep/page", IO.File.ReadAllText(list).Trim())
    End Sub

    <Fact>
    Public Sub AShortcutWithArgumentsIsReported()
        ' Only the shortcut with non-empty arguments is reported: FileName holds the .lnk path and
        ' FilePath holds its target.
        Engine.CekOneLNK("C:\x\photo.lnk", "C:\Windows\System32\cmd.exe", "/c start virus.exe")
        Engine.CekOneLNK("C:\x\plain.lnk", "C:\x\plain.txt", "")
        Dim info As cFileInfo = Assert.Single(Found)
        Assert.Equal({"C:\x\photo.lnk", "C:\Windows\System32\cmd.exe"}, {info.FileName, info.FilePath})
    End Sub

    <Fact>
    Public Sub TheFirstStartWritesTheSettingsThatReadRegistrysReads()
        ' Removing the settings key makes ReadRegistrys take its first-start path. False means no
        ' error is raised if the key is already gone.
        Registry.CurrentUser.DeleteSubKeyTree("Software\TAV", False)
        Engine.ReadRegistrys()
        ' A value named after OSName holding "OK" marks that the settings have been written.
        Assert.Equal("OK", Registry.GetValue(cEngine32.SettingsKey, Engine.OSName, ""))
        Assert.Equal({"True", "False", ".zip|.rar"}, {Registry.GetValue(cEngine32.SettingsKey, "EnableURLScan", ""), Registry.GetValue(cEngine32.SettingsKey, "EnableSound", ""), Engine.UnpackFormats})
        ' The start entry written to the user's Run key is put back by Dispose, since that key is
        ' in SavedKeys.
        Assert.Contains("ELVILOR.exe", CStr(Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Run", Engine.OSName, "")))
        Registry.SetValue(cEngine32.SettingsKey, "EnableUnpack", True)
        Registry.SetValue(cEngine32.SettingsKey, "UnpackFormats", ".zip")
        ' A second engine reads the values set just above, which shows that ReadRegistrys loads
        ' its fields from the key.
        Dim other As New cEngine32
        other.ReadRegistrys()
        Assert.True(other.EnableUnpack)
        Assert.Equal(".zip", other.UnpackFormats)
    End Sub

    <Fact>
    Public Sub AGuardIsOnWhenItRunsOrIsEnabled()
        Engine.ReadRegistrys()
        For Each setting As String In {"EnableURLScan", "EnableUSBScan", "EnableRNTScan"}
            Registry.SetValue(cEngine32.SettingsKey, setting, False)
        Next
        ' With all three settings False and none of the three processes running, every guard reads
        ' as off.
        Engine.GETTAVService() : Engine.GETUSBService() : Engine.GETRNTService()
        Assert.Equal({False, False, False}, {Engine.URLScannerON, Engine.USBScannerON, Engine.RNTScannerON})
        ' Starting the three named processes is enough to turn every guard on, even though the
        ' settings stay False.
        RunAs("TAVUS") : RunAs("TAVUT") : RunAs("TAVRN")
        Engine.GETTAVService() : Engine.GETUSBService() : Engine.GETRNTService()
        Assert.Equal({True, True, True}, {Engine.URLScannerON, Engine.USBScannerON, Engine.RNTScannerON})
    End Sub

    <Fact>
    Public Sub TheShellMenuStartsTheScannerOnTheChosenItem()
        Dim kinds() As String = {"*", "Drive", "Directory"}
        ' Records which items already had the TAVG verb, so the Finally block deletes only the
        ' ones this test created.
        Dim had As List(Of String) = kinds.Where(Function(k) Registry.ClassesRoot.OpenSubKey(k & "\shell\TAVG") IsNot Nothing).ToList()
        Try
            Engine.AddShellMenu()
            For Each k As String In kinds
                ' The command is the engine's path (myt) followed by " /cussc|%1"; the shell puts
                ' the chosen item in place of %1.
                Assert.Equal(Engine.myt & " /cussc|%1", Registry.GetValue("HKEY_CLASSES_ROOT\" & k & "\shell\TAVG\command", "", ""))
            Next
        Finally
            For Each k As String In kinds.Except(had)
                Registry.ClassesRoot.DeleteSubKeyTree(k & "\shell\TAVG", False)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub LogLinesAreAddedToTheLogFiles()
        Dim logs() As String = {Path.Combine(App, "TAV.log"), Path.Combine(App, "Scan.log")}
        ' Keeps each log's content, or Nothing when the log is absent, so Finally can rewrite or
        ' delete it.
        Dim before() As String = logs.Select(Function(f) If(IO.File.Exists(f), IO.File.ReadAllText(f), Nothing)).ToArray()
        Try
            Engine.onLog("RNT", "guard started")
            Engine.onScanLog("TAVST", "scan finished")
            ' Each log line ends with " | source | text"; the text before it is not checked.
            Assert.EndsWith(" | RNT | guard started", IO.File.ReadAllLines(logs(0)).Last())
            Assert.EndsWith(" | TAVST | scan finished", IO.File.ReadAllLines(logs(1)).Last())
        Finally
            For i As Integer = 0 To 1
                If before(i) Is Nothing Then IO.File.Delete(logs(i)) Else IO.File.WriteAllText(logs(i), before(i))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub EverySoundComesFromTAview()
        Engine.ReadRegistrys()
        Registry.SetValue(cEngine32.SettingsKey, "EnableSound", True)
        ' No sound card here: the stand-in is ALSA's null device (bin/asound.conf).
        Dim alsa As String = Environment.GetEnvironmentVariable("ALSA_CONFIG_PATH")
        ' The variable is set only when it was unset, and Finally puts back the earlier value,
        ' where Nothing removes it.
        If alsa Is Nothing Then Environment.SetEnvironmentVariable("ALSA_CONFIG_PATH", Path.Combine(App, "asound.conf"))
        Try
            For Each sound As String In {"VirusFound", "NotAllow", "StartScan", "AbortScan", "UpdateComplete", "FoundUSB"}
                Engine.onPlayEvent(sound)
            Next
            ' None of the six sound names raised onEngineError. The pause that follows gives any
            ' playback one second to run while the variable is still set.
            Assert.Empty(Errors)
            Threading.Thread.Sleep(1000)
        Finally
            Environment.SetEnvironmentVariable("ALSA_CONFIG_PATH", alsa)
        End Try
    End Sub

End Class
