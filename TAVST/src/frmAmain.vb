Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports TAVST.JalbeRel.Aqua.Controls
Imports TAVST.JalbeRel.Aqua

''' <summary>
''' Scan progress window. The command-line switch picks one scan type, which runs synchronously from
''' Load while the counters, current item and elapsed time are shown.
''' </summary>
Public Class frmAmain

#Region "Windows32bit API declarations"

    Private Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" (ByVal uAction As Integer, ByVal uParam As Integer, ByRef lpvParam As Integer, ByVal fuWinIni As Integer) As Integer
    Private Const SPI_GETWORKAREA As Integer = 48
    Private Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cX As Integer, ByVal cY As Integer, ByVal wFlags As Integer) As Integer
    Private Declare Function RoundRect Lib "gdi32" (ByVal hdc As Integer, ByVal left_Renamed As Integer, ByVal top_Renamed As Integer, ByVal right_Renamed As Integer, ByVal bottom_Renamed As Integer, ByVal EllipseWidth As Integer, ByVal EllipseHeight As Integer) As Integer
    Private Declare Function SetWindowRgn Lib "user32" (ByVal hWnd As Integer, ByVal hRgn As Integer, ByVal bRedraw As Integer) As Integer
    Private Declare Function CreateRoundRectRgn Lib "gdi32" (ByVal RectX1 As Integer, ByVal RectY1 As Integer, ByVal RectX2 As Integer, ByVal RectY2 As Integer, ByVal EllipseWidth As Integer, ByVal EllipseHeight As Integer) As Integer
    Private Declare Function ReleaseCapture Lib "user32" () As Integer
    Private Declare Function GetFileAttributes Lib "kernel32" Alias "GetFileAttributesA" (ByVal lpFileName As String) As Integer
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As String) As Integer
    Declare Function GetLogicalDrives Lib "kernel32" () As Long
    Public Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer
    Private Declare Function GetBinaryType Lib "kernel32" Alias "GetBinaryTypeA" (ByVal lpApplicationName As String, ByVal lpBinaryType As Long) As Long

