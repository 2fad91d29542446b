Imports System.Reflection
Imports Microsoft.Win32
Imports ELVILOR

''' <summary>
''' The console (ELVILOR): its start and each job of its pages and forms, through their own handlers,
''' with the guards and the scanner it starts as the programs they are; then the rules the jobs rest on.
''' Each test begins as the console's start does, and the settings under HKEY_CURRENT_USER\Software\TAV
''' and the processor name the start puts in the registry are put back after it.
''' </summary>
Public Class ElvilorTests
    Implements IDisposable

    Private Const ProcessorKey As String = "HKEY_LOCAL_MACHINE\HARDWARE\DESCRIPTION\SYSTEM\CentralProcessor\0"
    ''' <summary>
    ''' CreateSubKey opens the key, or makes it if it is absent, so the constructor can read and
    ''' write it on a fresh registry; each test and Dispose share this one handle.
    ''' </summary>
    Private ReadOnly Settings As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\TAV")
    ''' <summary>The processor name as the test found it (Nothing: absent).</summary>
    Private ReadOnly ProcessorName As Object = Registry.GetValue(ProcessorKey, "ProcessorNameString", Nothing)
    ''' <summary>
    ''' Each value name under Settings, with its value as found before the constructor changed
    ''' anything; Dispose deletes every name not in here and writes these back.
    ''' </summary>
    Private ReadOnly Saved As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Forms a test makes; Dispose disposes each, so a test that shows a form must add it here.
    ''' </summary>
    Private ReadOnly Windows As New List(Of Form)
    ''' <summary>
    ''' A forms timer ticks on the UI thread, and a modal box runs its own message loop, so
    ''' Answerer_Tick still fires while a handler waits on a box and can close it.
    ''' </summary>
    Private WithEvents Answerer As New Timer With {.Interval = 100, .Enabled = True}
    ''' <summary>The button every message box is answered with, and the titles of the boxes asked.</summary>
    Private Answer As DialogResult = DialogResult.OK
    ''' <summary>
    ''' Titles in the order Answerer_Tick met them; tests clear it before the step they check and
    ''' then compare the count or the titles.
    ''' </summary>
    Private ReadOnly Asked As New List(Of String)
    ''' <summary>The file or folder a file or folder dialog is answered with.</summary>
    Private Chosen As String

    Public Sub New()
        ' The settings are saved before any is changed; otherwise Dispose would write back the
        ' test's own values.
        For Each name As String In Settings.GetValueNames()
            Saved(name) = Settings.GetValue(name)
        Next
        Settings.SetValue("TAV", "OK")
        ' All three guard switches start off, so the start launches no guard; a test that wants
        ' one switches it on itself.
        For Each name As String In {"EnableRNTScan", "EnableUSBScan", "EnableURLScan"}
            Settings.SetValue(name, False)
        Next
        ' Flush writes the values out before RunStartup reads them.
        Settings.Flush()
        RunStartup()
        mTAV.DBLOAD()
    End Sub

    ''' <summary>
    ''' The timer stops first, so no box is answered while the windows are torn down.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Answerer.Dispose()
        For Each window As Form In Windows
            window.Dispose()
        Next
        ' Only guard and scanner processes from this suite's folder are killed, so the next test
        ' starts with none running and another copy's processes are left alone.
        For Each name As String In {"TAVRN", "TAVUT", "TAVUS", "TAVST"}
            For Each p As Process In Mine(name)
                p.Kill()
            Next
        Next
        ' Names a test added are deleted, then every saved value is written back.
        For Each name As String In Settings.GetValueNames()
            If Not Saved.ContainsKey(name) Then Settings.DeleteValue(name)
        Next
        For Each pair In Saved
            Settings.SetValue(pair.Key, pair.Value)
        Next
        ' With no value found at the start, the one the start wrote is deleted; False lets
        ' DeleteValue pass when it is already gone.
        If ProcessorName Is Nothing Then
            Registry.LocalMachine.CreateSubKey("HARDWARE\DESCRIPTION\SYSTEM\CentralProcessor\0").DeleteValue("ProcessorNameString", False)
        Else
            Registry.SetValue(ProcessorKey, "ProcessorNameString", ProcessorName)
        End If
    End Sub

    ''' <summary>The console's start step (My.Application's Startup), which runs before its main window.</summary>
    Private Shared Sub RunStartup()
        ' The private handler is invoked by reflection on a new MyApplication with no sender and
        ' no event data; only its body runs, so no splash or main window appears.
        GetType(Global.ELVILOR.My.MyApplication).GetMethod("MyApplication_Startup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New Global.ELVILOR.My.MyApplication, {Nothing, Nothing})
    End Sub

    ''' <summary>Answers the modal boxes and dialogs as the user would.</summary>
    Private Sub Answerer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Answerer.Tick
        ' ToList takes a copy, because closing a box changes OpenForms while it is being walked;
        ' the forms are matched by type name, as those classes are internal to the forms library.
        For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList()
            If box.GetType().Name = "MessageBoxForm" Then
                Asked.Add(box.Text)
                ' Giving a modal form a DialogResult ends its ShowDialog with that button.
                box.DialogResult = Answer
            ElseIf box.GetType().Name = "DialogForm" Then
                ' The form's private owner field holds the file or folder dialog it shows.
                Dim dialog As Object = Field(Of Object)(box, "owner")
                If TypeOf dialog Is FileDialog Then
                    ' The path is typed into the name box and Open or Save is clicked, as a user
                    ' would.
                    Field(Of ComboBox)(dialog, "fileNameComboBox").Text = Chosen
                    Field(Of Button)(dialog, "openSaveButton").PerformClick()
                Else
                    ' Any owner that is not a FileDialog is taken to be a folder dialog; another
                    ' kind would make CType throw.
                    CType(dialog, FolderBrowserDialog).SelectedPath = Chosen
                    Field(Of Button)(dialog, "okButton").PerformClick()
                End If
            End If
        Next
    End Sub

    ''' <summary>Shows a page in a window of its own, as the main window holds it.</summary>
    Private Function Host(Of T As Control)(ByVal page As T) As T
        ' ClientSize matches the page, so the page fills the window at its designed size.
        Dim window As New Form With {.ClientSize = page.Size}
        Windows.Add(window)
        ' The window is shown first and the page added after, so the page is created into a
        ' visible window.
        window.Show()
        window.Controls.Add(page)
        ' A condition that never holds makes WaitFor a plain 300 ms wait in which the windows keep
        ' working.
        WaitFor(Function() False, 300)
        Return page
    End Function

    ''' <summary>Lets the windows work until the condition holds or the time is up.</summary>
    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal ms As Integer = 20000) As Boolean
        Return Pump(ms, condition)
    End Function

    ''' <summary>The processes of that name started from this suite's folder (not another copy's).</summary>
    Private Shared Function Mine(ByVal name As String) As Process()
        ' A process counts only when its command line contains App, the suite's folder.
        Return Process.GetProcessesByName(name).Where(Function(p) CommandLine(p).Contains(App)).ToArray()
    End Function

    Private Shared Function CommandLine(ByVal p As Process) As String
        Try
            ' /proc/<id>/cmdline separates arguments with NUL bytes; replacing them gives one
            ' line, so "TAVST.exe", NUL, "/fulsc" reads "TAVST.exe /fulsc", which tests match with
            ' EndsWith.
            Return IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Replace(ChrW(0), " ").Trim()
        Catch
            ' A process that ended between listing and reading gives "", so Mine drops it.
            Return ""
        End Try
    End Function

    Private Shared Function Field(Of T)(ByVal owner As Object, ByVal name As String) As T
        Dim type As Type = owner.GetType()
        ' GetField does not return a base class's private fields, so the walk climbs base types
        ' until one declares the name; the field must exist somewhere up the chain.
        Do Until type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance) IsNot Nothing
            type = type.BaseType
        Loop
        Return CType(type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner), T)
    End Function

    Private Shared Function Item(ByVal list As ListView, ByVal path As String) As ListViewItem
        ' Single demands exactly one item whose second column is the path; none or several fails
        ' the test.
        Return list.Items.Cast(Of ListViewItem).Single(Function(i) i.SubItems(1).Text = path)
    End Function

    ' ---- the start ----

    <Fact>
    Public Sub Start_OpensTheConsoleAndKeepsItOpen()
        Using console As Process = StartProgram("ELVILOR", "")
            ' WaitForExit returning False means the console still runs after 10 s; it is then
            ' killed so it does not outlive the test.
            Assert.False(console.WaitForExit(10000), "the console ended at its start")
            console.Kill()
        End Using
    End Sub

    <Fact>
    Public Sub MainWindow_MakesEachPageOnceAndShowsItByItsButton()
        Dim main As New frmMain
        Windows.Add(main)
        main.Show()
        WaitFor(Function() False, 1000)
        ' The pages are the children of the window's single panel, in their order.
        Dim pages As Control() = main.Controls.OfType(Of Panel)().Single().Controls.Cast(Of Control)().ToArray()
        Assert.Equal({GetType(Page01), GetType(Page02), GetType(Page03), GetType(Page04), GetType(Page06)}, pages.Select(Function(p) p.GetType()))
        Assert.Equal({True, False, False, False, False}, pages.Select(Function(p) p.Visible))
        Dim buttons As Button() = main.Controls.OfType(Of Button)().ToArray()
        Assert.Equal({"Security Status", "System Scan", "Threat Box", "Settings", "Updates"}, buttons.Select(Function(b) b.Text))
        ' Buttons are clicked from last to first, and after each click only the matching page is
        ' visible: with i = 2 the expected sequence is False, False, True, False, False.
        For i As Integer = 4 To 0 Step -1
            buttons(i).PerformClick()
            Assert.Equal(Enumerable.Range(0, 5).Select(Function(j) j = i), pages.Select(Function(p) p.Visible))
        Next
        ' The same page objects remain after every click, so a button shows a page made once
        ' rather than a new one.
        Assert.Equal(pages, main.Controls.OfType(Of Panel)().Single().Controls.Cast(Of Control)())
    End Sub

    <Fact>
    Public Sub Splash_ShowsTitleVersionAndCopyright()
        Dim splash As New SplashScreen1
        Windows.Add(splash)
        splash.Show()
        Assert.Equal("TAV Security", splash.ApplicationTitle.Text)
        Assert.Equal("Version 1.0.0.0", splash.Version.Text)
        Assert.Equal("Copyright © 2014", splash.Copyright.Text)
    End Sub

    <Fact>
    Public Sub Start_StartsEachGuardItsSettingEnablesThatIsNotRunning()
        ' RNT and URL are on and USB stays off; TAVUS runs before the console starts, so the start
        ' must not launch a second.
        Settings.SetValue("EnableRNTScan", True)
        Settings.SetValue("EnableURLScan", True)
        Settings.Flush()
        ' Dispose frees only the Process handle; the program keeps running.
        StartProgram("TAVUS", "").Dispose()
        Assert.True(WaitFor(Function() Mine("TAVUS").Any()))
        Using console As Process = StartProgram("ELVILOR", "")
            Try
                Assert.True(WaitFor(Function() Mine("TAVRN").Any()), "the enabled guard did not start")
                ' An extra two seconds lets a late second start show up before the counts are
                ' checked.
                WaitFor(Function() False, 2000)
                Assert.Single(Mine("TAVUS"))
                Assert.Empty(Mine("TAVUT"))
            Finally
                ' The guards it started are its children: stopped, and reaped by it, before it ends (an
                ' orphan that nothing reaps stays in the process list under its name).
                For Each guard As Process In Mine("TAVRN").Concat(Mine("TAVUT"))
                    guard.Kill()
                Next
                ' The console is killed only after its guards are gone.
                WaitFor(Function() Not Mine("TAVRN").Concat(Mine("TAVUT")).Any())
                console.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Start_PutsTheProcessorNameFromTheMachineWhereWindowsKeepsIt()
        ' With the value deleted, the start must write the name it finds on the machine.
        Registry.LocalMachine.CreateSubKey("HARDWARE\DESCRIPTION\SYSTEM\CentralProcessor\0").DeleteValue("ProcessorNameString", False)
        RunStartup()
        ' The first "model name" line of /proc/cpuinfo, taken after its colon and trimmed: "model
        ' name : X" gives "X".
        Dim model As String = IO.File.ReadAllLines("/proc/cpuinfo").First(Function(l) l.StartsWith("model name")).Split(":"c)(1).Trim()
        Assert.Equal(model, Registry.GetValue(ProcessorKey, "ProcessorNameString", Nothing))
        ' A value already there stays: a second start leaves "Kept" alone.
        Registry.SetValue(ProcessorKey, "ProcessorNameString", "Kept")
        RunStartup()
        Assert.Equal("Kept", Registry.GetValue(ProcessorKey, "ProcessorNameString", Nothing))
    End Sub

    ' ---- the pages' jobs ----

    <Fact>
    Public Sub Page01_ShowsTheMachineAndStartsAndStopsEachGuardFromItsTile()
        Dim page As Page01 = Host(New Page01)
        Assert.Equal("CPU: " & Registry.GetValue(ProcessorKey, "ProcessorNameString", ""), page.lblCPU.Text)
        Assert.Equal("Machine: " & Environment.MachineName, page.lblPC.Text)
        Assert.Equal("User Name: " & Environment.UserName, page.lblUser.Text)
        ' The pattern wants a digit, anything, then "%", as in "Memory Usage: 42%".
        Assert.True(WaitFor(Function() page.lblMemoryUsage.Text Like "Memory Usage: #*%"), page.lblMemoryUsage.Text)
        ' Yes answers any box a tile click asks.
        Answer = DialogResult.Yes
        ' Each tuple is the tile, the guard's process name and its setting; the first click starts
        ' the guard and the second stops it and writes "False".
        For Each guard In {(page.dbut1, "TAVRN", "EnableRNTScan"), (page.dbut2, "TAVUT", "EnableUSBScan"), (page.dbut3, "TAVUS", "EnableURLScan")}
            guard.Item1.PerformClick()
            Assert.True(WaitFor(Function() Mine(guard.Item2).Any()), guard.Item2 & " did not start")
            Assert.True(WaitFor(Function() guard.Item1.StatusTextColor = Color.Black), guard.Item2 & " not shown active")
            guard.Item1.PerformClick()
            Assert.True(WaitFor(Function() Not Mine(guard.Item2).Any()), guard.Item2 & " did not stop")
            Assert.Equal("False", Settings.GetValue(guard.Item3))
            Assert.True(WaitFor(Function() guard.Item1.StatusTextColor = Color.Red), guard.Item2 & " not shown off")
        Next
    End Sub

    <Fact>
    Public Sub Page01_ShowsTheDefinitionsBehindTheLicenceCheck()
        OpenBehindCheck(mTAV.Engine32)
        ' A definitions date and three collection rows, so the page's count should read 3.
        Exec(mTAV.Engine32.dbConn, "INSERT INTO virus_definitions_date (vdf_date) VALUES (?)", "2014-05-01")
        For id As Integer = 1 To 3
            Exec(mTAV.Engine32.dbConn, "INSERT INTO vdb_virus_collection_detail (id_virus) VALUES (?)", id)
        Next
        mTAV.SystemDetails()
        Dim page As Page01 = Host(New Page01)
        ' Hiding and showing the page makes it read its figures again.
        page.Visible = False
        page.Visible = True
        Assert.Equal(New Date(2014, 5, 1).ToShortDateString(), page.lbld1.Text)
        Assert.Equal("3", page.lbld2.Text)
        Assert.Equal(mTAV.Engine32.SystemVersion, page.lbld3.Text)
    End Sub

    <Fact>
    Public Sub Page01_TheCpuMeterKeepsItsPressWhenTheMouseMovesOverIt()
        Dim page As Page01 = Host(New Page01)
        ' A move with no button held must not leave the meter pressed.
        Raise(page.CPUPanel1, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 20, 20, 0))
        Assert.False(CBool(page.CPUPanel1.Press))
    End Sub

    <Fact>
    Public Sub Page02_EachTileStartsTheScannerWithItsSwitch()
        Dim page As Page02 = Host(New Page02)
        ' Two temporary files, dropped on the sixth tile after the loop.
        Dim file1 As String = IO.Path.GetTempFileName(), file2 As String = IO.Path.GetTempFileName()
        Try
            ' Switches that end in "|" are followed by paths; the others end the command line.
            For Each tile In {(page.dbut1, "/fulsc"), (page.dbut2, "/usbsc|"), (page.dbut3, "/cussc|"), (page.dbut4, "/prosc"), (page.dbut5, "/rkit"), (page.dbut7, "/regsc"), (page.dbut8, "/quksc")}
                tile.Item1.PerformClick()
                Assert.True(WaitFor(Function() Mine("TAVST").Any(Function(p) CommandLine(p).EndsWith("TAVST.exe " & tile.Item2))), tile.Item2)
                ' Each scanner is killed and waited for, so the next tile's check sees only its
                ' own.
                For Each p As Process In Mine("TAVST")
                    p.Kill()
                    p.WaitForExit()
                Next
            Next
            ' Dropping two files must start a custom scan for each, ending with "/cussc|" and that
            ' file's path.
            Raise(page.dbut6, "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, {file1, file2}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
            For Each dropped As String In {file1, file2}
                Assert.True(WaitFor(Function() Mine("TAVST").Any(Function(p) CommandLine(p).EndsWith("/cussc|" & dropped))), dropped)
            Next
        Finally
            IO.File.Delete(file1)
            IO.File.Delete(file2)
        End Try
    End Sub

    <Fact>
    Public Sub Page03_ListsRestoresAndDeletesThreatsBehindTheLicenceCheck()
        Dim page As Page03 = Host(New Page03)
        OpenBehindCheck(page.Engine32)
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "threats")).FullName
        Dim files As String() = {IO.Path.Combine(folder, "a.exe"), IO.Path.Combine(folder, "b.exe")}, backup As String = IO.Path.Combine(folder, "b.bak")
        ' The quarantine folder is deleted at the end only if this test made it.
        Dim quarantine As String = App & "/Quarantine", made As Boolean = Not IO.Directory.Exists(quarantine)
        Try
            IO.File.WriteAllText(backup, "backup")
            For Each file As String In files
                IO.File.WriteAllText(file, "infected content of " & file)
                ' Listing the folder first makes the file QuarantineFile adds the single
                ' difference found just after.
                Dim before As String() = IO.Directory.GetFiles(IO.Directory.CreateDirectory(quarantine).FullName)
                Assert.True(page.Engine32.QuarantineFile("Test.Virus", file))
                Dim packed As String = IO.Directory.GetFiles(quarantine).Except(before).Single()
                ' Only the second threat has a backup file, so deleting it must remove the backup
                ' too.
                Exec(page.Engine32.CuConn, "INSERT INTO tblHistory (Filename, FilePath, VirusAlias, VirusType, VirusAction, tDate, VirusPakin, FileBackup, isZipFile) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)",
                     IO.Path.GetFileName(file), file, "Test.Virus", "Trojan", "QUARANTINE", "10:00:00", packed, If(file = files(1), backup, ""), False)
            Next
            Exec(page.Engine32.CuConn, "INSERT INTO tblUrlHistory (Url_String, Url_Access, Url_Error, Borwser, tDate) VALUES (?, ?, ?, ?, ?)", "bad.example", "Block", "Phishing", "Mozilla Firefox", "10:00:00")
            ' Hiding and showing the page reloads both lists from the tables.
            page.Visible = False
            page.Visible = True
            Assert.Equal(2, page.ListView1.Items.Count)
            Assert.Equal("Block", page.ListView2.Items.Cast(Of ListViewItem).Single().SubItems(2).Text)

            page.ListView1.Items(0).Selected = True
            ' The click lets the page take the selected item before Restore acts on it.
            Raise(page.ListView1, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
            page.cmdRestore.PerformClick()
            ' Restoring the first threat brings its original content back and leaves one row.
            Assert.Equal("infected content of " & files(0), IO.File.ReadAllText(files(0)))
            Dim second As String = Rows(page.Engine32.CuConn, "SELECT VirusPakin FROM tblHistory").Cast(Of DataRow).Single()(0)

            page.ListView1.Items.Cast(Of ListViewItem).Single().Selected = True
            ' Delete removes the remaining quarantined file, its backup and its row.
            page.cmdDelete.PerformClick()
            Assert.False(IO.File.Exists(second))
            Assert.False(IO.File.Exists(backup))
            Assert.Equal(0, page.ListView1.Items.Count)

            ' The second tab holds the web history; Delete there empties tblUrlHistory and its
            ' list.
            page.TabControl1.SelectedIndex = 1
            Raise(page.TabControl1, "OnClick", EventArgs.Empty)
            page.Visible = False
            page.Visible = True
            page.cmdDelete2.PerformClick()
            Assert.Equal(0, Rows(page.Engine32.CuConn, "SELECT * FROM tblUrlHistory").Count)
            Assert.Equal(0, page.ListView2.Items.Count)
        Finally
            IO.Directory.Delete(folder, True)
            If made Then IO.Directory.Delete(quarantine, True)
        End Try
    End Sub

    <Fact>
    Public Sub Page03_RestoringAnArchiveEntryPutsItsBackupBackAndDropsTheBackup()
        Dim page As Page03 = Host(New Page03)
        OpenBehindCheck(page.Engine32)
        Dim backup As String = IO.Path.GetTempFileName(), restored As String = backup & ".zip"
        Try
            IO.File.WriteAllText(backup, "archive")
            ' An archive row: isZipFile True, with its backup file and its target path.
            Exec(page.Engine32.CuConn, "INSERT INTO tblHistory (Filename, FilePath, VirusAlias, VirusType, VirusAction, tDate, VirusPakin, FileBackup, isZipFile) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)",
                 "x.zip", restored, "Test.Virus", "Trojan", "QUARANTINE", "10:00:00", restored, backup, True)
            page.Visible = False
            page.Visible = True
            page.ListView1.Items(0).Selected = True
            Raise(page.ListView1, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
            page.cmdRestore.PerformClick()
            ' Restore copies the backup to the archive's path, then deletes the backup and the
            ' row.
            Assert.Equal("archive", IO.File.ReadAllText(restored))
            Assert.False(IO.File.Exists(backup))
            Assert.Equal(0, Rows(page.Engine32.CuConn, "SELECT * FROM tblHistory").Count)
        Finally
            IO.File.Delete(backup)
            IO.File.Delete(restored)
        End Try
    End Sub

    <Fact>
    Public Sub Page03_ARestoreThatFailsKeepsTheThreatAndSaysWhy()
        Dim page As Page03 = Host(New Page03)
        OpenBehindCheck(page.Engine32)
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "gone")).FullName
        Dim file As String = IO.Path.Combine(folder, "a.exe"), backup As String = IO.Path.GetTempFileName()
        Dim quarantine As String = App & "/Quarantine", made As Boolean = Not IO.Directory.Exists(quarantine)
        Try
            IO.File.WriteAllText(file, "infected content")
            Dim before As String() = IO.Directory.GetFiles(IO.Directory.CreateDirectory(quarantine).FullName)
            Assert.True(page.Engine32.QuarantineFile("Test.Virus", file))
            Dim packed As String = IO.Directory.GetFiles(quarantine).Except(before).Single()
            ' A quarantined file and an archive's backup, both to go back to a folder that is gone.
            For Each row In {(file, packed, "", False), (folder & "/x.zip", folder & "/x.zip", backup, True)}
                Exec(page.Engine32.CuConn, "INSERT INTO tblHistory (Filename, FilePath, VirusAlias, VirusType, VirusAction, tDate, VirusPakin, FileBackup, isZipFile) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)",
                     IO.Path.GetFileName(row.Item1), row.Item1, "Test.Virus", "Trojan", "QUARANTINE", "10:00:00", row.Item2, row.Item3, row.Item4)
            Next
            ' Deleting the folder leaves no place to restore to.
            IO.Directory.Delete(folder, True)
            page.Visible = False
            page.Visible = True
            Asked.Clear()
            For i As Integer = 0 To 1
                ' Clearing the selection first leaves only item i selected.
                page.ListView1.SelectedItems.Clear()
                page.ListView1.Items(i).Selected = True
                Raise(page.ListView1, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
                page.cmdRestore.PerformClick()
                Assert.Equal(2, Rows(page.Engine32.CuConn, "SELECT * FROM tblHistory").Count)
                ' Each failed restore keeps both rows and asks exactly one box.
                Assert.Equal(i + 1, Asked.Count)
            Next
            Assert.True(IO.File.Exists(packed))
            Assert.True(IO.File.Exists(backup))
        Finally
            IO.File.Delete(backup)
            If made Then IO.Directory.Delete(quarantine, True)
        End Try
    End Sub

    <Fact>
    Public Sub Page04_WritesEachSettingAndReadsItBackAndStartsTheGuardOfItsBox()
        Dim page As Page04 = Host(New Page04)
        ' Toggling the box writes the setting at once, as "True" or "False".
        page.ch2.Checked = Not page.ch2.Checked
        Dim sound As Boolean = page.ch2.Checked
        Assert.Equal(sound.ToString(), Settings.GetValue("EnableSound"))
        Raise(page.ListView2, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        Item(page.ListView2, ".7z").Checked = True
        Assert.Contains(".7z", Settings.GetValue("UnpackFormats").ToString().Split("|"c))
        ' Values changed behind the page must show once it is hidden and shown.
        Settings.SetValue("EnableSound", (Not sound).ToString())
        Settings.SetValue("UnpackFormats", ".cab")
        page.Visible = False
        page.Visible = True
        Assert.Equal(Not sound, page.ch2.Checked)
        ' Only .cab is checked, so the earlier .7z check was not kept in the page.
        Assert.Equal({".cab"}, page.ListView2.CheckedItems.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))
        ' Checking the box starts TAVRN and writes "True".
        page.ch4.Checked = True
        Assert.True(WaitFor(Function() Mine("TAVRN").Any()), "TAVRN did not start")
        Assert.Equal("True", Settings.GetValue("EnableRNTScan"))
    End Sub

    <Fact>
    Public Sub Page06_ManualUpdateReplacesTheDefinitionsAndRestartsTheGuards()
        Dim definitions As String = App & "/TAVM.tsf", original As Byte() = IO.File.ReadAllBytes(definitions)
        Dim package As String = IO.Path.Combine(IO.Path.GetTempPath(), "definitions.tup")
        Dim updated As Byte() = CType(original.Clone(), Byte())
        ' One changed byte lets the installed file be told apart from the original.
        updated(63) = 7
        Try
            ' The package is a zip holding a single TAVM.tsf entry.
            Using zip As New IO.Compression.ZipArchive(IO.File.Create(package), IO.Compression.ZipArchiveMode.Create)
                Using entry As IO.Stream = zip.CreateEntry("TAVM.tsf").Open()
                    entry.Write(updated, 0, updated.Length)
                End Using
            End Using
            Settings.SetValue("EnableRNTScan", True)
            ' Shell starts the guard program that mytRNT names.
            Shell(mTAV.Engine32.mytRNT)
            Assert.True(WaitFor(Function() Mine("TAVRN").Any()), "TAVRN did not start")
            Dim guard As Process = Mine("TAVRN").Single()
            mTAV.Engine32.GETRNTService()
            Dim page As Page06 = Host(New Page06)
            Assert.Equal("TAV Security", page.lblOs.Text)
            Assert.Equal("Version 1.00.0.0", page.lblVer.Text)
            Chosen = package
            ' The file dialog is answered with the package through Chosen.
            Raise(page.Update2, "OnClick", EventArgs.Empty)
            Assert.Equal(updated, IO.File.ReadAllBytes(definitions))
            ' The replaced file is kept under Update as OldFile.tmp.
            Assert.Equal(original, IO.File.ReadAllBytes(App & "/Update/OldFile.tmp"))
            Assert.True(guard.HasExited, "TAVRN was not stopped")
            Assert.True(WaitFor(Function() Mine("TAVRN").Any()), "TAVRN was not started again")
            ' The only boxes allowed are those asking to end the guard.
            Assert.All(Asked, Sub(title) Assert.Equal("Terminate?", title))
        Finally
            ' The original definitions are written back whatever the outcome.
            IO.File.WriteAllBytes(definitions, original)
            IO.File.Delete(package)
            If IO.Directory.Exists(App & "/Update") Then IO.Directory.Delete(App & "/Update", True)
        End Try
    End Sub

    ' ---- the Aqua Button of the console's forms (frmLocate's OK and Cancel) ----

    <Fact>
    Public Sub Button_SizedToItsLabelFollowsItsCaption()
        Dim button As New JalbeRel.Aqua.Controls.Button With {.SizeToLabel = True, .Text = "OK"} ' as designer code sets it
        Host(button)
        ' The width with the short caption; a longer caption must widen the button.
        Dim width As Integer = button.Width
        button.Text = "Scan the checked folders"
        Assert.True(button.Width > width, width & " then " & button.Width)
    End Sub

    <Fact>
    Public Sub Button_PulsesOnWhileTheMouseMovesOverItAndStaysPressedWhileHeldDown()
        Dim button As JalbeRel.Aqua.Controls.Button = Host(New JalbeRel.Aqua.Controls.Button With {.Text = "OK", .Pulse = True})
        button.FindForm().AcceptButton = button ' the default button is drawn with the pulse
        button.Focus()
        Dim looks As New HashSet(Of String)
        ' Alternating x between 10 and 11 makes each event a real move.
        For i As Integer = 1 To 20
            Raise(button, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 10 + i Mod 2, 10, 0))
            WaitFor(Function() False, 30)
            looks.Add(Look(button))
        Next
        ' More than one look over twenty moves shows the pulse is moving.
        Assert.True(looks.Count > 1, "the pulse stood still")
        Raise(button, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
        Dim pressed As String = Look(button)
        ' A move while the button is held must keep its pressed look.
        Raise(button, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 12, 10, 0))
        Assert.Equal(pressed, Look(button))
    End Sub

    <Fact>
    Public Sub ManualUpdate_APackageWithoutDefinitionsKeepsThemSaysWhyAndRestartsTheGuards()
        ' A package with no TAVM.tsf entry: the definitions must stay as they are.
        Dim definitions As String = App & "/TAVM.tsf", original As Byte() = IO.File.ReadAllBytes(definitions)
        Dim package As String = IO.Path.Combine(IO.Path.GetTempPath(), "other.tup")
        Try
            Using zip As New IO.Compression.ZipArchive(IO.File.Create(package), IO.Compression.ZipArchiveMode.Create)
                zip.CreateEntry("readme.txt")
            End Using
            Chosen = package
            ' Both pages' Update buttons are checked the same way in turn.
            Dim updates As Control() = {Host(New Page04).Update2, Host(New Page06).Update2}
            Settings.SetValue("EnableRNTScan", True)
            Shell(mTAV.Engine32.mytRNT)
            For Each update As Control In updates
                Assert.True(WaitFor(Function() Mine("TAVRN").Any()), "TAVRN is not running")
                Dim guard As Process = Mine("TAVRN").Single()
                mTAV.Engine32.GETRNTService()
                Asked.Clear()
                Raise(update, "OnClick", EventArgs.Empty)
                Assert.Equal(original, IO.File.ReadAllBytes(definitions))
                ' Exactly one box, whose title starts with two spaces.
                Assert.Equal({"  Update Error"}, Asked)
                Assert.True(guard.HasExited, "TAVRN was not stopped")
                Assert.True(WaitFor(Function() Mine("TAVRN").Any()), "TAVRN was not started again")
            Next
        Finally
            IO.File.WriteAllBytes(definitions, original)
            IO.File.Delete(package)
            If IO.Directory.Exists(App & "/Update") Then IO.Directory.Delete(App & "/Update", True)
        End Try
    End Sub

    <Fact>
    Public Sub Locate_ListsFoldersAndDrivesScansTheCheckedOnesAndKeepsSavedFoldersBehindTheLicenceCheck()
        Dim locate As New frmLocate
        Windows.Add(locate)
        locate.LoadLocate()
        ' Known folders are listed with a leading space in their text.
        Assert.Contains(" Desktop", locate.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        OpenBehindCheck(mTAV.Engine32)
        Dim engine As TEngine.cEngine32 = mTAV.Engine32, saved As String = IO.Path.Combine(IO.Path.GetTempPath(), "saved")
        Exec(engine.CuConn, "INSERT INTO tblLocate (Path) VALUES (?)", saved)
        locate.ReadUserList()
        Item(locate.ListView1, saved).Checked = True
        ' Add2 removes the checked saved folder from tblLocate.
        Raise(locate.Add2, "OnClick", EventArgs.Empty)
        Assert.Equal(0, Rows(engine.CuConn, "SELECT * FROM tblLocate").Count)
        ' The next handler then runs on the same engine, and so the same CuConn, that the test
        ' reads back.
        mTAV.Engine32 = engine
        Chosen = saved
        ' Add1 asks for a folder, answered with Chosen, and stores it as one row.
        Raise(locate.Add1, "OnClick", EventArgs.Empty)
        Assert.Equal(saved, Rows(engine.CuConn, "SELECT Path FROM tblLocate").Cast(Of DataRow).Single()(0))
        mTAV.Engine32 = engine
        locate.ReadUserList()
        Item(locate.ListView1, "/").Checked = True
        Item(locate.ListView1, saved).Checked = True
        ' OK starts one custom scan with the checked items joined by "|": "/" and then the saved
        ' folder.
        locate.cmdOK.PerformClick()
        Assert.True(WaitFor(Function() Mine("TAVST").Any(Function(p) CommandLine(p).EndsWith("/cussc|/|" & saved))))
    End Sub
End Class
