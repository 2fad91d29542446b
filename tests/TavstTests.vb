Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' TAVST, the scan window. Each scan is started as run.sh starts it, as a separate process (a scan ends
''' with End), and read through what it leaves: the engine's scan log and the names of its windows,
''' which Mono's X11 driver gives the forms, labels and buttons (their Text). Clicks are sent to those
''' windows. The history, the saved folders and detection are behind the licence check: those tests
''' drive the program's own forms in-process with the engine's connections opened behind it.
''' </summary>
Public Class TavstTests
    Implements IDisposable

    ''' <summary>
    ''' The main window's title; Has and Click look for it as a top-level window's name.
    ''' </summary>
    Private Const Title As String = "T-Antivirus Security 2014"
    ''' <summary>
    ''' The engine's scan log beside the programs. The constructor and Dispose delete it, so Scanned
    ''' sees only the lines from this test's runs.
    ''' </summary>
    Private ReadOnly Log As String = Path.Combine(App, "Scan.log")
    ''' <summary>
    ''' A fresh folder per test, holding the files to scan and any HOME or registry folders handed
    ''' to the program.
    ''' </summary>
    Private ReadOnly Temp As String = Path.Combine(Path.GetTempPath(), "tavst-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Every process Start launches, so Dispose can end those a test leaves running.
    ''' </summary>
    Private ReadOnly Started As New List(Of Process)

    Public Sub New()
        Directory.CreateDirectory(Temp)
        File.Delete(Log)
    End Sub

    ''' <summary>
    ''' A process still running is killed and waited for before the log and folder are deleted, so
    ''' it no longer writes to them.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In Started
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
            p.Dispose()
        Next
        File.Delete(Log)
        Directory.Delete(Temp, True)
    End Sub

#Region "Jobs started from the program's start"

    ''' <summary>
    ''' The paths after /cussc are pipe-separated, and the trailing empty one opens the folder
    ''' picker. With HOME pointed at h.txt's folder, the picker's first row is that folder. The log
    ''' then lists the given folder's files (its own before its subfolder's), then the single file,
    ''' then the home folder's file.
    ''' </summary>
    <Fact> Public Sub CustomScan_ScansEachPathGiven_AndThePickersCheckedRow()
        Dim home As String = Make("home/h.txt"), dir As String = Path.GetDirectoryName(Make("dir/a.txt"))
        Make("dir/sub/b.txt")
        Dim one As String = Make("c.dat")
        Dim p As Process = Start("/cussc|" & dir & "|" & one & "|", "HOME", Path.GetDirectoryName(home))
        ' The picker's first row is My Documents, the home folder: check it and press OK.
        Assert.True(WaitFor(Function() Has("Custom scan", "OK")))
        Click(20, 61, "Custom scan")
        Click(5, 5, "Custom scan", "OK")
        Assert.True(p.WaitForExit(30000))
        ' Mono's own files under the home folder come after the folder's files.
        Assert.Equal({dir & "/a.txt", dir & "/sub/b.txt", one, home}, Scanned().Take(4))
    End Sub

    ''' <summary>
    ''' Only the first logged file is checked, against the drive roots the runtime itself reports,
    ''' so the check does not depend on which mounts the machine has.
    ''' </summary>
    <Fact> Public Sub FullScan_WalksTheDriveRoots()
        ' The walk begins with the files at a root, or in a folder directly under it when it holds none.
        Start("/fulsc")
        Assert.True(WaitFor(Function() Scanned().Length > 0))
        Dim folder As String = Path.GetDirectoryName(Scanned()(0))
        Assert.Contains(IO.Directory.GetLogicalDrives(), Function(root) folder = root OrElse Path.GetDirectoryName(folder) = root)
    End Sub

    ''' <summary>
    ''' On Mono the application-data folder follows XDG_CONFIG_HOME, so pointing it at config/ puts
    ''' q.txt among the quick scan's folders.
    ''' </summary>
    <Fact> Public Sub QuickScan_WalksTheSpecialFolders()
        Dim appData As String = Make("config/q.txt")
        Start("/quksc", "XDG_CONFIG_HOME", Path.GetDirectoryName(appData))
        Assert.True(WaitFor(Function() Scanned().Contains(appData)))
    End Sub

    ''' <summary>
    ''' The empty path after the given one opens the USB picker. Cancelling it ends the program, and
    ''' only u.txt has been scanned.
    ''' </summary>
    <Fact> Public Sub UsbScan_ScansThePathsGiven_AndAnEmptyOneOpensTheUsbPicker()
        Dim usb As String = Make("usb/u.txt")
        ' A home with no settings yet: AutoExplore is off.
        Dim p As Process = Start("/usbsc|" & Path.GetDirectoryName(usb) & "|", "HOME", Temp)
        Assert.True(WaitFor(Function() Has("USB scan", "Cancel")))
        Click(5, 5, "USB scan", "Cancel")
        Assert.True(p.WaitForExit(30000))
        Assert.Equal({usb}, Scanned())
    End Sub

    ''' <summary>
    ''' Without a trailing empty path no picker opens. After the scan, the window with the "Explore
    ''' Disk" link stays open, which the two seconds without an exit show; Dispose then kills the
    ''' process.
    ''' </summary>
    <Fact> Public Sub UsbScan_WithAutoExploreAndNothingFound_StaysOpenWithTheExploreLink()
        Dim usb As String = Make("usb/u.txt")
        ' The settings as the first start saves them (Mono's registry files under the home), AutoExplore on.
        Make("home/.mono/registry/CurrentUser/software/tav/values.xml",
             "<values><value name=""TAV"" type=""string"">OK</value><value name=""AutoExplore"" type=""string"">True</value></values>")
        Dim p As Process = Start("/usbsc|" & Path.GetDirectoryName(usb), "HOME", Path.Combine(Temp, "home"))
        Assert.True(WaitFor(Function() Has(Title, "Explore Disk")))
        Assert.Equal({usb}, Scanned())
        Assert.False(p.WaitForExit(2000))
    End Sub

    ''' <summary>
    ''' Reading the module of a process that has exited or cannot be opened throws and is skipped;
    ''' the first scanned path need only belong to one of the others.
    ''' </summary>
    <Fact> Public Sub ProcessScan_ScansTheFilesOfRunningProcesses()
        Start("/prosc")
        Assert.True(WaitFor(Function() Scanned().Length > 0, 60000))
        Dim programs As New List(Of String)
        For Each running As Process In Process.GetProcesses()
            Try
                programs.Add(running.MainModule.FileName)
            Catch ex As Exception
            End Try
        Next
        Assert.Contains(Scanned()(0), programs)
    End Sub

    <Fact> Public Sub RootkitScan_SearchesForHiddenProcesses_AndEnds()
        ' No process hides from the process list here, so the search ends with nothing to scan.
        Dim p As Process = Start("/rkit")
        ' The program must end by itself within two minutes, with exit code 0 and an empty scan
        ' log.
        Assert.True(p.WaitForExit(120000))
        Assert.Equal(0, p.ExitCode)
        Assert.Empty(Scanned())
    End Sub

    <Fact> Public Sub RegistryScan_ResetsThePolicyValues_AndTheWindowStaysOpen()
        ' The registry is a new, empty store of its own under the test's folder: the start adds the options
        ' key that Windows always has.
        Dim machine As String = Path.Combine(Temp, "machine")
        ' MONO_REGISTRY_PATH moves Mono's machine-wide registry into machine/, so the scan starts
        ' from an empty store and its writes stay in this test's folder.
        Dim p As Process = Start("/regsc", "HOME", Temp, "MONO_REGISTRY_PATH", machine)
        ' The label's text, leading spaces included, must match a window name exactly.
        Assert.True(WaitFor(Function() Has(Title, "    Scanning finished")))
        Assert.True(Has(Title, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\SystemRestore"))
        ' The missing Winlogon shell is written back (Mono saves the key soon after).
        Assert.True(WaitFor(Function() Directory.GetFiles(machine, "values.xml", SearchOption.AllDirectories).Any(Function(f) File.ReadAllText(f).Contains("Explorer.exe"))))
        Assert.False(p.HasExited)
    End Sub

    ''' <summary>
    ''' Two thousand files keep the scan running past its first second, so the elapsed-time label
    ''' can be seen counting and Cancel can stop the scan before the end. The labels then show a
    ''' file name and a positive count, and fewer than all 2000 files reach the log.
    ''' </summary>
    <Fact> Public Sub ScanWindow_ShowsProgress_OpensTheHistory_AndCancelStopsTheScan()
        For i As Integer = 1 To 2000
            Make("many/f" & i & ".txt")
        Next
        Dim p As Process = Start("/cussc|" & Path.Combine(Temp, "many"))
        ' Like matches the label from "00:00:01" up to "00:00:09".
        Assert.True(WaitFor(Function() Windows().Any(Function(w) w Like "00:00:0[1-9]")))
        Dim shown As List(Of String) = Windows()
        Assert.Contains(shown, Function(w) w Like "f*.txt")
        Assert.Contains(shown, Function(w) IsNumeric(w) AndAlso CInt(w) > 0)
        ' The Infection button (the second title-bar icon) opens the history window beside it.
        Click(452, 12, Title)
        Assert.True(WaitFor(Function() Has(Title, "Restore")))
        Click(5, 5, Title, "Cancel Scan")
        Assert.True(p.WaitForExit(30000))
        Assert.InRange(Scanned().Length, 1, 1999)
    End Sub