#End Region
    ''' <summary>
    ''' Window class styles are read when the handle is created, so this override takes effect only
    ''' at that point.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams

            ' This will enable the generation of the "drop shadow"
            ' see http://msdn2.microsoft.com/en-us/library/ms632599.aspx#winclass_style
            cp.ClassStyle = cp.ClassStyle Or &H20000
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Both objects are declared WithEvents so the onSearch, onLNK, onUPX, onRegFix and
    ''' onVirusFound handlers attach on assignment. Both stay Nothing until Load creates them.
    ''' </summary>
    Friend WithEvents SearchFile As TScanner.cFileSearch
    Friend WithEvents Engine32 As TEngine.cEngine32
    Private _cp As New TScanner.cProcess

    Public foundFile As String
    Dim stateTipeFile As Boolean
    Dim FileOnScan As Double
    Dim FileViruses As Double
    Dim FailedFile As Double
    Dim CleanedFile As Double
    Dim ScanAction As String
    Dim varFileInfo As New TScanner.cFileInfo
    Public GlobalErrorRegistry As Boolean
    Private a1 As Long, a3 As Long, a2 As Long, f1 As Long, f2 As Long, a4 As Long
    Private elapsedTime As TimeSpan
    Private timeLeft As TimeSpan
    Private timeLeftAverage As Double
    Private ConvertElps As String
    Private answer1 As Long
    Private answer2 As Long
    Private elasped As Integer
    Private tt As TimeSpan
    Dim uSQL As String
    Dim ucmd As New OleDb.OleDbCommand
    Dim uadp As New OleDb.OleDbDataAdapter
    Dim udts As New DataSet()

    Public ca As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\TAVM.tsf;Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
    Public cu As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\TAVU.tsf;Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
    Public nRunText As String = ""

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Engine settings are skipped when the registry value is missing or empty, since GetValue then
    ''' returns the "" default. Engine32 must already exist, which is why Load creates it before any
    ''' switch is handled.
    ''' </summary>
    Public Sub DBLOAD()
        If My.Computer.Registry.GetValue(Engine32.HKEYCU, Engine32.OSName, "") = "" Then
            Exit Sub
        End If
        Engine32.ReadRegistrys()
    End Sub
    ''' <summary>
    ''' With no command line, the form shows a message and ends the process. The switch is matched
    ''' as a prefix after leading spaces are trimmed, so "/cussc|D:\" still selects the custom scan.
    ''' An unknown switch leaves the window open with no scan running.
    ''' </summary>
    Private Sub frmAmain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Command() = "" Then
            MsgBox("Sorry it's not working", MsgBoxStyle.Information, My.Application.Info.Title)
            End
        Else
            Engine32 = New TEngine.cEngine32
            SearchFile = New TScanner.cFileSearch

            Dim butWidth As Integer
            Dim butHeight As Integer
            Dim butLeft As Integer
            Dim butTop As Integer
            butLeft = 390
            butTop = 100
            butWidth = 100
            butHeight = 25
            Dim butpos As New Point
            Dim bounds As New Size

            ' The title-bar icons are built at run time from the Skin folder under the startup
            ' path. If an image file is missing, the Bitmap constructor throws and Load fails.
            exit1 = New TopControls
            Me.Controls.Add(exit1)
            butpos.X = 422
            butpos.Y = 4
            exit1.Location = butpos
            exit1.Name = "Exit1"
            bounds = New Size(16, 16)
            exit1.Size = bounds
            exit1.TabIndex = 7
            exit1.Cursor = System.Windows.Forms.Cursors.Hand
            exit1.Image = New System.Drawing.Bitmap(Application.StartupPath + "/Skin/Delete.png")

            '****
            exit2 = New TopControls
            Me.Controls.Add(exit2)
            butpos.X = 444
            butpos.Y = 4
            exit2.Location = butpos
            exit2.Name = "Exit2"
            bounds = New Size(16, 16)
            exit2.Size = bounds
            exit2.TabIndex = 8
            exit2.Cursor = System.Windows.Forms.Cursors.Hand
            exit2.Image = New System.Drawing.Bitmap(Application.StartupPath + "/Skin/virus.png")

            '****
            exit3 = New TopControls
            Me.Controls.Add(exit3)
            butpos.X = 465
            butpos.Y = 4
            exit3.Location = butpos
            exit3.Name = "exit3"
            bounds = New Size(16, 16)
            exit3.Size = bounds
            exit3.TabIndex = 9
            exit3.Cursor = System.Windows.Forms.Cursors.Hand
            exit3.Image = New System.Drawing.Bitmap(Application.StartupPath + "/Skin/Help.png")

            '****
            Me.cmdScanner = New TAVST.JalbeRel.Aqua.Controls.Button
            Me.Controls.Add(Me.cmdScanner)
            Me.cmdScanner.Press = True
            Me.cmdScanner.BackColor = Color.LightGray
            butpos.X = butLeft
            butpos.Y = butTop
            Me.cmdScanner.Location = butpos
            Me.cmdScanner.Name = "but1"
            bounds = New Size(butWidth, butHeight)
            Me.cmdScanner.Size = bounds
            Me.cmdScanner.TabIndex = 1
            Me.cmdScanner.Text = "Cancel Scan"
            Me.cmdScanner.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
            Me.cmdScanner.Cursor = System.Windows.Forms.Cursors.Hand
            Me.cmdScanner.BackgroundImage = New System.Drawing.Bitmap(Application.StartupPath + "/Skin/icon1.png")

            ToolTip1.SetToolTip(exit1, "Exit")
            ToolTip1.SetToolTip(exit2, "Infection")
            ToolTip1.SetToolTip(exit3, "Help")
            ToolTip1.SetToolTip(cmdScanner, "Cancel Scan")

            Call clear_Statist()
            lblSTitle.Text = ""

            If LTrim(Command()).StartsWith("/fulsc") Then
                Call DBLOAD()
                ' Show is needed before the scan starts, because the scan runs inside Load.
                ' Without it the window would not appear until the scan returned, and most scans
                ' end the process when they finish. Mono maps a form shown inside its own Load
                ' only once Load returns, unless the form is hidden first.
                Me.Hide() : Me.Show()
                lblSTitle.Text = "Full scanning"
                Call starting_scan("FullScan")
            ElseIf LTrim(Command()).StartsWith("/cussc") Then
                Call DBLOAD()
                Me.Hide() : Me.Show()
                lblSTitle.Text = "Custom scanning"
                Call starting_scan("CustomScan")
            ElseIf LTrim(Command()).StartsWith("/prosc") Then
                Call DBLOAD()
                Me.Hide() : Me.Show()
                lblSTitle.Text = "Process scanning"
                Call starting_scan("ProcessScan")
            ElseIf LTrim(Command()).StartsWith("/rkit") Then
                Call DBLOAD()
                Me.Hide() : Me.Show()
                lblSTitle.Text = "Rootkit scanning"
                Call starting_scan("RootkitScan")
            ElseIf LTrim(Command()).StartsWith("/regsc") Then
                Call DBLOAD()
                Me.Hide() : Me.Show()
                lblSTitle.Text = "Registry scanning"
                Call starting_scan("RegistryScan")
            ElseIf LTrim(Command()).StartsWith("/usbsc") Then
                Call DBLOAD()
                Me.Hide() : Me.Show()
                lblSTitle.Text = "USB Disk scanning"
                Call starting_scan("USBScan")
            ElseIf LTrim(Command()).StartsWith("/quksc") Then
                Call DBLOAD()
                Me.Hide() : Me.Show()
                lblSTitle.Text = "Quick scanning"
                Call starting_scan("QuickScan")
            End If
        End If
    End Sub
    Public Sub clear_Statist()
        mintlbluncheck = 0
        mintNormalFiles = 0
        mintCompressedFiles = 0
        mintSystemFiles = 0
        mintHiddenFiles = 0
        mintlbluncheck = 0
        mintArchive = 0
        mintEncr = 0
        mintTotalFiles = 0
        inCounter = 0
        FArchive = 0
        infound2 = 0
        inUPXCured = 0
        lblInfeCount.Text = "0"
        lblScanCount.Text = "0"
        lblArcCount.Text = "0"
        lblEtime.Text = "00:00:00"
        lblDrive.Text = ""
        lblLetter.Text = ""
        lblFilename.Text = ""
        lblfSize.Text = ""
        lblLocation.Text = ""
    End Sub
    ''' <summary>
    ''' End stops the process at once, even in the middle of a scan.
    ''' </summary>
    Private Sub exit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exit1.Click
        End
    End Sub
    Private Sub exit2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exit2.Click
        frmDetails.Show()
    End Sub
    ''' <summary>
    ''' Called after each scanned item and once before each target. DoEvents is what lets a pending
    ''' Cancel click run in the middle of a scan. If stop_Scan is set by then, the process ends here
    ''' and control never goes back to the scan loop.
    ''' </summary>
    Public Sub CheckStopScan()
        System.Windows.Forms.Application.DoEvents()
        If stop_Scan Then
            Me.cmdScanner.Enabled = False
            pbScanning.Style = ProgressBarStyle.Blocks
            stop_Scan = True
            lblSTitle.Text = "    Scanning finished"
            tmrScan.Enabled = False
            Engine32.onPlayEvent("StopScan")
            End
            Exit Sub
        Else
            ' The value has no visible effect while Marquee style is set; the bar only animates.
            pbScanning.Maximum = 100
            pbScanning.Minimum = 0
            pbScanning.Value = 10
            tmrScan.Enabled = True
            pbScanning.Style = ProgressBarStyle.Marquee
            lblEtime.Refresh()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' stop_Scan is set before CheckStopScan is called, so that call takes the stop branch
    ''' and ends the process. This handler usually runs nested inside a DoEvents call made from the
    ''' scan itself.
    ''' </summary>
    Private Sub cmdScanner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdScanner.Click
        stop_Scan = True
        tmrScan.Enabled = False
        Me.pbScanning.Style = ProgressBarStyle.Blocks
        cmdScanner.Enabled = False
        lblSTitle.Text = "    Scanning interrupted..."
        Engine32.onPlayEvent("AbortScan")
        Call CheckStopScan()
    End Sub
    ''' <summary>
    ''' Elapsed time is the current tick count minus the start value in elasped. Example: a
    ''' difference of 125,000 ms shows as "00:02:05".
    ''' </summary>
    Private Sub tmrScan_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrScan.Tick
        tt = TimeSpan.FromMilliseconds(Environment.TickCount - elasped)
        lblEtime.Text = String.Format("{0:00}:{1:00}:{2:00}", Int(tt.TotalHours), tt.Minutes, tt.Seconds)
    End Sub
    ''' <summary>
    ''' Runs the chosen scan on the UI thread, so the window stays responsive only through the
    ''' DoEvents calls in the loops and in CheckStopScan. Any untrapped runtime error jumps to
    ''' label 500 and the sub returns without a message. Every case except RegistryScan, and a USB
    ''' scan that offers the Explore link, ends the process with End once its work is done.
    ''' </summary>
    Public Sub starting_scan(ByVal scantitle As String)
        On Error GoTo 500
        Dim Drives() As String
        Select Case scantitle
            Case "FullScan"
                nRunText = "FullScan"
                stop_Scan = False
                tmrScan.Enabled = True
                ' The tick baseline is taken here, at scan start. tmrScan_Tick measures from it.
                elasped = Environment.TickCount
                clear_Statist()
                lblSTitle.Text = "    Scanning..."
                cmdScanner.Enabled = True
                Dim d As String
                ' Returns roots in the form "C:\" for every logical drive the system reports,
                ' removable and network drives included.
                Drives = IO.Directory.GetLogicalDrives
                ' Called once before the loop so the bar is already in marquee mode and the timer
                ' is running while the first drive is searched.
                Call CheckStopScan()
                For Each d In Drives
                    lblLetter.Text = d
                    Call SearchFile.DoCmdSearchFile(lblLetter.Text)
                    System.Windows.Forms.Application.DoEvents()
                Next
                Me.cmdScanner.Enabled = False
                pbScanning.Style = ProgressBarStyle.Marquee
                stop_Scan = True
                lblSTitle.Text = "    Scanning finished"
                tmrScan.Enabled = False
                End
            Case "CustomScan"
                nRunText = "CustomScan"
                Dim strSpl() As String
                Dim s As Short
                stop_Scan = False
                tmrScan.Enabled = True
                elasped = Environment.TickCount
                clear_Statist()
                ' The command line is split on "|", and element 0, the switch, is skipped.
                ' Example: "/cussc|D:\|E:\a.exe" gives {"/cussc","D:\","E:\a.exe"}, so s runs from
                ' 1 to 2. With no "|" at all, UBound is 0 and nothing is scanned.
                strSpl = Split(Command(), "|", -1, CompareMethod.Text)
                System.Windows.Forms.Application.DoEvents()
                For s = 1 To UBound(strSpl)
                    ' An empty segment, as in "/cussc|", opens the locate dialog. If nothing is
                    ' picked, nNewSelectDisk is empty and the remaining segments are skipped.
                    If strSpl(s) = "" Then
                        frmLocate.LoadLocate()
                        ' Mono runs a dialog's Load each time it is shown, and the picker's Load adds
                        ' its buttons again beneath the first ones: each pick gets a new picker.
                        frmLocate.ShowDialog() : frmLocate.Dispose()
                        If nNewSelectDisk = "" Then Exit For
                        lblSTitle.Text = " Reading..."
                        lblLetter.Text = nNewSelectDisk
                        lblDrive.Text = nNewSelectDisk
                        cmdScanner.Enabled = True
                        Call CheckStopScan()
                        ' A path naming an existing file is scanned as that one file. Anything
                        ' else, including a folder or drive root, goes to the folder search.
                        If File.Exists(lblLetter.Text) Then
                            lblSTitle.Text = " Custom Disk Scanning..."
                            Call SearchFile.DoCmdSearchOneFile(lblLetter.Text)
                        Else
                            lblSTitle.Text = " Custom Disk Scanning..."
                            Call SearchFile.DoCmdSearchFile(lblLetter.Text)
                        End If
                    ElseIf Not strSpl(s) = "" Then
                        lblSTitle.Text = " Reading..."
                        lblLetter.Text = strSpl(s)
                        lblDrive.Text = strSpl(s)
                        cmdScanner.Enabled = True
                        Call CheckStopScan()
                        If File.Exists(lblLetter.Text) Then
                            lblSTitle.Text = " Custom Disk Scanning..."
                            Call SearchFile.DoCmdSearchOneFile(lblLetter.Text)
                        Else
                            lblSTitle.Text = " Custom Disk Scanning..."
                            Call SearchFile.DoCmdSearchFile(lblLetter.Text)
                        End If
                        System.Windows.Forms.Application.DoEvents()
                    End If
                Next s
                Me.cmdScanner.Enabled = False
                pbScanning.Style = ProgressBarStyle.Blocks
                stop_Scan = True
                lblSTitle.Text = "    Scanning finished"
                tmrScan.Enabled = False
                End

            Case "ProcessScan"
                stop_Scan = False
                tmrScan.Enabled = True
                On Error Resume Next
                elasped = Environment.TickCount
                Dim allProcess() As System.Diagnostics.Process
                Dim singleProcess As System.Diagnostics.Process
                Dim singelModule As ProcessModule
                Dim Ext As String
                clear_Statist()
                lblSTitle.Text = "    Scanning..."
                Me.cmdScanner.Enabled = True

                allProcess = System.Diagnostics.Process.GetProcesses()
                For Each singleProcess In allProcess
                    If stop_Scan Then Exit Sub
                    System.Windows.Forms.Application.DoEvents()
                    For Each singelModule In singleProcess.Modules
                        On Error GoTo 100
                        If stop_Scan Then Exit Sub
                        With singelModule
                            If Not .FileName = "" And Not .ModuleName = "" Then
                                ' Ext is the last three characters, compared case-sensitively.
                                ' Only a lowercase "exe" goes to chk_EXENow, and every other
                                ' suffix goes through chk_dllNow.
                                Ext = .FileName.Substring(Len(.FileName) - 3)
                                If Ext = "exe" Then
                                    My.Application.DoEvents()
                                    Call chk_EXENow(.FileName, singleProcess.Id)
                                Else
                                    Call chk_dllNow(.FileName)
                                End If
                            End If
                        End With
