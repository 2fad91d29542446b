Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports TEngine

''' <summary>
''' The URL guard (TAVUS) and the real-time guard (TAVRN): their starts as processes, and their jobs
''' through their own hidden forms, with the browser and Explorer windows in a TAV_WINDOWS file.
''' </summary>
Public Class GuardTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder under the temp path, because xUnit builds a new instance of
    ''' the class for every test and runs Dispose after it. The folder holds the windows file and
    ''' every folder made by Folder, and Dispose deletes all of it.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "guards" & Guid.NewGuid().ToString("N"))
    Private ReadOnly windows As String = Path.Combine(dir, "windows.txt")
    ''' <summary>
    ''' Holds the value each registry name had before this test first changed it, or Nothing if the
    ''' value did not exist, so Dispose can put it back or delete it.
    ''' </summary>
    Private ReadOnly saved As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Paths in the application folder that did not exist when the test began. Dispose removes only
    ''' these, so logs and a quarantine folder that were already there are left alone.
    ''' </summary>
    Private ReadOnly made As New List(Of String)
    Private ReadOnly forms As New List(Of Form)
    Private ReadOnly checks As New List(Of String)
    Private ReadOnly checkTimes As New List(Of Date)

    Public Sub New()
        Directory.CreateDirectory(dir)
        Environment.SetEnvironmentVariable("TAV_WINDOWS", windows)
        For Each name As String In {"TAV.log", "Scan.log", "UrlBlock.log", "Quarantine"}
            Dim p As String = Path.Combine(App, name)
            ' Both checks are needed because Quarantine may be a folder while the others are
            ' files. A path that exists as either one is not recorded.
            If Not File.Exists(p) AndAlso Not Directory.Exists(p) Then made.Add(p)
        Next
        Setting("TAV", "OK") ' the settings exist, so ReadRegistrys reads them
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The list is copied first because closing a form takes it out of Application.OpenForms
        ' while the loop is still running.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Name = "frmAlertWindow" Then f.Close() ' closed, so that each frees its slot for the next test
        Next
        For Each f As Form In forms
            ' The watcher's events are switched off before its form is disposed, so it raises no
            ' events into a disposed form. Member reads Watcher as a property or a field,
            ' whichever exists.
            Dim watch As Object = If(TypeOf f Is TAVRN.frmRNT, CType(f, TAVRN.frmRNT).TWatchClass, Nothing)
            If watch IsNot Nothing AndAlso Member(watch, "Watcher") IsNot Nothing Then Member(watch, "Watcher").EnableRaisingEvents = False
            f.Dispose()
        Next
        Application.DoEvents()
        TScanner.mMain.stop_Scan = False ' tmIE4 sets it when the last Explorer window goes
        Environment.SetEnvironmentVariable("TAV_WINDOWS", Nothing)
        ' Restores the settings key from saved. A name that had no value before the test is
        ' deleted, and DeleteValue with False does not throw if the value is already gone.
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\TAV")
            For Each kv As KeyValuePair(Of String, Object) In saved
                If kv.Value Is Nothing Then key.DeleteValue(kv.Key, False) Else key.SetValue(kv.Key, kv.Value)
            Next
            key.Flush()
        End Using
        For Each p As String In made
            If File.Exists(p) Then File.Delete(p)
            If Directory.Exists(p) Then Directory.Delete(p, True)
        Next
        Directory.Delete(dir, True)
    End Sub

    ' ---- helpers ----

    ''' <summary>Sets a value under the engine's settings key, written out at once for the programs started.</summary>
    Private Sub Setting(ByVal name As String, ByVal value As String)
        ' CreateSubKey opens the key, or makes it if it is missing. Only the first change to a
        ' name records its old value, so calling Setting twice for the same name in one test still
        ' restores the true original.
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\TAV")
            If Not saved.ContainsKey(name) Then saved(name) = key.GetValue(name)
            key.SetValue(name, value)
            ' Flushed at once so that a program started by StartProgram, in its own process, reads
            ' the new value.
            key.Flush()
        End Using
    End Sub

    ''' <summary>
    ''' Reads a member by reflection, looking for a property first, then a field, then a method
    ''' called with no arguments. When target is a Type the member is shared and owner is Nothing.
    ''' For example, Member(urls, "GetIEUrl") calls a shared getter. If the name matches nothing,
    ''' GetMethod returns Nothing and the call fails.
    ''' </summary>
    Private Shared Function Member(ByVal target As Object, ByVal name As String) As Object
        Const all As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static
        Dim t As Type = If(TypeOf target Is Type, CType(target, Type), target.GetType())
        Dim owner As Object = If(TypeOf target Is Type, Nothing, target)
        If t.GetProperty(name, all) IsNot Nothing Then Return t.GetProperty(name, all).GetValue(owner)
        If t.GetField(name, all) IsNot Nothing Then Return t.GetField(name, all).GetValue(owner)
        Return t.GetMethod(name, all).Invoke(owner, Nothing)
    End Function

    ''' <summary>
    ''' Each line is an executable path and an address, split by "|", and the whole file is the list
    ''' of windows the guards see. Calling it with no lines writes an empty file, which means no
    ''' windows are open.
    ''' </summary>
    Private Sub ShowWindows(ByVal ParamArray lines() As String)
        File.WriteAllLines(windows, lines)
    End Sub

    ''' <summary>
    ''' Creates a folder under dir that holds the given files. Each file's text includes its own
    ''' name, so no two files have the same bytes. The name may be nested, as Path.Combine("files",
    ''' "deeper") shows, and the full path is returned.
    ''' </summary>
    Private Function Folder(ByVal name As String, ByVal ParamArray files() As String) As String
        Dim p As String = Path.Combine(dir, name)
        Directory.CreateDirectory(p)
        For Each f As String In files
            File.WriteAllText(Path.Combine(p, f), "content of " & f & " for the real-time guard")
        Next
        Return p
    End Function

    ''' <summary>An Explorer window's line: the shell's file URL of a folder as ValidatePath reads it back.</summary>
    Private Shared Function Explorer(ByVal folderPath As String) As String
        Return "C:\Windows\explorer.exe|file:///" & folderPath.Replace(" ", "%20")
    End Function

    ''' <summary>
    ''' Both guards show forms named frmAlertWindow inside this one test process, so the assembly
    ''' check keeps to one program's alerts. Hidden alerts are skipped.
    ''' </summary>
    Private Shared Function Alerts(ByVal program As Assembly) As List(Of Form)
        Return Application.OpenForms.Cast(Of Form).Where(Function(f) f.Name = "frmAlertWindow" AndAlso f.Visible AndAlso f.GetType().Assembly Is program).ToList()
    End Function

    ''' <summary>
    ''' The parameters are ByRef to match the event. checks and checkTimes are appended together, so
    ''' the same index in each refers to the same check.
    ''' </summary>
    Private Sub OnUrlChecked(ByRef url As String, ByRef info As cUrlInfo)
        checks.Add(info.BorwserName & "|" & info.UrlString)
        checkTimes.Add(Date.Now)
    End Sub

    ''' <summary>frmUrl opened as the program opens it, its databases opened behind the check, and url_tb rows (host, access, reason).</summary>
    Private Function StartUrlGuard(ByVal browsers As String, ByVal ParamArray rows()() As String) As TAVUS.frmUrl
        Setting("URLBrowsers", browsers)
        Setting("OffURLBrowsers", "0")
        Dim form As New TAVUS.frmUrl
        forms.Add(form)
        form.Show()
        Dim engine As cEngine32 = Member(form, "Engine32")
        OpenBehindCheck(engine)
        For Each row As String() In rows
            Exec(engine.dbConn, "INSERT INTO url_tb (Url_String, Url_Access, Url_Error, Url_Navigate) VALUES (?, ?, ?, '')", row(0), row(1), row(2))
        Next
        AddHandler engine.onUrlBlock, AddressOf OnUrlChecked
        Return form
    End Function

    ''' <summary>frmRNT opened as the program opens it, with its databases opened behind the check.</summary>
    Private Function StartRealTimeGuard() As TAVRN.frmRNT
        TScanner.mMain.stop_Scan = False ' as in a new process
        Dim form As New TAVRN.frmRNT
        forms.Add(form)
        form.Show()
        OpenBehindCheck(Member(form, "Engine32"))
        Return form
    End Function

    ''' <summary>
    ''' Unlike Alerts, this also finds a hidden alert, so a test can check that the count was
    ''' hidden. It returns Nothing if TAVRN has no alert form open.
    ''' </summary>
    Private Shared Function Counter() As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "frmAlertWindow" AndAlso f.GetType().Assembly Is GetType(TAVRN.frmRNT).Assembly)
    End Function

    ''' <summary>
    ''' Returns a condition for Pump to poll. It holds when the TAVRN alert is visible, shows
    ''' filePath, and its scan label matches the pattern, where "[[]" is a literal bracket. For
    ''' example, scan "Scan" matches "Scan [2]" but not "Found [2]".
    ''' </summary>
    Private Shared Function Shows(ByVal scan As String, ByVal filePath As String) As Func(Of Boolean)
        Return Function()
                   Dim c As Form = Counter()
                   Return c IsNot Nothing AndAlso c.Visible AndAlso c.Controls("lblURL").Text = filePath AndAlso c.Controls("lblScan").Text Like scan & " [[]*]"
               End Function
    End Function

    ' ---- the starts ----

    <Fact>
    Public Sub TAVUS_starts_under_its_name_and_keeps_polling_the_browsers()
        Setting("URLBrowsers", "Explorer|Firefox|Chrome")
        ShowWindows("C:\Program Files\Internet Explorer\iexplore.exe|http://ie.example/a", "C:\Program Files\Mozilla Firefox\firefox.exe|http://ff.example/b")
        Using p As Process = StartProgram("TAVUS", "", "TAV_WINDOWS", windows)
            Try
                ' WaitForExit returning False means the process was still running five seconds
                ' after it started.
                Assert.False(p.WaitForExit(5000)) ' past the first polls, behind the licence check
                Assert.Contains(Process.GetProcessesByName("TAVUS"), Function(x) x.Id = p.Id) ' the name ELVILOR stops it by
            Finally
                ' Waiting after Kill lets the process end before Using disposes its handle.
                If Not p.HasExited Then p.Kill() : p.WaitForExit()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TAVRN_starts_under_its_name_and_scans_the_folder_an_Explorer_window_shows()
        Dim shown As String = Folder("open", "tool.exe")
        ShowWindows(Explorer(shown))
        Dim log As String = Path.Combine(App, "Scan.log")
        Using p As Process = StartProgram("TAVRN", "", "TAV_WINDOWS", windows)
            Try
                ' Passes only once Scan.log exists and holds the full path of the file in the
                ' folder the window shows.
                Assert.True(Pump(20000, Function() File.Exists(log) AndAlso File.ReadAllText(log).Contains(Path.Combine(shown, "tool.exe"))))
                Assert.Contains(Process.GetProcessesByName("TAVRN"), Function(x) x.Id = p.Id)
            Finally
                If Not p.HasExited Then p.Kill() : p.WaitForExit()
            End Try
        End Using
    End Sub

    ' ---- TAVUS jobs ----

    <Fact>
    Public Sub TAVUS_checks_the_address_of_each_enabled_browser_every_two_seconds()
        ShowWindows("C:\Program Files\Internet Explorer\iexplore.exe|http://ie.example/a",
                "C:\Program Files\Mozilla Firefox\firefox.exe|http://ff.example/b",
                "C:\Program Files\Google\Chrome\chrome.exe|http://gc.example/c")
        StartUrlGuard("Explorer|Firefox|Chrome", {"ie.example", "Allow", ""}, {"ff.example", "Allow", ""}, {"gc.example", "Allow", ""})
        ' Waits for two Internet Explorer checks, so that at least one interval between them can
        ' be measured.
        Assert.True(Pump(8000, Function() checks.Where(Function(c) c.StartsWith("Internet Explorer|")).Count() >= 2))
        Assert.Contains("Internet Explorer|ie.example", checks)
        Assert.Contains("Mozilla Firefox|ff.example", checks)
        Assert.Contains("Google Chrome|gc.example", checks)
        ' Picks out the times of the Internet Explorer checks by their index in checks. For
        ' example, checks at 0.0 s and 2.0 s give 2000 ms, which is inside the range below.
        Dim ie As List(Of Date) = Enumerable.Range(0, checks.Count).Where(Function(i) checks(i).StartsWith("Internet")).Select(Function(i) checkTimes(i)).ToList()
        Assert.InRange((ie(1) - ie(0)).TotalMilliseconds, 1500, 5000)
        Assert.Empty(Alerts(GetType(TAVUS.frmUrl).Assembly)) ' "Allow" shows nothing
    End Sub

    <Fact>
    Public Sub TAVUS_alerts_a_NotAllow_site_once_and_the_browser_shows_the_error_page()
        ShowWindows("C:\Program Files\Internet Explorer\iexplore.exe|http://bad.example/x")
        StartUrlGuard("Explorer", {"bad.example", "NotAllow", "Phishing"})
        Dim program As Assembly = GetType(TAVUS.frmUrl).Assembly
        Assert.True(Pump(8000, Function() Alerts(program).Count = 1))
        Dim alert As Form = Alerts(program)(0)
        Assert.Equal("bad.example", alert.Controls("lblURL").Text)
        Assert.Equal("Phishing", alert.Controls("lblReson").Text)
        Assert.NotNull(CType(alert.Controls("PictureBox1"), PictureBox).Image)
        ' The windows file was rewritten by the guard, which is how the test sees the browser
        ' moved to the error page.
        Assert.Contains("Help/Error.html", File.ReadAllText(windows))
        Pump(2500)
        Assert.Equal(1, checks.Count) ' the next check reads the error page
    End Sub

    <Fact>
    Public Sub TAVUS_alerts_shown_at_once_take_a_slot_each_and_free_it()
        ShowWindows("C:\Program Files\Internet Explorer\iexplore.exe|http://bad.example/x",
                "C:\Program Files\Mozilla Firefox\firefox.exe|http://worse.example/y")
        StartUrlGuard("Explorer|Firefox", {"bad.example", "NotAllow", "Phishing"}, {"worse.example", "NotAllow", "Malware"})
        Dim program As Assembly = GetType(TAVUS.frmUrl).Assembly
        Assert.True(Pump(8000, Function() Alerts(program).Count >= 2))
        ShowWindows() ' the browsers close
        ' After the browsers close, the test waits until every alert has its own Top. The failure
        ' message gives the first alert's Top.
        Assert.True(Pump(3000, Function() Alerts(program).Select(Function(alert) alert.Top).Distinct().Count() = Alerts(program).Count), "stacked at " & Alerts(program)(0).Top)
        Alerts(program).ForEach(Sub(alert) alert.Close())
        ' Once all alerts are closed, the program's shared count of active alerts has dropped back
        ' to zero.
        Assert.Equal(0, Member(program.GetType("TAVUS.mMain"), "m_iActiveAlertWindows"))
    End Sub

    <Fact>
    Public Sub TAVUS_alert_turns_checking_off_opens_help_and_closes_itself()
        ShowWindows("C:\Program Files\Mozilla Firefox\firefox.exe|http://bad.example/x")
        Dim form As TAVUS.frmUrl = StartUrlGuard("Firefox", {"bad.example", "NotAllow", "Phishing"})
        Dim program As Assembly = GetType(TAVUS.frmUrl).Assembly
        Assert.True(Pump(8000, Function() Alerts(program).Count > 0))
        Dim alert As Form = Alerts(program)(0)

        Dim marker As String = Path.Combine(dir, "help-opened")
        Dim help As String = Path.Combine(dir, "help.sh")
        File.WriteAllText(help, "#!/bin/sh" & vbLf & "touch '" & marker & "'" & vbLf)
        Process.Start("chmod", "+x " & help).WaitForExit()
        Member(alert, "Engine32").HelpFile = help
        Dim more As LinkLabel = alert.Controls("LinkLabel1")
        ' OnLinkClicked is protected, so it is called by reflection with the first link, which
        ' acts as a click on the link.
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(more, {New LinkLabelLinkClickedEventArgs(more.Links(0))})
        Assert.True(Pump(5000, Function() File.Exists(marker)))

        CType(alert.Controls("CheckBox1"), CheckBox).Checked = True
        Assert.Equal("1", Registry.GetValue("HKEY_CURRENT_USER\Software\TAV", "OffURLBrowsers", ""))
        ShowWindows("C:\Program Files\Mozilla Firefox\firefox.exe|http://other.example/y")
        Pump(1500)
        ' The label keeps the earlier address, including its leading quote, because the check no
        ' longer runs after the box is ticked.
        Assert.Equal("""http://bad.example/x", form.Controls("Label2").Text) ' Find no longer runs

        Assert.True(Pump(20000, Function() alert.IsDisposed OrElse Not alert.Visible))
        ' A new frmUrl sets OffURLBrowsers back to "0" when it is shown.
        Using restarted As New TAVUS.frmUrl
            restarted.Show()
            Assert.Equal("0", Registry.GetValue("HKEY_CURRENT_USER\Software\TAV", "OffURLBrowsers", ""))
        End Using
    End Sub

    ' ---- TAVUS rules ----

    <Fact>
    Public Sub TAVUS_checks_no_browser_that_URLBrowsers_leaves_out()
        ShowWindows("C:\Program Files\Internet Explorer\iexplore.exe|http://ie.example/a",
                "C:\Program Files\Mozilla Firefox\firefox.exe|http://ff.example/b",
                "C:\Program Files\Google\Chrome\chrome.exe|http://gc.example/c")
        StartUrlGuard("Explorer", {"ie.example", "Allow", ""}, {"ff.example", "Allow", ""}, {"gc.example", "Allow", ""})
        Assert.True(Pump(6000, Function() checks.Count > 0))
        ' Waits a little longer after the first check, so that a check on another browser would
        ' have had time to show up.
        Pump(700)
        Assert.All(checks, Sub(c) Assert.Equal("Internet Explorer|ie.example", c))
    End Sub

    ' ---- TAVUS: Chrome on its own; a key kept while an earlier one is cleared ----

    <Fact>
    Public Sub TAVUS_checks_Chrome_when_it_is_the_only_browser_enabled()
        ShowWindows("C:\Program Files\Google\Chrome\chrome.exe|http://gc.example/c")
        StartUrlGuard("Chrome", {"gc.example", "Allow", ""})
        Assert.True(Pump(6000, Function() checks.Contains("Google Chrome|gc.example")))
    End Sub

    <Fact>
    Public Sub TAVUS_alerts_an_address_once_after_an_earlier_key_is_cleared()
        ' A copy of sleep named Firefox, kept running for 60 seconds.
        Dim firefox As String = Path.Combine(dir, "Firefox") ' a running process so named keeps Firefox's keys
        File.Copy("/bin/sleep", firefox)
        Using browser As Process = Process.Start(firefox, "60")
            Dim form As TAVUS.frmUrl = StartUrlGuard("Explorer", {"a.example", "NotAllow", "x"}, {"b.example", "NotAllow", "x"}, {"c.example", "NotAllow", "x"})
            Dim engine As cEngine32 = Member(form, "Engine32")
            Pump(1500)
            ' Expected trace: a.example in Internet Explorer gives alert 1 and b.example in
            ' Firefox gives alert 2. Find then clears the Internet Explorer key, c.example gives
            ' alert 3, and b.example again adds nothing, so the total is 3.
            engine.CekOneURL("http://a.example/", "Internet Explorer")
            engine.CekOneURL("http://b.example/", "Mozilla Firefox")
            form.Find() ' clears the Internet Explorer key, in front of Firefox's
            engine.CekOneURL("http://c.example/", "Mozilla Firefox")
            engine.CekOneURL("http://b.example/", "Mozilla Firefox")
            ' The alerts are counted before the browser process is killed.
            Dim shown As Integer = Alerts(GetType(TAVUS.frmUrl).Assembly).Count
            browser.Kill()
            Assert.Equal(3, shown)
        End Using
    End Sub

    <Fact>
    Public Sub TAVUS_reads_an_address_only_from_the_browser_window_itself()
        Dim urls As Type = GetType(TAVUS.frmUrl).Assembly.GetType("TAVUS.CurrentUrl")
        ShowWindows("C:\Windows\explorer.exe|file:///C:/Users")
        For Each getter As String In {"GetIEUrl", "GetFirefoxUrl", "GetChromeUrl"}
            ' An Explorer window is not a browser window, so every getter returns an empty string.
            Assert.Equal("", Member(urls, getter))
        Next
        ShowWindows("C:\Program Files\Google\Chrome\chrome.exe|http://gc.example/c",
                "C:\Program Files\Mozilla Firefox\firefox.exe|http://ff.example/b")
        Assert.Equal("", Member(urls, "GetIEUrl"))
        ' The address comes back with a double quote in front of it.
        Assert.Equal("""http://ff.example/b", Member(urls, "GetFirefoxUrl"))
        Assert.Equal("""http://gc.example/c", Member(urls, "GetChromeUrl"))
    End Sub

    ' ---- TAVRN jobs ----

    <Fact>
    Public Sub TAVRN_scans_the_top_level_of_each_open_folder_and_shows_the_count()
        Dim links As String = Folder("links")
        Dim shortcut As String = Path.Combine(links, "run.lnk")
        ' A 76-byte header with only two bytes set. Each string after it is written as a 16-bit
        ' character count followed by its UTF-16 bytes.
        Dim header(75) As Byte
        header(0) = &H4C : header(20) = &HA8 ' relative path, arguments, Unicode
        Using w As New BinaryWriter(File.Create(shortcut))
            w.Write(header)
            For Each s As String In {"C:\Windows\System32\cmd.exe", "/c del *.*"}
                w.Write(CUShort(s.Length)) : w.Write(Text.Encoding.Unicode.GetBytes(s))
            Next
        End Using
        Dim files As String = Folder("files", "tool.exe", "readme.txt")
        Folder(Path.Combine("files", "deeper"), "inner.exe")
        ShowWindows(Explorer(links), Explorer(files))
        Dim form As TAVRN.frmRNT = StartRealTimeGuard()
        Assert.True(Pump(8000, Shows("Scan", Path.Combine(files, "tool.exe"))))
        ' After one more second the count still shows tool.exe, so no later file was scanned.
        Pump(1000)
        Assert.True(Shows("Scan", Path.Combine(files, "tool.exe"))()) ' neither readme.txt nor deeper\inner.exe
        Dim history As DataRowCollection = Rows(Member(form, "Engine32").CuConn, "SELECT Filename FROM tblHistory")
        ' Here the first history row holds the shortcut's full path.
        Assert.Equal(shortcut, history(0)("Filename")) ' the shortcut went to CekOneLNK
    End Sub

    <Fact>
    Public Sub TAVRN_scans_again_when_another_folder_opens_and_hides_the_count_when_none_is_left()
        Dim first As String = Folder("first", "one.exe")
        ShowWindows(Explorer(first))
        StartRealTimeGuard()
        Assert.True(Pump(8000, Shows("Scan", Path.Combine(first, "one.exe"))))
        Dim second As String = Folder("second", "two.com")
        ShowWindows(Explorer(first), Explorer(second))
        Assert.True(Pump(5000, Shows("Scan", Path.Combine(second, "two.com"))))
        ShowWindows()
        ' Counter is expected to still exist, only hidden, once the windows file lists no windows.
        Assert.True(Pump(3000, Function() Not Counter().Visible))
    End Sub

    ' ---- TAVRN: a browser window listed after the Explorer ones ----

    <Fact>
    Public Sub TAVRN_scans_the_open_folders_when_a_browser_window_is_listed_last()
        Dim shown As String = Folder("before-browser", "tool.exe")
        ShowWindows(Explorer(shown), "C:\Program Files\Internet Explorer\iexplore.exe|http://ie.example/a")
        StartRealTimeGuard()
        Assert.True(Pump(8000, Shows("Scan", Path.Combine(shown, "tool.exe"))))
    End Sub

    <Fact>
    Public Sub TAVRN_scans_the_folder_of_a_file_created_under_the_watched_path()
        Setting("SBehvoerOK", "True")
        Setting("SBehCreate", "True")
        ShowWindows(Explorer(Folder("empty")))
        Dim form As TAVRN.frmRNT = StartRealTimeGuard()
        ' The watcher object must exist before StartWatch can be pointed at a temp folder.
        Assert.NotNull(form.TWatchClass) ' "C:\" itself cannot be watched here
        Dim watched As String = Folder("watched")
        form.TWatchClass.StartWatch(form, watched)
        Dim sub1 As String = Folder(Path.Combine("watched", "sub"))
        Pump(300)
        File.WriteAllText(Path.Combine(sub1, "new.msi"), "a file that appears")
        ' The count shows the new file's full path inside the sub-folder.
        Assert.True(Pump(8000, Shows("Scan", Path.Combine(sub1, "new.msi"))))
    End Sub

    <Fact>
    Public Sub TAVRN_records_a_detection_and_shows_the_found_count()
        Dim infected As String = Folder("infected", "virus.exe")
        ' The uppercase hex MD5 of the file's bytes, 32 characters, stored as the detail row's
        ' virus_crc_check so that the scan can match this file.
        Dim md5 As String = String.Concat(Security.Cryptography.MD5.Create().ComputeHash(File.ReadAllBytes(Path.Combine(infected, "virus.exe"))).Select(Function(b) b.ToString("X2")))
        ShowWindows(Explorer(infected))
        Dim form As TAVRN.frmRNT = StartRealTimeGuard()
        Dim engine As cEngine32 = Member(form, "Engine32")
        ' The quarantine folder, as QuarantineShow makes it behind the licence check.
        Directory.CreateDirectory(engine.SystemQuarantine)
        Exec(engine.dbConn, "INSERT INTO vdb_virus_collection_head (id, virus_name) VALUES (1, 'Test.Virus')")
        Exec(engine.dbConn, "INSERT INTO vdb_virus_collection_detail (id, id_virus, virus_alias, virus_type, virus_crc_check, default_action) VALUES (1, 7, 'TV', 'Trojan', ?, 'QUARANTINE')", md5)
        Assert.True(Pump(8000, Shows("Found", Path.Combine(infected, "virus.exe"))))
        ' In this row Filename is only the file name, unlike the full path written for the
        ' shortcut. The file has been moved out of its folder, and VirusPakin, the path it went
        ' to, is deleted afterwards.
        Dim row As DataRow = Rows(engine.CuConn, "SELECT * FROM tblHistory")(0)
        Assert.Equal("virus.exe", row("Filename"))
        Assert.Equal("TV", row("VirusAlias"))
        Assert.Equal("QUARANTINE", row("VirusAction"))
        Assert.False(File.Exists(Path.Combine(infected, "virus.exe")))
        File.Delete(row("VirusPakin").ToString())
    End Sub

    ' ---- TAVRN rules ----

    <Fact>
    Public Sub TAVRN_reads_the_folder_from_the_Explorer_address()
        Using form As New TAVRN.frmRNT
            Assert.Equal("\tmp\a b\c#", form.ValidatePath("file:////tmp/a%20b/c%23"))
        End Using
    End Sub

End Class
