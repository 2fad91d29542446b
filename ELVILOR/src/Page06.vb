Option Strict Off
Imports System.Data
Imports OleDb
Imports System.IO
Public Class Page06

    ''' <summary>
    ''' Builds three image buttons at run time inside Panel1: Donate1, Update1 and Update2. Their
    ''' Click handlers below are tied to these same fields by their Handles clauses, so the clicks
    ''' reach those handlers.
    ''' </summary>
    Private Sub Page06_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Donate1 = New ELVILOR.JalbeRel.Aqua.Controls.TopControls
        Panel1.Controls.Add(Donate1)
        With Donate1
            .Location = New Point(100, 280)
            .Name = "Donate1"
            .Size = New Size(100, 30)
            .TabIndex = 1
            .Cursor = Cursors.Hand
            ' Each image is read from the Skin folder under the startup path. A missing file makes
            ' the Bitmap constructor throw, which stops the rest of Load.
            .Image = New Bitmap(Application.StartupPath & "/Skin/Donate.png")
            .IconSize = New Size(100, 30)
            .Refresh()
        End With
        Update1 = New ELVILOR.JalbeRel.Aqua.Controls.TopControls
        Panel1.Controls.Add(Update1)
        With Update1
            .Location = New Point(220, 280)
            .Name = "Update1"
            .Size = New Size(100, 30)
            .TabIndex = 2
            .Cursor = Cursors.Hand
            .Image = New Bitmap(Application.StartupPath & "/Skin/live.png")
            .IconSize = New Size(100, 30)
            .Refresh()
        End With
        Update2 = New ELVILOR.JalbeRel.Aqua.Controls.TopControls
        Panel1.Controls.Add(Update2)
        With Update2
            .Location = New Point(340, 280)
            .Name = "Update2"
            .Size = New Size(100, 30)
            .TabIndex = 2
            .Cursor = Cursors.Hand
            .Image = New Bitmap(Application.StartupPath & "/Skin/manual.png")
            .IconSize = New Size(100, 30)
            .Refresh()
        End With
        lblCompany.Text = My.Application.Info.CompanyName
        lblOs.Text = My.Application.Info.ProductName
        lblVer.Text = String.Format(lblVer.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)
    End Sub

    Private Sub Donate1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Donate1.Click
        Engine32.Donate()
    End Sub

    Private Sub Update1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Update1.Click
        Engine32.VisiteNow()
    End Sub

    ''' <summary>
    ''' The link label and the Update1 button both end in the same call, Engine32.VisiteNow.
    ''' </summary>
    Private Sub LinkLabel2_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Engine32.VisiteNow()
    End Sub


    Private Sub Update2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Update2.Click
        FindUpdate()
    End Sub
    ''' <summary>
    ''' Applies an update from a chosen file. It stops the running guards, swaps TAVM.tsf for the
    ''' unpacked one, reloads the definitions and then restarts only the guards it stopped.
    ''' </summary>
    Public Sub FindUpdate()
        Dim fdlg As New OpenFileDialog
        ' This Try guards only the dialog setup. The dialog itself is shown in Finally, so it
        ' opens even if the setup throws.
        Try
            Dim str As String
            str = "Update Files (*.tup)|*.tup;|" + "All Files (*.*)|*.*;"
            fdlg.Title = "Select the Update File."
            fdlg.Multiselect = False
            fdlg.Filter = str
            ' FilterIndex is 1-based, so the ".tup" entry is preselected.
            fdlg.FilterIndex = 1
        Catch ee As Exception
            MessageBox.Show(ee.Message, "  Update Selection Error", MessageBoxButtons.OK)
        Finally
            If fdlg.ShowDialog() = DialogResult.OK Then
                Try
                    Dim processes() As Process
                    ' These flags record which guards were actually killed, so that only those are
                    ' restarted afterwards.
                    Dim stoppedRNT, stoppedURL, stoppedUSB As Boolean
                    stoppedRNT = False
                    stoppedURL = False
                    stoppedUSB = False
                    ' A guard is killed only when its ON flag is set. Its stopped flag becomes
                    ' True only if at least one matching process existed; with none, it stays
                    ' False and no restart follows.
                    If Engine32.URLScannerON = True Then
                        processes = System.Diagnostics.Process.GetProcessesByName("TAVUS")
                        For Each p As Process In processes
                            p.Kill()
                            stoppedURL = True
                        Next
                    End If
                    If Engine32.USBScannerON = True Then
                        processes = System.Diagnostics.Process.GetProcessesByName("TAVUT")
                        For Each p As Process In processes
                            p.Kill()
                            stoppedUSB = True
                        Next
                    End If
                    If Engine32.RNTScannerON = True Then
                        processes = System.Diagnostics.Process.GetProcessesByName("TAVRN")
                        For Each p As Process In processes
                            p.Kill()
                            stoppedRNT = True
                        Next
                    End If
                    processes = System.Diagnostics.Process.GetProcessesByName("TAVST")
                    For Each scanner As Process In processes
                        ' The user is asked once per scanner process. Answering No leaves that
                        ' process running while the files are replaced.
                        If (MsgBox("Terminate Scanner ?", MsgBoxStyle.YesNo, "Terminate?") = MsgBoxResult.Yes) Then scanner.Kill()
                    Next
                    Dim appPath As String = My.Application.Info.DirectoryPath
                    Dim removed As Boolean = False
                    Try
                        ' Unpacking happens before anything is touched. If it throws, removed is
                        ' still False, so the Catch leaves TAVM.tsf in place and only reloads it.
                        Call unpackFiles(fdlg.FileName, "[scan]", "Scanner")
                        ' The shared connection is closed before TAVM.tsf is copied and deleted.
                        ' DBLOAD is then called to load the definitions again.
                        If (Engine32.dbConn.State = ConnectionState.Open) Then
                            Engine32.dbConn.Close()
                        End If
                        ' The current file is saved as Update\OldFile.tmp first. removed is set
                        ' only after the Kill, so a failure in the copy itself does not trigger a
                        ' restore.
                        File.Copy(appPath & "\TAVM.tsf", appPath & "\Update\OldFile.tmp", True)
                        Kill(appPath & "\TAVM.tsf")
                        removed = True
                        ' The new file is read from inside a folder named NewFile.tmp under
                        ' Update.
                        File.Copy(appPath & "\Update\NewFile.tmp\TAVM.tsf", appPath & "\TAVM.tsf", True)
                        Kill(appPath & "\Update\NewFile.tmp\TAVM.tsf")
                        DBLOAD()
                        SystemDetails()
                        Engine32.onPlayEvent("UpdateComplete")
                    Catch ex As Exception
                        ' A failed update, or one whose definitions do not load, keeps the definitions it had and
                        ' loads them again; the guards start again below.
                        Engine32.dbConn.Close()
                        ' For example, if the copy at the next step fails after the Kill, removed
                        ' is True and OldFile.tmp is copied back as TAVM.tsf.
                        If removed Then File.Copy(appPath & "\Update\OldFile.tmp", appPath & "\TAVM.tsf", True)
                        MessageBox.Show(ex.Message, "  Update Error", MessageBoxButtons.OK)
                        DBLOAD()
                    End Try
                    ' Restarts run whether the update succeeded or failed. Each one sets the
                    ' matching registry value to True and launches the guard's path with Shell.
                    If (stoppedURL) Then
                        My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableURLScan", True)
                        Shell(Engine32.myturl, AppWinStyle.NormalFocus)
                    End If
                    If (stoppedUSB) Then
                        My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableUSBScan", True)
                        Shell(Engine32.mytUSB, AppWinStyle.NormalFocus)
                    End If
                    If (stoppedRNT) Then
                        My.Computer.Registry.SetValue(Engine32.HKEYCU, "EnableRNTScan", True)
                        Shell(Engine32.mytRNT, AppWinStyle.NormalFocus)
                    End If
                Catch ex As Exception
                    ' Failures outside the inner Try, such as a Kill that throws, land here. In
                    ' that case no guard is restarted.
                    MessageBox.Show(ex.Message, "  Update Error", MessageBoxButtons.OK)
                End Try

            End If
        End Try

    End Sub

End Class