100:
                        Resume Next
                    Next singelModule
200:
                Next singleProcess

                Me.cmdScanner.Enabled = False
                pbScanning.Style = ProgressBarStyle.Blocks
                stop_Scan = True
                lblSTitle.Text = "    Scanning finished"
                tmrScan.Enabled = False
                Me.Show()
                End
            Case "RootkitScan"
                Dim pid_hidden As System.Collections.Generic.Dictionary(Of String, TScanner.processInfos)
                Dim process_info As TScanner.processInfos

                stop_Scan = False
                tmrScan.Enabled = True
                elasped = Environment.TickCount
                clear_Statist()
                lblSTitle.Text = "    Scanning..."
                Me.cmdScanner.Enabled = True
                ' PIDs up to 4 are skipped. That range covers the Windows idle process (0) and
                ' System process (4), which have no image file to scan.
                pid_hidden = _cp.getHiddenPidList_bruteforce_method()
                For Each process_info In pid_hidden.Values
                    If process_info.Pid > 4 Then Call chk_Rootkit(process_info.Path, process_info.Pid)
                Next
                Me.cmdScanner.Enabled = False
                pbScanning.Style = ProgressBarStyle.Blocks
                stop_Scan = True
                lblSTitle.Text = "    Scanning finished"
                tmrScan.Enabled = False
                Me.Show()
                End
            Case "RegistryScan"
                stop_Scan = False
                tmrScan.Enabled = True
                elasped = Environment.TickCount
                clear_Statist()
                lblSTitle.Text = "    Scanning..."
                Me.cmdScanner.Enabled = True
                ' There is no End after this case, so the window stays open when the registry scan
                ' finishes.
                Call SearchFile.DoCmdSearchREGFile()
                Me.cmdScanner.Enabled = False
                pbScanning.Style = ProgressBarStyle.Blocks
                stop_Scan = True
                lblSTitle.Text = "    Scanning finished"
                tmrScan.Enabled = False
                Me.Show()
            Case "USBScan"
                nRunText = "USBScan"
                Dim strSpl() As String
                Dim s As Short
                stop_Scan = False
                tmrScan.Enabled = True
                elasped = Environment.TickCount
                clear_Statist()
                strSpl = Split(Command(), "|", -1, CompareMethod.Text)
                System.Windows.Forms.Application.DoEvents()
                For s = 1 To UBound(strSpl)
                    If strSpl(s) = "" Then
                        frmLocate.LoadUSBLocate()
                        frmLocate.ShowDialog() : frmLocate.Dispose()
                        If nNewSelectDisk = "" Then Exit For
                        lblSTitle.Text = " Reading..."
                        lblLetter.Text = nNewSelectDisk
                        lblDrive.Text = nNewSelectDisk
                        cmdScanner.Enabled = True
                        Call CheckStopScan()
                        If File.Exists(lblLetter.Text) Then
                            lblSTitle.Text = " USB Disk Scanning..."
                            Call SearchFile.DoCmdSearchOneFile(lblLetter.Text)
                        Else
                            lblSTitle.Text = " USB Disk Scanning..."
                            Call SearchFile.DoCmdSearchFile(lblLetter.Text)
                        End If
                    Else
                        lblSTitle.Text = " Reading..."
                        lblLetter.Text = strSpl(s)
                        lblDrive.Text = strSpl(s)
                        cmdScanner.Enabled = True
                        Call CheckStopScan()
                        If File.Exists(lblLetter.Text) Then
                            lblSTitle.Text = " USB Disk Scanning..."
                            Call SearchFile.DoCmdSearchOneFile(lblLetter.Text)
                        Else
                            lblSTitle.Text = " USB Disk Scanning..."
                            Call SearchFile.DoCmdSearchFile(lblLetter.Text)
                        End If
                    End If
                Next s
                Me.cmdScanner.Enabled = False
                pbScanning.Style = ProgressBarStyle.Blocks
                stop_Scan = True
                lblSTitle.Text = "    Scanning finished"
                tmrScan.Enabled = False
                ' The Explore link is offered only when AutoExplore is set and no infection was
                ' counted. The window then stays open, so that the link can be clicked.
                If Engine32.AutoExplore Then
                    If infound2 = 0 Then
                        lblExplore.Visible = True
                        Exit Sub
                    Else
                        lblExplore.Visible = False
                    End If
                End If
                End
            Case "QuickScan"
                stop_Scan = False
                tmrScan.Enabled = True
                elasped = Environment.TickCount
                clear_Statist()
                nRunText = "QuickScan"
                Dim Folders As String = ""
                ' GetFolderPath returns an empty string for a special folder that does not exist
                ' on this system. Such an empty segment then opens the locate dialog, just as in
                ' the custom scan.
                Folders = System.Environment.CurrentDirectory & "|" & System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonProgramFiles) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.Cookies) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.Favorites) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.History) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.InternetCache) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.Programs) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.Recent) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.SendTo) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.StartMenu) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.Startup) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.System) & "|" & _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.Templates)

                Dim strSpl() As String
                Dim s As Short
                strSpl = Split(Folders, "|", -1, CompareMethod.Text)
                System.Windows.Forms.Application.DoEvents()
                For s = 1 To UBound(strSpl)
                    If strSpl(s) = "" Then
                        frmLocate.LoadLocate()
                        frmLocate.ShowDialog() : frmLocate.Dispose()
                        If nNewSelectDisk = "" Then Exit For
                        lblSTitle.Text = " Reading..."
                        lblLetter.Text = nNewSelectDisk
                        lblDrive.Text = nNewSelectDisk
                        cmdScanner.Enabled = True
                        Call CheckStopScan()
                        If File.Exists(lblLetter.Text) Then
                            lblSTitle.Text = " Quick Scanning..."
                            Call SearchFile.DoCmdSearchOneFile(lblLetter.Text)
                        Else
                            lblSTitle.Text = " Quick Scanning..."
                            Call SearchFile.DoCmdSearchFile(lblLetter.Text)
                        End If
                    ElseIf Not strSpl(s) = "" Then
                        lblSTitle.Text = " Reading..."
                        lblLetter.Text = strSpl(s)
                        lblLetter.Refresh()
                        lblDrive.Text = Me.GetShortPath(strSpl(s))
                        lblDrive.Refresh()
                        cmdScanner.Enabled = True
                        Call CheckStopScan()
                        If File.Exists(lblLetter.Text) Then
                            lblSTitle.Text = " Quick Scanning..."
                            Call SearchFile.DoCmdSearchOneFile(lblLetter.Text)
                        Else
                            lblSTitle.Text = " Quick Scanning..."
                            Call SearchFile.DoCmdSearchFile(lblLetter.Text)
                        End If
                        System.Windows.Forms.Application.DoEvents()
                    End If
                Next s
                Me.cmdScanner.Enabled = False
                pbScanning.Style = ProgressBarStyle.Blocks
                stop_Scan = True
                lblSTitle.Text = "    Scanning finished"
                tmrScan.Enabled = False
                End
        End Select
