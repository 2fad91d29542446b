' Runs a system-status page that shows live CPU and memory load, machine and OS details, and three
' buttons that start or stop scanner processes. Two BackgroundWorkers sample the system in loops:
' bgUsage times CPU activity with GetSystemTimes and feeds the CPU panel and graph on a 0–150
' scale, while bgMemory reports a memory percentage. Both loops end once stopGlobal, their own
' stop flag or a pending cancellation is seen, and Disposed sets these. The tStates timer polls
' Engine32 for each scanner's state, kills scanner processes whose Enable flag is off, and mirrors
' the result into the buttons and the registry. Button clicks toggle one scanner each.
Imports ELVILOR.Dorrator.Windows.CPUPanel
Imports ELVILOR.JalbeRel.Aqua.Controls
Imports mTAV.Engine32

Public Class Page01
    ''' <summary>
    ''' Last CPU load from getCPUUsage, on a 0–150 scale rather than 0–100, matching the CPU panel
    ''' and graph.
    ''' </summary>
    Private usage As Double
    ''' <summary>
    ''' Share of physical memory that is available, rescaled to 0–150; 4 GB free of 16 GB gives 25,
    ''' then 37.5.
    ''' </summary>
    Private used As Double
    Private available As ULong
    Private total As ULong
    Private stopGlobal As Boolean = False
    Private stopUsage As Boolean = False
    Private stopMemory As Boolean = False
    Private stopSpeedPercent As Boolean = False
    ''' <summary>
    ''' Milliseconds between the two GetSystemTimes samples; a shorter wait gives smaller deltas and
    ''' a noisier reading.
    ''' </summary>
    Private usageUpdateSpeed As Integer = 100
    ''' <summary>
    ''' Milliseconds each memory loop sleeps after reporting.
    ''' </summary>
    Private memoryUpdateSpeed As Integer = 100
    Private cpuPercentUpdateSpeed As Integer = 100
    Private MemTotal As Double = My.Computer.Info.TotalPhysicalMemory
    ''' <summary>
    ''' Integer, so the memory percentage assigned to it is rounded to a whole number.
    ''' </summary>
    Private MemNow As Integer

    ''' <summary>
    ''' Each argument receives a cumulative 100-nanosecond count summed over all processors, so only
    ''' the difference between two calls means anything.
    ''' </summary>
    Public Declare Auto Function GetSystemTimes Lib "kernel32.dll" (ByRef idleTime As Long, ByRef kernelTime As Long, ByRef userTime As Long) As Boolean
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Page01_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Cancelling and setting stopGlobal lets both sampling loops leave at their next Loop
        ' Until check; the workers are then disposed whether or not they are still busy.
        bgUsage.CancelAsync()
        bgMemory.CancelAsync()
        stopGlobal = True
        If bgUsage.IsBusy = False And bgMemory.IsBusy = False Then
            bgUsage.Dispose()
            bgMemory.Dispose()
        End If
        If bgMemory.IsBusy = True OrElse bgUsage.IsBusy = True Then
            bgMemory.CancelAsync()
            bgUsage.CancelAsync()
            bgMemory.Dispose()
            bgUsage.Dispose()
        End If
    End Sub

    Private Sub Page01_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Ccpu As String
        ' The CPU panel and graph are built here at runtime and placed inside OSPanel rather than
        ' on the page itself.
        CPUPanel1 = New Dorrator.Windows.CPUPanel.CPU
        OSPanel.Controls.Add(CPUPanel1)
        CPUPanel1.Location = New Point(10, 30)
        CPUPanel1.Name = "CPUPanel2"
        CPUPanel1.Size = New System.Drawing.Size(170, 160)
        CPUPanel1.TabIndex = 7
        CPUPanel1.BarColor = Color.Green
        CPUPanel1.BarThikness = 8
        CPUPanelGraph1 = New CPUGraph
        OSPanel.Controls.Add(CPUPanelGraph1)
        CPUPanelGraph1.Location = New Point(200, 35)
        CPUPanelGraph1.Name = "CPUPanelGraph1"
        CPUPanelGraph1.DetailsText = "CPUPanelGraph1"
        CPUPanelGraph1.Size = New System.Drawing.Size(320, 152)
        CPUPanelGraph1.TabIndex = 7
        CPUPanelGraph1.Cursor = Cursors.Hand
        CPUPanelGraph1.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/cpu.png")

        ' A worker is started only when idle, because RunWorkerAsync on a busy worker throws.
        If bgUsage.IsBusy = False Then bgUsage.RunWorkerAsync() Else MessageBox.Show("The application is already monitoring your computers total processor usage...", " CPU Usage is Running", MessageBoxButtons.OK, MessageBoxIcon.Information)
        If bgMemory.IsBusy = False Then bgMemory.RunWorkerAsync() Else MessageBox.Show("The application is already monitoring your computers memory usage...", " Memory Usage is Running", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' Reads the name of processor 0 only.
        Ccpu = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\HARDWARE\DESCRIPTION\SYSTEM\CentralProcessor\0", "ProcessorNameString", Nothing)
        lblCPU.Text = "CPU: " & Ccpu.ToString
        lblPC.Text = "Machine: " & Environment.MachineName
        lblUser.Text = "User Name: " & Environment.UserName
        lblFullName.Text = "OS Name: " & My.Computer.Info.OSFullName
        lblOSPlatform.Text = "OS Platform: " & My.Computer.Info.OSPlatform
        lblOSVersion.Text = "OS Version: " & My.Computer.Info.OSVersion
        lblInstalledUICulture.Text = "UI Culture: " & UCase(My.Computer.Info.InstalledUICulture.ToString)

        ' The three buttons sit in one row, each w wide with a d gap: lefts are 14, 269 and 524.
        Dim butLeft As Integer = 14, butTop As Integer = 290
        Dim w As Integer = 250, h As Integer = 110
        Dim d As Integer = 5

        dbut1 = New DetailsButton
        Me.Controls.Add(dbut1)
        dbut1.BackColor = Color.LightGray
        dbut1.Location = New System.Drawing.Point(butLeft, butTop)
        dbut1.Name = "but1"
        dbut1.Size = New System.Drawing.Size(w, h)
        dbut1.TabIndex = 1
        dbut1.Text = "Runtime Protection"
        dbut1.DetailsText = "This will scan all drives on your computer."
        dbut1.StatusText = "[CLICK ON HERE]"
        dbut1.Press = False
        dbut1.DetailsTextColor = Color.Black
        dbut1.StatusTextColor = Color.Black
        dbut1.Cursor = Cursors.Hand
        dbut1.Font = New Font("Arial", 14)
        dbut1.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/RNTlogo.png")
        dbut1.nImage = New Bitmap(Application.StartupPath & "/Skin/sbut.png")
        dbut1.hImage = New Bitmap(Application.StartupPath & "/Skin/sbut_h.png")
        dbut1.dImage = New Bitmap(Application.StartupPath & "/Skin/sbut_d.png")
        dbut1.AllArrangement = "Top"
        dbut1.Refresh()


        dbut2 = New DetailsButton
        Me.Controls.Add(dbut2)
        dbut2.BackColor = Color.LightGray
        dbut2.Location = New System.Drawing.Point(butLeft + w + d, butTop)
        dbut2.Name = "but2"
        dbut2.Size = New System.Drawing.Size(w, h)
        dbut2.TabIndex = 2
        dbut2.Text = "USB Protection"
        dbut2.DetailsText = "This will scan all drives on your computer."
        dbut2.StatusText = "[CLICK ON HERE]"
        dbut2.Press = False
        dbut2.DetailsTextColor = Color.Black
        dbut2.StatusTextColor = Color.Black
        dbut2.Font = New Font("Arial", 14)
        dbut2.Cursor = Cursors.Hand
        dbut2.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/USBProt.png")
        dbut2.nImage = New Bitmap(Application.StartupPath & "/Skin/sbut.png")
        dbut2.hImage = New Bitmap(Application.StartupPath & "/Skin/sbut_h.png")
        dbut2.dImage = New Bitmap(Application.StartupPath & "/Skin/sbut_d.png")
        dbut2.AllArrangement = "Top"
        dbut2.Refresh()

        dbut3 = New DetailsButton
        Me.Controls.Add(dbut3)
        dbut3.BackColor = Color.LightGray
        dbut3.Location = New System.Drawing.Point(butLeft + (w + d) * 2, butTop)
        dbut3.Name = "dbut3"
        dbut3.Size = New System.Drawing.Size(w, h)
        dbut3.TabIndex = 3
        dbut3.Text = "URL Scan"
        dbut3.DetailsText = "This will scan Exploring Web Sites and Manage access Web. "
        dbut3.StatusText = "[CLICK ON HERE]"
        dbut2.Press = False
        dbut3.DetailsTextColor = Color.Black
        dbut3.StatusTextColor = Color.Black
        dbut3.Font = New Font("Arial", 14)
        dbut3.Cursor = Cursors.Hand
        dbut3.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/Web.png")
        dbut3.nImage = New Bitmap(Application.StartupPath & "/Skin/sbut.png")
        dbut3.hImage = New Bitmap(Application.StartupPath & "/Skin/sbut_h.png")
        dbut3.dImage = New Bitmap(Application.StartupPath & "/Skin/sbut_d.png")
        dbut3.AllArrangement = "Top"
        dbut3.Refresh()
    End Sub

    ''' <summary>
    ''' Runs getCPUUsage on the worker thread until its loop exits.
    ''' </summary>
    Private Sub bgUsage_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgUsage.DoWork
        getCPUUsage()
    End Sub

    ''' <summary>
    ''' Takes two GetSystemTimes samples usageUpdateSpeed apart and turns the differences into a
    ''' load value on 0–150, while also pushing the available-memory share to the graph. Any
    ''' exception inside the loop is caught by the empty Catch, which ends sampling silently until
    ''' the worker is restarted.
    ''' </summary>
    Public Sub getCPUUsage()
        Try
            Dim idleTime As Long
            Dim kernelTime As Long
            Dim userTime As Long

            Dim systemIdleTime As Long
            Dim systemKernelTime As Long
            Dim systemUserTime As Long
            total = My.Computer.Info.TotalPhysicalMemory
            If bgUsage.CancellationPending Then bgUsage.CancelAsync()
            Do
                available = My.Computer.Info.AvailablePhysicalMemory
                ' Floating-point division of the two ULong byte counts, so a small available
                ' amount does not truncate to zero.
                used = (available / total) * 100
                used = used / 100 * 150
                ' Sample before the sleep; the one after it is subtracted from this to get time
                ' spent during the interval.
                GetSystemTimes(systemIdleTime, systemKernelTime, systemUserTime)
                Threading.Thread.Sleep(usageUpdateSpeed)
                GetSystemTimes(idleTime, kernelTime, userTime)
                Dim systemIdleTimeDelta As Long = _
                idleTime - systemIdleTime
                Dim systemKernelTimeDelta As Long = _
                kernelTime - systemKernelTime
                Dim systemUserTimeDelta As Long = _
                userTime - systemUserTime

                ' Kernel time reported by GetSystemTimes already includes idle time, so kernel
                ' plus user is the whole elapsed processor time. CInt throws if the sum exceeds
                ' Integer range.
                Dim systemTotal As Integer = CInt(systemKernelTimeDelta + _
                systemUserTimeDelta)


                ' Busy time over total time, scaled to 150: kernel 600, user 400, idle 700 gives
                ' total 1000, busy 300, result 45. A zero total yields NaN, and the later CInt of
                ' it throws into the Catch.
                Dim dUsage As Double = ((systemTotal - systemIdleTimeDelta) * 150) / systemTotal
                Dim iUsed As Double = CInt(used)
                usage = dUsage
                CPUPanel1.CPUUsage = usage
                ' The graph receives the complement, so 45 becomes 105.
                CPUPanelGraph1.CPUUsage = 150 - CInt(usage)
                CPUPanelGraph1.MemoryUsed = iUsed
                ' The reported value stays on the 0–150 scale; bgUsage_ProgressChanged converts it
                ' back to a percent.
                bgUsage.ReportProgress(CInt(dUsage))
                Application.DoEvents()
            Loop Until stopUsage OrElse bgUsage.CancellationPending OrElse stopGlobal
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reports the share of physical memory in use, once every memoryUpdateSpeed milliseconds,
    ''' until a stop flag or cancellation is seen. Exceptions end the loop through the empty Catch.
    ''' </summary>
    Public Sub drawMemoryPath()
        Try
            total = My.Computer.Info.TotalPhysicalMemory
            Do
                My.Application.DoEvents()
                available = My.Computer.Info.AvailablePhysicalMemory
                ' Assigning the Double to the Integer field rounds it: 4 GB free of 16 GB stores
                ' 25.
                MemNow = (available / total) * 100
                ' Complement taken from 99 rather than 100, so 25 percent free is reported as 74.
                MemNow = 99 - (MemNow)
                bgMemory.ReportProgress(MemNow)
                Threading.Thread.Sleep(memoryUpdateSpeed)
            Loop Until stopMemory OrElse stopGlobal OrElse bgMemory.CancellationPending
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs on the thread that owns the page, so the labels can be updated here. Converts the 0–150
    ''' value to a percent: 45 becomes 30.
    ''' </summary>
    Private Sub bgUsage_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgUsage.ProgressChanged
        lblCpuUsage.Text = "CPU Total Usage: " & CInt(e.ProgressPercentage / 150 * 100).ToString & "%"
        CPUPanel1.Refresh()
        lblCpuUsage.Refresh()
    End Sub

    Private Sub bgUsage_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgUsage.RunWorkerCompleted
        ' Forces a garbage collection once the CPU loop has ended.
        GC.Collect()
    End Sub
    ''' <summary>
    ''' Runs drawMemoryPath on the worker thread; its ReportProgress calls arrive in
    ''' bgMemory_ProgressChanged.
    ''' </summary>
    Private Sub bgMemory_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgMemory.DoWork
        Application.DoEvents()
        drawMemoryPath()
    End Sub

    Private Sub bgMemory_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgMemory.ProgressChanged
        lblMemoryUsage.Text = "Memory Usage: " & e.ProgressPercentage & "%"
        lblMemoryUsage.Refresh()
    End Sub

    ''' <summary>
    ''' Polls the three scanners on each tick. The three GET calls run before any flag below is
    ''' read. A scanner marked running whose Enable setting is off has its processes killed. Each
    ''' button's status and pressed state is then redrawn, and its Enable value is rewritten in the
    ''' current-user key.
    ''' </summary>
    Private Sub tStates_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tStates.Tick
        Engine32.GETTAVService() : Engine32.GETUSBService() : Engine32.GETRNTService()

        ' The flag is cleared and the registry value written only inside the loop, so if no
        ' process of that name exists the scanner stays marked as running.
        If Engine32.USBScannerON = True And Engine32.EnableUSBScan = False Then
            Dim myProcess() = Process.GetProcessesByName("TAVUT")
            For Each myProc As Process In myProcess
                myProc.Kill()
                Engine32.USBScannerON = False
                My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableUSBScan", False)
            Next
        End If
        If Engine32.RNTScannerON = True And Engine32.EnableRNTScan = False Then
            Dim myProcess() = Process.GetProcessesByName("TAVRN")
            For Each myProc As Process In myProcess
                myProc.Kill()
                Engine32.RNTScannerON = False
                My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableRNTScan", False)
            Next
        End If
        If Engine32.URLScannerON = True And Engine32.EnableURLScan = False Then
            Dim myProcess() = Process.GetProcessesByName("TAVUS")
            For Each myProc As Process In myProcess
                myProc.Kill()
                Engine32.URLScannerON = False
                My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableURLScan", False)
            Next
        End If
        ' From here every tick rewrites EnableUSBScan to match USBScannerON, so the registry
        ' follows the in-memory flag rather than the other way round.
        If Engine32.USBScannerON = True Then
            Engine32.USBScannerON = True
            dbut2.StatusText = "[ACTIVE]"
            dbut2.StatusTextColor = Color.Black
            dbut2.Press = Engine32.USBScannerON
            dbut2.Refresh()
            My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableUSBScan", True)
        Else
            Engine32.USBScannerON = False
            dbut2.StatusText = "[DEACTIVE]"
            dbut2.StatusTextColor = Color.Red
            dbut2.Press = Engine32.USBScannerON
            dbut2.Refresh()
            My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableUSBScan", False)
        End If
        If Engine32.RNTScannerON = True Then
            Engine32.RNTScannerON = True
            dbut1.StatusText = "[ACTIVE]"
            dbut1.StatusTextColor = Color.Black

            dbut1.Press = Engine32.RNTScannerON
            dbut1.Refresh()
            My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableRNTScan", True)
        Else
            Engine32.RNTScannerON = False
            dbut1.StatusText = "[DEACTIVE]"
            dbut1.StatusTextColor = Color.Red
            dbut1.Press = Engine32.RNTScannerON
            dbut1.Refresh()
            My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableRNTScan", False)
        End If
        ' The URL button's status text reports network availability, not scanner state; only the
        ' text colour reflects whether the scanner is on.
        If Engine32.URLScannerON = True Then
            If My.Computer.Network.IsAvailable = True Then
                dbut3.StatusText = "[NETWORK CONNECT]"
            Else
                dbut3.StatusText = "[NETWORK DISCONECT]"
            End If
            dbut3.StatusTextColor = Color.Black
            dbut3.Enabled = True
            ' Press is set only in this branch, so when the scanner is off the button keeps
            ' whatever pressed state it had.
            dbut3.Press = True
            dbut3.Refresh()
            My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableURLScan", True)
        Else
            If My.Computer.Network.IsAvailable = True Then
                dbut3.StatusText = "[NETWORK CONNECT]"
            Else
                dbut3.StatusText = "[NETWORK DISCONECT]"
            End If
            dbut3.StatusTextColor = Color.Red
            dbut3.Enabled = True
            dbut3.Refresh()
            My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableURLScan", False)
            ' ReadRegistrys is called only when the URL scanner is off, right after EnableURLScan
            ' has been written False.
            Engine32.ReadRegistrys()
        End If
    End Sub

    ''' <summary>
    ''' Toggles USB protection, and only for an administrator. When the scanner is off it sets
    ''' EnableUSBScan and launches the executable at Engine32.mytUSB. When it is on, the user is
    ''' asked once per running TAVUT process whether to kill it.
    ''' </summary>
    Private Sub dbut2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dbut2.Click
        If AdminRight.IsRunningAsAdmin = False Then
            MsgBox("You dont have administrative previleges.Scan interrupt.", MsgBoxStyle.Critical)
        Else
            Engine32.GETUSBService()
            If Engine32.USBScannerON = False Then
                My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableUSBScan", True)
                Shell(Engine32.mytUSB, AppWinStyle.NormalFocus)
            End If
            ' USBScannerON is not re-read between the two checks, so a click that launches the
            ' scanner does not also reach the terminate prompt.
            If Engine32.USBScannerON = True Then
                Dim myProcess() = Process.GetProcessesByName("TAVUT")
                For Each myProc As Process In myProcess
                    If MsgBox("Terminate USB Protection?", MsgBoxStyle.YesNo, "Terminate?") = MsgBoxResult.Yes Then
                        myProc.Kill()
                        Engine32.USBScannerON = False
                        My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableUSBScan", False)
                    End If
                Next
            End If
            ' Re-reads the service state so the button's pressed look matches what the scan of
            ' processes left behind.
            Engine32.GETUSBService()
            dbut2.Press = Engine32.USBScannerON
            dbut2.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Same start-or-terminate toggle as dbut2_Click, for runtime protection: launches
    ''' Engine32.mytRNT or offers to kill each TAVRN process.
    ''' </summary>
    Private Sub dbut1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dbut1.Click
        If AdminRight.IsRunningAsAdmin = False Then
            MsgBox("You dont have administrative previleges.Scan interrupt.", MsgBoxStyle.Critical)
        Else
            Engine32.GETRNTService()
            If Engine32.RNTScannerON = False Then
                My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableRNTScan", True)
                Shell(Engine32.mytRNT, AppWinStyle.NormalFocus)
            End If
            ' RNTScannerON is not re-read between the two checks, so a click that launches the
            ' scanner does not also reach the terminate prompt.
            If Engine32.RNTScannerON = True Then
                Dim myProcess() = Process.GetProcessesByName("TAVRN")
                For Each myProc As Process In myProcess
                    If MsgBox("Terminate Runtime Protection ?", MsgBoxStyle.YesNo, "Terminate?") = MsgBoxResult.Yes Then
                        myProc.Kill()
                        Engine32.RNTScannerON = False
                        My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableRNTScan", False)
                    End If
                Next
            End If
            ' Re-reads the service state so the button's pressed look matches what the scan of
            ' processes left behind.
            Engine32.GETRNTService()
            dbut1.Press = Engine32.RNTScannerON
            dbut1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Same toggle for URL scanning. The state comes from GETTAVService, the launch uses
    ''' Engine32.myturl, and the processes checked are named TAVUS.
    ''' </summary>
    Private Sub dbut3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbut3.Click
        If AdminRight.IsRunningAsAdmin = False Then
            MsgBox("You dont have administrative previleges.Scan interrupt.", MsgBoxStyle.Critical)
        Else
            Engine32.GETTAVService()
            If Engine32.URLScannerON = False Then
                My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableURLScan", True)
                Shell(Engine32.myturl, AppWinStyle.NormalFocus)
            End If
            ' URLScannerON is not re-read between the two checks, so a click that launches the
            ' scanner does not also reach the terminate prompt.
            If Engine32.URLScannerON = True Then
                Dim myProcess() = Process.GetProcessesByName("TAVUS")
                For Each myProc As Process In myProcess
                    If MsgBox("Terminate URL Scan?", MsgBoxStyle.YesNo, "Terminate?") = MsgBoxResult.Yes Then
                        myProc.Kill()
                        Engine32.URLScannerON = False
                        My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableURLScan", False)
                    End If
                Next
            End If
            ' Re-reads the service state so the button's pressed look matches what the scan of
            ' processes left behind.
            Engine32.GETTAVService()
            dbut3.Press = Engine32.URLScannerON
            dbut3.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Fires when the page is shown and also when it is hidden. Each time, the definition and
    ''' engine labels are refilled from Engine32's current values.
    ''' </summary>
    Private Sub Page01_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        lbld1.Text = Engine32.DefinitionsDate.ToShortDateString
        lbld2.Text = Engine32.TotalDefinitions.ToString
        lbld3.Text = Engine32.SystemVersion
        lbld4.Text = Engine32.SearchEngine
        lbld5.Text = Engine32.URLEngine
        lbld6.Text = Engine32.RuntimeEngine
    End Sub
End Class