#End Region

#Region "Jobs behind the licence check, through the program's forms"

    ''' <summary>
    ''' The form's engine is connected to the databases behind the licence check. Each of two files
    ''' is quarantined and a history row written for it: restore.exe keeps its own path as backup,
    ''' while delete.exe names delete.bak.
    ''' </summary>
    <Fact> Public Sub History_ListsThreats_RestoreAndDeleteEmptyIt()
        Dim form As New TAVST.frmDetails
        Dim quarantine As String = Path.Combine(App, "Quarantine")
        Dim madeQuarantine As Boolean = Not Directory.Exists(quarantine)
        Try
            form.Show()
            Dim engine As TEngine.cEngine32 = Member(form, "Engine32")
            OpenBehindCheck(engine)
            Directory.CreateDirectory(quarantine)
            Dim restored As String = Make("restore.exe", "the restored file's bytes")
            Dim deleted As String = Make("delete.exe", "the deleted file's bytes")
            Dim backup As String = Make("delete.bak")
            Dim quarantined As New List(Of String)
            For Each f As String In {restored, deleted}
                ' The quarantine copy is found as the one file new in the folder since the call,
                ' so QuarantineFile must add exactly one.
                Dim before As String() = Directory.GetFiles(quarantine)
                Assert.True(engine.QuarantineFile("Test.A", f))
                quarantined.Add(Directory.GetFiles(quarantine).Except(before).Single())
                Exec(engine.CuConn, "INSERT INTO tblHistory (Filename, FilePath, VirusID, VirusAlias, VirusType, VirusAction, VirusClean, tDate, tTime, VirusPakin, FileBackup, isZipFile) VALUES (?,?,?,?,?,?,?,?,?,?,?,?)",
                     Path.GetFileName(f), f, "1", "Test.A", "Trojan", "QUARANTINE", "True", Date.Now.ToShortDateString, Date.Now.ToLongTimeString,
                     quarantined.Last(), If(f = deleted, backup, f), False)
            Next
            form.loadlist()
            Dim tree As TreeView = form.Controls("TreeView1")
            Assert.Equal({"Test.A", "Test.A"}, tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            ' The first entry's children are the type, the action, the file name, the path, the
            ' date as a DateTime string, and the backup path (here the file itself).
            Assert.Equal({"Trojan", "Action: QUARANTINE", "restore.exe", restored, CDate(Date.Now.ToShortDateString).ToString, restored}, tree.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))

            ' Restore writes the quarantined bytes back to restore.exe. Selecting the first node
            ' again then reaches the remaining entry for Delete, which removes both quarantine
            ' copies and delete.bak, leaving the table and the tree empty.
            tree.SelectedNode = tree.Nodes(0)
            Press(form, "Restore")
            Assert.Equal("the restored file's bytes", File.ReadAllText(restored))
            tree.SelectedNode = tree.Nodes(0)
            Press(form, "Delete")
            Assert.False(quarantined.Any(Function(f) File.Exists(f)) OrElse File.Exists(backup))
            Assert.Empty(Rows(engine.CuConn, "SELECT * FROM tblHistory"))
            Assert.Equal(0, tree.Nodes.Count)
            engine.CuConn.Close()
        Finally
            form.Dispose()
            If madeQuarantine AndAlso Directory.Exists(quarantine) Then Directory.Delete(quarantine, True)
        End Try
    End Sub

    ''' <summary>
    ''' The picker's first three rows are My Documents, the desktop and Program Files. Checking the
    ''' first drive and pressing OK hands it back in nNewSelectDisk and hides the form. A second
    ''' picker closed with Cancel hides too and leaves nNewSelectDisk empty.
    ''' </summary>
    <Fact> Public Sub Picker_ListsFoldersAndDrives_OkHandsBackTheCheckedOne_CancelCloses()
        Dim picked As New TAVST.frmLocate, cancelled As New TAVST.frmLocate
        Dim drive As String = IO.Directory.GetLogicalDrives()(0)
        Try
            picked.LoadLocate()
            picked.Show()
            Dim list As ListView = picked.Controls("ListView1")
            Dim rows As List(Of String) = list.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToList()
            Assert.Equal({Environment.SpecialFolder.Personal, Environment.SpecialFolder.Desktop, Environment.SpecialFolder.ProgramFiles}.Select(Function(f) Environment.GetFolderPath(f)), rows.Take(3))
            list.Items(rows.IndexOf(drive)).Checked = True
            Press(picked, "OK")
            Assert.Equal(drive, TAVST.mMain.nNewSelectDisk)
            Assert.False(picked.Visible)

            cancelled.LoadLocate()
            cancelled.Show()
            Press(cancelled, "Cancel")
            Assert.False(cancelled.Visible)
            Assert.Equal("", TAVST.mMain.nNewSelectDisk)
        Finally
            picked.Dispose()
            cancelled.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The definitions name the file by its MD5 hash, with default action QUARANTINE. Scanning it
    ''' therefore writes one history row, raises the infection count to 1 and removes the file.
    ''' </summary>
    <Fact> Public Sub FileTheDatabaseNames_IsWrittenToTheHistory_AndCounted()
        Dim form As New TAVST.frmAmain
        Dim quarantine As String = Path.Combine(App, "Quarantine")
        Dim madeQuarantine As Boolean = Not Directory.Exists(quarantine)
        Try
            ' Shown in-process, the window reads the test runner's command line: no scan starts.
            form.Show()
            Dim engine As TEngine.cEngine32 = Member(form, "Engine32")
            OpenBehindCheck(engine)
            Directory.CreateDirectory(quarantine)
            Dim infected As String = Make("infected.exe", "bytes the definitions name")
            Exec(engine.dbConn, "INSERT INTO vdb_virus_collection_head (id, virus_name) VALUES (?,?)", 1, "Test")
            ' virus_crc_check holds the engine's own MD5 of the file, so the detail row matches
            ' the file's contents.
            Exec(engine.dbConn, "INSERT INTO vdb_virus_collection_detail (id, id_virus, virus_alias, virus_type, virus_crc_check, default_action) VALUES (?,?,?,?,?,?)",
                 1, 7, "Test.A", "Trojan", engine.MD5_Hash(infected), "QUARANTINE")
            ' The shared stop flag may have been left set elsewhere; if it were, the scan would
            ' end at once.
            TScanner.mMain.stop_Scan = False
            CType(Member(form, "SearchFile"), TScanner.cFileSearch).DoCmdSearchOneFile(infected)

            Dim row As DataRow = Rows(engine.CuConn, "SELECT * FROM tblHistory").Cast(Of DataRow).Single()
            Assert.Equal({"infected.exe", infected, "Test.A", "Trojan", "QUARANTINE", Date.Now.ToShortDateString},
                         {row("Filename"), row("FilePath"), row("VirusAlias"), row("VirusType"), row("VirusAction"), row("tDate")})
            Assert.Equal("1", form.Controls("lblInfeCount").Text)
            Assert.False(File.Exists(infected))
            ' The quarantine copy named in the row is removed here; the folder itself goes in
            ' Finally, and only when this test made it.
            File.Delete(row("VirusPakin"))
            engine.CuConn.Close()
        Finally
            form.Dispose()
            If madeQuarantine AndAlso Directory.Exists(quarantine) Then Directory.Delete(quarantine, True)
        End Try
    End Sub