500:
    End Sub
    ''' <summary>
    ''' The item is counted before the existence check, so a path that no longer exists still adds
    ''' to inCounter.
    ''' </summary>
    Public Sub chk_EXENow(ByVal FilePath As String, ByVal Pid As Long)
        If stop_Scan Then Exit Sub
        lblDrive.Text = "Processes file [ " & Path.GetFileName(FilePath) & " ]"
        lblDrive.Refresh()
        On Error GoTo 100
        Me.GetShortPath(FilePath)
        inCounter = inCounter + 1
        If File.Exists(FilePath) = False Then Exit Sub
        SearchFile.DoCmdSearchOneFile(FilePath)
100:
        ' This label is also reached on normal completion. Err.Number is 0 then, so no message
        ' appears.
        If Err.Number Then
            MsgBox(Err.Description)
        End If
    End Sub
    Public Sub chk_Rootkit(ByVal FilePath As String, ByVal Pid As Long)
        If stop_Scan Then Exit Sub
        lblDrive.Text = "Rootkit file [ " & Path.GetFileName(FilePath) & " ]"
        lblDrive.Refresh()
        On Error GoTo 100
        Me.GetShortPath(FilePath)
        inCounter = inCounter + 1
        If File.Exists(FilePath) = False Then Exit Sub
        SearchFile.DoCmdSearchOneFile(FilePath)
