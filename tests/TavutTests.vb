Imports System.IO

''' <summary>
''' The USB guard (TAVUT). This machine has no removable drive, so a folder stands for the drive
''' whose letter the program would hand on ("E:\"): what the program starts for it is written down
''' by a script put in the scanner's place (ScanRecorder).
''' </summary>
Public Class TavutTests

    <Fact>
    Public Sub StartsAndKeepsPolling()
        Using p As Process = StartProgram("TAVUT", "")
            Try
                Threading.Thread.Sleep(7000) ' past the first 5-second tick
                Assert.False(p.HasExited)
            Finally
                If Not p.HasExited Then p.Kill()
                p.WaitForExit()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AutorunInfOnTheDriveIsDeletedAndTheDriveScanned()
        Dim drive As String = NewDrive()
        File.WriteAllText(drive & "autorun.inf", "[autorun]" & vbCrLf & "open=x.exe")
        Using scans As New ScanRecorder, frm As New TAVUT.frmUDrive
            frm.Show()
            Assert.True(frm.AutorunINF(drive))
            Assert.False(File.Exists(drive & "autorun.inf"))
            Assert.Equal({Path.Combine(App, "TAVST.exe"), "/usbsc|" & drive}, scans.Wait())
            ' None left: False, which lets the alert show instead.
            Assert.False(frm.AutorunINF(drive))
        End Using
        Directory.Delete(drive, True)
    End Sub

    <Fact>
    Public Sub TheAlertsScanStartsTheScanOfTheDriveAndCloses()
        Dim drive As String = NewDrive()
        Using scans As New ScanRecorder, frm As New TAVUT.frmUDrive
            frm.Show()
            frm.Masseges(drive & "|Kingston DataTraveler")
            Dim alert As TAVUT.frmAlertWindow = Application.OpenForms.OfType(Of TAVUT.frmAlertWindow)().Single()
            Assert.Equal("Kingston DataTraveler", alert.lblURL.Text)
            Assert.EndsWith("[ " & drive & " ]", alert.lblReson.Text)
            alert.cmdOK.PerformClick()
            Assert.True(alert.IsDisposed)
            Assert.Equal({Path.Combine(App, "TAVST.exe"), "/usbsc|" & drive}, scans.Wait())
        End Using
        Directory.Delete(drive, True)
    End Sub

    <Fact>
    Public Sub TheAlertsSkipClosesItWithoutAScan()
        Dim drive As String = NewDrive()
        Using scans As New ScanRecorder, frm As New TAVUT.frmUDrive
            frm.Show()
            frm.Masseges(drive & "|")
            Dim alert As TAVUT.frmAlertWindow = Application.OpenForms.OfType(Of TAVUT.frmAlertWindow)().Single()
            Assert.EndsWith("[ " & drive & " ]", alert.lblReson.Text)
            alert.cmdCancel.PerformClick()
            Assert.True(alert.IsDisposed)
            Assert.Equal(0, TAVUT.mMain.m_iActiveAlertWindows) ' its slot is free again
            Assert.Null(scans.Wait(1000))
        End Using
        Directory.Delete(drive, True)
    End Sub

    ' ---- two alerts at once; the alert's Scan and Skip buttons (the Aqua Button) ----

    <Fact>
    Public Sub TwoAlertsShownAtOnceTakeTwoSlotsAndFreeBoth()
        Dim drive As String = NewDrive()
        Using frm As New TAVUT.frmUDrive
            frm.Show()
            frm.Masseges(drive & "|Kingston DataTraveler")
            frm.Masseges(drive & "|SanDisk Cruzer")
            Dim alerts As TAVUT.frmAlertWindow() = Application.OpenForms.OfType(Of TAVUT.frmAlertWindow)().ToArray()
            Pump(1000) ' each rises to its slot
            Assert.NotEqual(alerts(0).Top, alerts(1).Top)
            alerts(0).cmdCancel.PerformClick()
            alerts(1).cmdCancel.PerformClick()
            Assert.Equal(0, TAVUT.mMain.m_iActiveAlertWindows)
        End Using
        Directory.Delete(drive, True)
    End Sub

    <Fact>
    Public Sub AButtonSizedToItsLabelFollowsItsCaption()
        Using form As New Form
            Dim button As New TAVUT.JalbeRel.Aqua.Controls.Button With {.SizeToLabel = True, .Text = "Scan"} ' as designer code sets it
            form.Controls.Add(button)
            form.Show()
            Dim width As Integer = button.Width
            button.Text = "Scan the whole drive"
            Assert.True(button.Width > width, width & " then " & button.Width)
        End Using
    End Sub

    <Fact>
    Public Sub APulsingButtonStopsPulsingWhenItLosesTheFocus()
        Using form As New Form
            Dim button As New TAVUT.JalbeRel.Aqua.Controls.Button With {.Text = "Scan", .Pulse = True}
            Dim other As New TextBox With {.Top = 40}
            form.Controls.AddRange({other, button})
            form.AcceptButton = button ' the default button is drawn with the pulse
            form.Show()
            button.Focus()
            Pump(300)
            other.Focus()
            Dim still As String = Look(button)
            Pump(300)
            Assert.Equal(still, Look(button))
        End Using
    End Sub

    <Fact>
    Public Sub AButtonHeldDownStaysPressedWhileTheMouseMoves()
        Using form As New Form
            Dim button As New TAVUT.JalbeRel.Aqua.Controls.Button With {.Text = "Scan"}
            form.Controls.Add(button)
            form.Show()
            Raise(button, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
            Dim pressed As String = Look(button)
            Raise(button, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 12, 10, 0))
            Assert.Equal(pressed, Look(button))
        End Using
    End Sub

    ''' <summary>
    ''' tblUSB (behind the licence check): every row whose drive is not present is dropped on the next
    ''' pass. Runs as the administrator (root) here; without those rights the program leaves tblUSB.
    ''' </summary>
    <Fact>
    Public Sub DrivesThatAreGoneAreDroppedFromTblUSB()
        Using frm As New TAVUT.frmUDrive
            frm.Show()
            Dim engine As TEngine.cEngine32 = frm.Engine32
            OpenBehindCheck(engine)
            For Each serial As String In {"1A2B3C4D", "5E6F7A8B"}
                Exec(engine.CuConn, "INSERT INTO tblUSB (DeviceSerial, DiskLetter, DeviceName, Scan, tDate) VALUES (?, ?, ?, ?, ?)",
                     serial, "E:\", "Kingston DataTraveler", False, Date.Now.ToShortDateString)
            Next
            frm.ReaddDri()
            Assert.Equal(0, Rows(engine.CuConn, "SELECT * FROM tblUSB").Count)
            engine.CuConn.Close()
            engine.dbConn.Close()
        End Using
    End Sub

    ''' <summary>A new folder standing for a drive, with its trailing separator as drive roots have.</summary>
    Private Shared Function NewDrive() As String
        Dim drive As String = Path.Combine(Path.GetTempPath(), "tavut" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(drive)
        Return drive & "/"
    End Function

    ''' <summary>
    ''' Writes down the arguments of the next scanner this process starts: bin/TAVST (the runtime the
    ''' scanner is started with) is set aside for a script that records them.
    ''' </summary>
    Private Class ScanRecorder
        Implements IDisposable
        ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "tavscan" & Guid.NewGuid().ToString("N").Substring(0, 8))
        ReadOnly runtime As String = Path.Combine(App, "TAVST")

        Sub New()
            Directory.CreateDirectory(folder)
            If File.Exists(runtime) Then File.Move(runtime, Path.Combine(folder, "TAVST"))
            File.WriteAllText(runtime, "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > """ & folder & "/args.tmp"" && mv """ & folder & "/args.tmp"" """ & folder & "/args""" & vbLf)
            Process.Start("chmod", "+x " & runtime).WaitForExit()
        End Sub

        ''' <summary>The arguments, or Nothing when nothing was started within the time.</summary>
        Function Wait(Optional ByVal timeoutMs As Integer = 10000) As String()
            Dim watch As Stopwatch = Stopwatch.StartNew()
            Do Until File.Exists(Path.Combine(folder, "args")) OrElse watch.ElapsedMilliseconds > timeoutMs
                Threading.Thread.Sleep(50)
            Loop
            If Not File.Exists(Path.Combine(folder, "args")) Then Return Nothing
            Return File.ReadAllLines(Path.Combine(folder, "args"))
        End Function

        Sub Dispose() Implements IDisposable.Dispose
            File.Delete(runtime)
            If File.Exists(Path.Combine(folder, "TAVST")) Then File.Move(Path.Combine(folder, "TAVST"), runtime)
            Directory.Delete(folder, True)
        End Sub
    End Class

End Class