#End Region

#Region "Rules the jobs rest on"

    ''' <summary>
    ''' With no arguments, a message box titled TAVST appears, and pressing OK ends the program with
    ''' code 0 before any scan log is written.
    ''' </summary>
    <Fact> Public Sub WithoutArguments_TheProgramSaysSoAndEnds()
        Dim p As Process = Start("")
        Assert.True(WaitFor(Function() Has("TAVST", "OK")))
        Click(5, 5, "TAVST", "OK")
        Assert.True(p.WaitForExit(10000))
        Assert.Equal(0, p.ExitCode)
        Assert.False(File.Exists(Log))
    End Sub

    ''' <summary>
    ''' "/cussc||" gives two empty paths, each opening the picker. The first time, home is checked
    ''' and confirmed; the second time, Cancel closes it. The home file must be scanned once only,
    ''' which shows the cancelled picker did not hand back the first pick.
    ''' </summary>
    <Fact> Public Sub PickerClosedWithoutOk_DoesNotHandBackTheEarlierPick()
        Dim home As String = Make("home/h.txt")
        Dim p As Process = Start("/cussc||", "HOME", Path.GetDirectoryName(home))
        Assert.True(WaitFor(Function() Has("Custom scan", "OK")))
        Click(20, 61, "Custom scan")
        Click(5, 5, "Custom scan", "OK")
        ' Once the pick is scanned, the second empty path opens the picker again.
        Assert.True(WaitFor(Function() Scanned().Contains(home) AndAlso Has("Custom scan", "Cancel")))
        Click(5, 5, "Custom scan", "Cancel")
        Assert.True(p.WaitForExit(30000))
        Assert.Equal(1, Scanned().Count(Function(f) f = home))
    End Sub

    <Fact> Public Sub ElapsedTime_CountsOnlyWholeHours()
        Dim form As New TAVST.frmAmain
        Try
            form.Show()
            ' A scan that began 31 minutes ago, its timer running.
            GetType(TAVST.frmAmain).GetField("elasped", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, Environment.TickCount - 31 * 60000)
            CType(Member(form, "tmrScan"), Timer).Enabled = True
            Dim shown As Control = form.Controls("lblEtime")
            ' Pumps the form's messages so the timer fires, until the label leaves 00:00:00 or ten
            ' seconds pass.
            Pump(10000, Function() shown.Text <> "00:00:00")
            Assert.StartsWith("00:31:", shown.Text)
        Finally
            form.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' With windir pointed at the test folder, kernel32.dll under its SYSTEM32, given in Windows
    ''' form, is counted as passed over (mintlbluncheck 1) and is not scanned. libother.so is
    ''' counted in inCounter and logged.
    ''' </summary>
    <Fact> Public Sub ProcessScan_PassesOverTheListedSystemDlls_AndScansOtherModules()
        Dim form As New TAVST.frmAmain
        Dim windir As String = Environment.GetEnvironmentVariable("windir")
        Try
            form.Show()
            Environment.SetEnvironmentVariable("windir", Temp)
            TScanner.mMain.stop_Scan = False
            TAVST.mMain.mintlbluncheck = 0
            TAVST.mMain.inCounter = 0
            form.chk_dllNow(Make("system32/kernel32.dll").Replace("/system32/", "\SYSTEM32\"))
            Assert.Equal(1, TAVST.mMain.mintlbluncheck)
            Assert.Equal(0, TAVST.mMain.inCounter)
            form.chk_dllNow(Make("lib/libother.so"))
            Assert.Equal(1, TAVST.mMain.inCounter)
            Assert.Equal({Path.Combine(Temp, "lib/libother.so")}, Scanned())
        Finally
            ' windir is restored because the environment belongs to the whole test process.
            Environment.SetEnvironmentVariable("windir", windir)
            form.Dispose()
        End Try
    End Sub

#End Region

#Region "Helpers"

    ''' <summary>Starts TAVST as run.sh does; Dispose ends it if it still runs.</summary>
    Private Function Start(ByVal arguments As String, ByVal ParamArray env() As String) As Process
        Dim p As Process = StartProgram("TAVST", arguments, env)
        Started.Add(p)
        Return p
    End Function

    ''' <summary>Writes a file under the test's folder and gives its path.</summary>
    Private Function Make(ByVal name As String, Optional ByVal text As String = "x") As String
        Dim file As String = Path.Combine(Temp, name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    ''' <summary>The paths in the scan log, in order (it is read while the program may write it).</summary>
    Private Function Scanned() As String()
        ' An absent log means nothing has been scanned yet.
        If Not File.Exists(Log) Then Return {}
        ' FileShare.ReadWrite lets the file open while the program still holds it open for
        ' writing.
        Using reader As New StreamReader(New FileStream(Log, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            ' Each line's path is the text after its last " | ", with a trailing carriage return
            ' cut: "a | b | /tmp/x.txt" plus CR gives "/tmp/x.txt". Empty lines are dropped.
            Return reader.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Substring(l.LastIndexOf(" | ") + 3).TrimEnd(vbCr)).ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Polls every 200 ms, trying the condition before the first sleep. False means the timeout
    ''' passed without the condition holding.
    ''' </summary>
    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal timeoutMs As Integer = 30000) As Boolean
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do Until condition()
            If watch.ElapsedMilliseconds > timeoutMs Then Return False
            Threading.Thread.Sleep(200)
        Loop
        Return True
    End Function

    ''' <summary>A Friend member of a form (the engine and scanner it holds).</summary>
    Private Shared Function Member(ByVal form As Object, ByVal name As String) As Object
        ' Reads the member as a non-public instance property; a name with no such property makes
        ' GetProperty return Nothing, so the call throws.
        Return form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    ''' <summary>Clicks the form's skinned button that carries this text.</summary>
    Private Shared Sub Press(ByVal form As Form, ByVal text As String)
        ' Single throws unless exactly one button carries the text.
        form.Controls.OfType(Of Button)().Single(Function(b) b.Text = text).PerformClick()
    End Sub

    ''' <summary>
    ''' The offsets are those of Xlib's XButtonEvent on 64-bit. Serial, root, subwindow, time,
    ''' x_root, y_root and state are left zero. The size is that of the whole XEvent union, which
    ''' XSendEvent reads.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit, Size:=192)> Private Structure XButtonEvent
        <FieldOffset(0)> Public type As Integer
        <FieldOffset(16)> Public sendEvent As Integer
        <FieldOffset(24)> Public display As IntPtr
        <FieldOffset(32)> Public window As IntPtr
        <FieldOffset(64)> Public x As Integer
        <FieldOffset(68)> Public y As Integer
        <FieldOffset(84)> Public button As Integer
        <FieldOffset(88)> Public sameScreen As Integer
    End Structure
    ''' <summary>
    ''' A null name opens the display named by the DISPLAY environment variable.
    ''' </summary>
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal display As IntPtr) As Integer
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (ByVal display As IntPtr) As IntPtr
    Private Declare Function XQueryTree Lib "libX11.so.6" (ByVal display As IntPtr, ByVal w As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As Integer) As Integer
    Private Declare Function XFetchName Lib "libX11.so.6" (ByVal display As IntPtr, ByVal w As IntPtr, ByRef name As IntPtr) As Integer
    Private Declare Function XTranslateCoordinates Lib "libX11.so.6" (ByVal display As IntPtr, ByVal source As IntPtr, ByVal target As IntPtr, ByVal x As Integer, ByVal y As Integer, ByRef tx As Integer, ByRef ty As Integer, ByRef child As IntPtr) As Integer
    Private Declare Function XSendEvent Lib "libX11.so.6" (ByVal display As IntPtr, ByVal w As IntPtr, ByVal propagate As Integer, ByVal mask As IntPtr, ByRef e As XButtonEvent) As Integer
    Private Declare Function XFlush Lib "libX11.so.6" (ByVal display As IntPtr) As Integer

    ''' <summary>Walks the X windows under w depth first, giving each with its name, while visit answers True.</summary>
    Private Shared Sub Walk(ByVal display As IntPtr, ByVal w As IntPtr, ByVal visit As Func(Of IntPtr, String, Boolean))
        ' XQueryTree lists children from the bottom of the stacking order to the top, so later
        ' visits are higher windows; a window without a name gives "".
        Dim name, root, parent, children As IntPtr, count As Integer
        XFetchName(display, w, name)
        ' A False from visit, or a failed query, stops the descent below this window but not the
        ' walk of its siblings.
        If Not visit(w, If(name = IntPtr.Zero, "", Marshal.PtrToStringAnsi(name))) OrElse XQueryTree(display, w, root, parent, children, count) = 0 Then Return
        For i As Integer = 0 To count - 1
            Walk(display, Marshal.ReadIntPtr(children, i * IntPtr.Size), visit)
        Next
    End Sub

    ''' <summary>The names of the windows on the screen: window titles and the texts of controls.</summary>
    Private Shared Function Windows() As List(Of String)
        Dim names As New List(Of String)
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        ' Every window's name is kept, empty ones included; callers test for a name with Any or
        ' Like.
        Walk(display, XDefaultRootWindow(display), Function(w, name)
                                                      names.Add(name)
                                                      Return True
                                                  End Function)
        XCloseDisplay(display)
        Return names
    End Function

    ''' <summary>
    ''' The window with the last name that lies inside windows with the names before it, the first a
    ''' top-level window (not a label of another program's window that shows the same text); of several,
    ''' the last (the topmost).
    ''' </summary>
    Private Shared Function Find(ByVal display As IntPtr, ByVal names() As String) As IntPtr
        ' matched holds, for each visited window, how many of the names its ancestors have
        ' matched; since a parent is visited before its children, each window reads its parent's
        ' count. For {"Custom scan", "OK"}, a top-level "Custom scan" stores 1, unnamed windows
        ' below pass the 1 on, and a button named "OK" reaches 2, the full length.
        Dim found As IntPtr, matched As New Dictionary(Of IntPtr, Integer)
        Walk(display, XDefaultRootWindow(display),
             Function(w, name)
                 Dim depth As Integer, root, parent, children As IntPtr, count As Integer
                 XQueryTree(display, w, root, parent, children, count)
                 ' A parent not seen in the walk, such as the root, gives 0.
                 matched.TryGetValue(parent, depth)
                 ' The first name counts only on a child of the root, so another program's label
                 ' with the same text does not start a match.
                 If name = names(depth) AndAlso (depth > 0 OrElse parent = root) Then depth += 1
                 ' On a full match the window is kept and its depth lowered again. Later matches
                 ' are still found, and the last one visited, the topmost, wins.
                 If depth = names.Length Then found = w : depth -= 1
                 matched(w) = depth
                 Return True
             End Function)
        Return found
    End Function

    Private Shared Function Has(ByVal ParamArray names() As String) As Boolean
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        Try
            Return Find(display, names) <> IntPtr.Zero
        Finally
            XCloseDisplay(display)
        End Try
    End Function

    ''' <summary>A left click at (x, y) in the window Find gives, handed to the control there.</summary>
    Private Shared Sub Click(ByVal x As Integer, ByVal y As Integer, ByVal ParamArray names() As String)
        ' Each call opens and closes its own display connection.
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        Try
            Dim w As IntPtr = Find(display, names), child As IntPtr, tx, ty As Integer
            Assert.NotEqual(IntPtr.Zero, w)
            ' Translating from w to itself reports the child under (x, y). The point is moved into
            ' that child's coordinates and the loop descends until no child lies there, so the
            ' event goes to the innermost window.
            Do While XTranslateCoordinates(display, w, w, x, y, tx, ty, child) <> 0 AndAlso child <> IntPtr.Zero
                XTranslateCoordinates(display, w, child, x, y, x, y, IntPtr.Zero)
                w = child
            Loop
            ' Types 4 and 5 are Xlib's ButtonPress and ButtonRelease, each sent with its event
            ' mask (4 and 8) and button 1, the left one. The pause lets the program handle each
            ' event before the next.
            For Each type As Integer In {4, 5}
                Dim e As New XButtonEvent With {.type = type, .sendEvent = 1, .display = display, .window = w, .x = x, .y = y, .button = 1, .sameScreen = 1}
                XSendEvent(display, w, 1, New IntPtr(If(type = 4, 4, 8)), e)
                XFlush(display)
                Threading.Thread.Sleep(200)
            Next
        Finally
            XCloseDisplay(display)
        End Try
    End Sub

#End Region

End Class