100:
        If Err.Number Then
            MsgBox(Err.Description)
        End If
    End Sub
    ''' <summary>
    ''' Returns the 8.3 short form of a path, for example "C:\PROGRA~1\..." on systems that keep
    ''' short names. An empty input returns "". If the API fails it returns 0, and the result is
    ''' then an empty string.
    ''' </summary>
    Public Function GetShortPath(ByVal LongPath As String) As String
        On Error Resume Next
        Dim buffer As String
        Dim length As Integer
        If LongPath = "" Then
            GetShortPath = "" : Exit Function
        End If
        buffer = Space(800)
        ' The ANSI API gets an 800-character buffer. Left keeps only the length the API reports as
        ' written.
        length = GetShortPathName(LongPath, buffer, Len(buffer))
        GetShortPath = Strings.Left(buffer, length)
    End Function
    ''' <summary>
    ''' Module paths are compared case-insensitively against full system32 paths built from
    ''' %windir%. Example: "c:\windows\System32\NTDLL.DLL" matches "C:\WINDOWS\system32\ntdll.dll".
    ''' A match only adds to mintlbluncheck and is not scanned.
    ''' </summary>
    Public Sub chk_dllNow(ByVal FilePath As String)
        On Error GoTo 100
        If stop_Scan Then Exit Sub
        Application.DoEvents()
        Dim S32(60) As String
        Dim u As Integer
        Dim CS32 As String = Environment.GetEnvironmentVariable("windir") & "\system32"
        S32(0) = CS32 & "\MSIMG32.dll"
        S32(1) = CS32 & "\kernel32.dll"
        S32(2) = CS32 & "\ntdll.dll"
        S32(3) = CS32 & "\ole32.dll"
        S32(4) = CS32 & "\MSVFW32.DLL"
        S32(5) = CS32 & "\USER32.dll"
        S32(6) = CS32 & "\GDI32.dll"
        S32(7) = CS32 & "\WINMM.dll"
        S32(8) = CS32 & "\ADVAPI32.dll"
        S32(9) = CS32 & "\RPCRT4.dll"
        S32(10) = CS32 & "\Secur32.dll"
        S32(11) = CS32 & "\SHELL32.dll"
        S32(12) = CS32 & "\msvcrt.dll"
        S32(13) = CS32 & "\SHLWAPI.dll"
        S32(14) = CS32 & "\COMCTL32.dll"
        S32(15) = CS32 & "\AVIFIL32.DLL"
        S32(16) = CS32 & "\MSACM32.dll"
        S32(17) = CS32 & "\MPR.DLL"
        S32(18) = CS32 & "\VERSION.DLL"
        S32(19) = CS32 & "\WINSPOOL.DRV"
        S32(20) = CS32 & "\COMDLG32.DLL"
        S32(21) = CS32 & "\OLEAUT32.DLL"
        S32(22) = CS32 & "\uxtheme.dll"
        S32(23) = CS32 & "\PSAPI.DLL"
        S32(24) = CS32 & "\NTMARTA.DLL"
        S32(25) = CS32 & "\SAMLIB.dll"
        S32(26) = CS32 & "\WLDAP32.dll"
        S32(27) = CS32 & "\NVWRSRU.DLL"
        S32(28) = CS32 & "\MSCTF.dll"
        S32(29) = CS32 & "\SETUPAPI.dll"
        S32(30) = CS32 & "\SXS.DLL"
        S32(31) = CS32 & "\CLBCATQ.DLL"
        S32(32) = CS32 & "\COMRes.dll"
        S32(33) = CS32 & "\urlmon.dll"
        S32(34) = CS32 & "\SHFOLDER.dll"
        S32(35) = CS32 & "\wdmaud.drv"
        S32(36) = CS32 & "\WINTRUST.dll"
        S32(37) = CS32 & "\CRYPT32.dll"
        S32(38) = CS32 & "\MSASN1.dll"
        S32(39) = CS32 & "\IMAGEHLP.dll"
        S32(40) = CS32 & "\msacm32.drv"
        S32(41) = CS32 & "\midimap.dll"
        S32(42) = CS32 & "\appHelp.dll"
        S32(43) = CS32 & "\cscui.dll"
        S32(44) = CS32 & "\PSAPI.DLL"
        S32(45) = CS32 & "\NTMARTA.DLL"
        S32(46) = CS32 & "\SAMLIB.dll"
        S32(47) = CS32 & "\WLDAP32.dll"
        S32(48) = CS32 & "\NVWRSRU.DLL"
        S32(49) = CS32 & "\MSCTF.dll"
        S32(50) = CS32 & "\xpsp2res.dll"
        S32(51) = CS32 & "\USERENV.dll"
        S32(52) = CS32 & "\mscoree.dll"
        S32(53) = CS32 & "\WINTRUST.dll"
        S32(54) = CS32 & "\cryptnet.dll"
        S32(55) = CS32 & "\SensApi.dll"
        S32(56) = CS32 & "\WINHTTP.dll"
        S32(57) = CS32 & "\WLDAP32.dll"
        S32(58) = CS32 & "\MSVBVM60.DLL"
        S32(59) = CS32 & "\riched20.dll"
        S32(60) = CS32 & "\nview.dll"


        For u = 0 To 60
            If stop_Scan Then Exit Sub
            Application.DoEvents()
            ' The comparison is on the whole path, so the same file name in another folder does
            ' not match.
            If LCase(S32(u)) = LCase(FilePath) Then
                mintlbluncheck = mintlbluncheck + 1
                Exit Sub
            End If
        Next u
        Me.GetShortPath(FilePath)
        If File.Exists(FilePath) = False Then Exit Sub
        SearchFile.DoCmdSearchOneFile(FilePath)
100:
        If Err.Number > 0 Then
        End If
    End Sub
    Private Sub lblInfeCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblInfeCount.Click
        frmDetails.Show()
    End Sub
    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.Click
        frmDetails.Show()
    End Sub
    Private Sub exit3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exit3.Click
        Engine32.ViewHelp()
    End Sub
    ''' <summary>
    ''' Each search event bumps the counter and repaints the labels straight away, since the UI
    ''' thread is busy scanning and would not paint them otherwise. It then calls
    ''' CheckStopScan so a cancel is seen between items.
    ''' </summary>
    Private Sub SearchFile_onLNK(ByRef nPath As String, ByRef nFullLNKPath As String, ByRef nLNKArg As String) Handles SearchFile.onLNK
        Me.Focus()
        inCounter += 1
        lblScanCount.Text = inCounter
        lblScanCount.Refresh()
        lblArcCount.Text = FArchive
        lblArcCount.Refresh()
        lblLetter.Text = nPath
        lblLetter.Refresh()
        lblFilename.Text = nPath
        lblFilename.Refresh()
        lblLocation.Text = nLNKArg
        lblLocation.Refresh()
        Call Me.CheckStopScan()
    End Sub
    Private Sub SearchFile_onRegFix(ByRef nEventName As String, ByRef nRegInfo As TScanner.cRegInfo) Handles SearchFile.onRegFix
        Me.Focus()
        inCounter += 1
        lblScanCount.Text = inCounter
        lblScanCount.Refresh()
        lblArcCount.Text = FArchive
        lblArcCount.Refresh()
        lblLetter.Text = nEventName
        lblLetter.Refresh()
        lblDrive.Text = nRegInfo.UserRootKey
        lblDrive.Refresh()
        lblFilename.Text = nRegInfo.UserRootKey
        lblFilename.Refresh()
        lblLocation.Text = nRegInfo.SubKey
        lblLocation.Refresh()
    End Sub
    Private Sub SearchFile_onSearch(ByRef nEventName As String, ByRef nFileInfo As TScanner.cFileInfo) Handles SearchFile.onSearch
        Me.Focus()
        inCounter += 1
        lblScanCount.Text = inCounter
        lblScanCount.Refresh()
        lblArcCount.Text = FArchive
        lblArcCount.Refresh()
        lblLetter.Text = nEventName
        lblLetter.Refresh()
        lblFilename.Text = nFileInfo.FileName
        lblFilename.Refresh()
        lblLocation.Text = nFileInfo.FilePath
        lblLocation.Refresh()
        ' Only the file-based scans set nRunText. The process and rootkit scans write their own
        ' text into lblDrive, and that text must not be overwritten here.
        If nRunText = "QuickScan" Or nRunText = "FullScan" Or nRunText = "USBScan" Or nRunText = "CustomScan" Then
            lblDrive.Text = Me.GetShortPath(System.IO.Path.GetFullPath(nFileInfo.FilePath))
            lblDrive.Refresh()
        End If
        ' Sizes over 1024 bytes are shown rounded with VB rounding. Examples: 5,000 bytes gives
        ' 4.88, shown as "5 Kb(s)". 3,000,000 bytes gives 2930 KB, which is over 1024, so 2.86 is
        ' shown as "3 Mb(s)". Exactly 1024 bytes shows as "1024 byte(s)".
        If nFileInfo.FileSize > 1024 Then
            If CInt(nFileInfo.FileSize / 1024) > 1024 Then
                lblfSize.Text = (CLng(CInt(nFileInfo.FileSize / 1024) / 1024) & " Mb(s)")
                lblfSize.Refresh()
            Else
                lblfSize.Text = (CLng(nFileInfo.FileSize / 1024) & " Kb(s)")
                lblfSize.Refresh()
            End If
        Else
            lblfSize.Text = nFileInfo.FileSize & " byte(s)"
            lblfSize.Refresh()
        End If
        ' Only items flagged VirusScan reach the engine. When FileZipPath names an existing file,
        ' that file is passed along with FilePath and the archive flag. Otherwise FilePath itself
        ' is checked with the flag False.
        If nFileInfo.VirusScan = True Then
            If System.IO.File.Exists(nFileInfo.FileZipPath) = True Then
                Engine32.CekOneFile(nFileInfo.FileZipPath, nFileInfo.FilePath, nFileInfo.BackUpZip, nFileInfo.FileZipFile)
            Else
                Engine32.CekOneFile(nFileInfo.FilePath, nFileInfo.FilePath, nFileInfo.BackUpZip, False)
            End If
        End If
        Call Me.CheckStopScan()
    End Sub
    ''' <summary>
    ''' This handler counts into inUPXCured, and that count replaces the number shown in
    ''' lblScanCount until the next onSearch event.
    ''' </summary>
    Private Sub SearchFile_onUPX(ByRef nEventName As String, ByRef nFileInfo As TScanner.cFileInfo) Handles SearchFile.onUPX
        Me.Focus()
        inUPXCured += 1
        lblScanCount.Text = inUPXCured
        lblScanCount.Refresh()
        lblArcCount.Text = FArchive
        lblArcCount.Refresh()
        lblLetter.Text = nEventName
        lblLetter.Refresh()

        lblFilename.Text = nFileInfo.FileName
        lblFilename.Refresh()

        lblLocation.Text = nFileInfo.FilePath
        lblLocation.Refresh()
        If nFileInfo.FileSize > 1024 Then
            If CInt(nFileInfo.FileSize / 1024) > 1024 Then
                lblfSize.Text = (CLng(CInt(nFileInfo.FileSize / 1024) / 1024) & " Mb(s)")
                lblfSize.Refresh()
            Else
                lblfSize.Text = (CLng(nFileInfo.FileSize / 1024) & " Kb(s)")
                lblfSize.Refresh()
            End If
        Else
            lblfSize.Text = nFileInfo.FileSize & " byte(s)"
            lblfSize.Refresh()
        End If
        Call Me.CheckStopScan()
    End Sub

    ''' <summary>
    ''' Opens the disk of the path in lblDrive (its root) through the shell, only when the path is
    ''' rooted. The scan leaves the last file it scanned in lblDrive, which is not opened. Any error
    ''' is ignored.
    ''' </summary>
    Private Sub lblExplore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblExplore.Click
        On Error Resume Next
        If Path.IsPathRooted(lblDrive.Text) = True Then
            Process.Start(Path.GetPathRoot(lblDrive.Text))
        End If
    End Sub
    Private Sub Engine32_onVirusFound(ByRef nFileName As String, ByVal nFileInfo As TEngine.cFileInfo) Handles Engine32.onVirusFound
        Try
            ' Filling the table gives udts a table with tblHistory's schema, which NewRow needs.
            ' Every detection reloads the whole table.
            uSQL = "SELECT * From tblHistory;"
            ucmd.CommandText = uSQL
            ucmd.Connection = Engine32.CuConn
            uadp.SelectCommand = ucmd
            udts.Clear()
            uadp.Fill(udts)
            With nFileInfo
                lblFilename.Text = .FileName
                lblFilename.Refresh()
                lblLocation.Text = .FilePath
                lblLocation.Refresh()
                ' infound2 also decides whether the USB scan offers the Explore link.
                infound2 = infound2 + 1
                lblInfeCount.Text = infound2
                ' The command builder derives the INSERT from the SELECT above and must exist
                ' before Update is called. The column names below must match tblHistory exactly.
                Dim _OleDbCommandBuilder As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(uadp)
                Dim rowNew As DataRow = udts.Tables(0).NewRow()
                rowNew("Filename") = .FileName
                rowNew("FilePath") = .FilePath
                rowNew("VirusID") = nFileInfo.VirusID
                rowNew("VirusAlias") = nFileInfo.VirusAlias
                rowNew("VirusType") = .VirusType
                rowNew("VirusAction") = .VirusAction
                rowNew("VirusClean") = .VirusClean
                rowNew("tDate") = DateTime.Now.ToShortDateString
                rowNew("tTime") = DateTime.Now.ToLongTimeString
                rowNew("VirusPakin") = .VirusPakin
                rowNew("FileBackup") = .BackUpZip
                rowNew("isZipFile") = .FileZipFile
                udts.Tables(0).Rows.Add(rowNew)
                ' GetChanges holds only the new row, so Update issues a single INSERT.
                ' AcceptChanges then marks that row unchanged.
                uadp.Update(udts.GetChanges)
                udts.AcceptChanges()
            End With
            udts.Dispose()
            uadp.Dispose()
            ucmd.Dispose()
            Threading.Thread.Sleep(100)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
