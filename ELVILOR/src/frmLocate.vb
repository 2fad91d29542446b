' Lets the user choose folders and drives to scan, then starts an external scanner process with
' the chosen paths on its command line. LoadLocate and LoadUSBLocate each rebuild ListView1 and
' record which kind of scan is in progress in ScanningMode. cmdOK_Click reads that mode to pick
' the command-line switch. The Add and Delete handlers change tblLocate and then rebuild the list
' through LoadLocate. Each row keeps its path in subitem 1 and its origin ("System" or "User") in
' subitem 2; "User" rows also keep their tblLocate ID in subitem 3.
Option Explicit On

Imports System.IO
Imports OleDb
Public Class frmLocate
    ''' <summary>
    ''' Holds the row most recently added, so the loaders can append its subitems right after
    ''' creating it.
    ''' </summary>
    Private li As ListViewItem
    ''' <summary>
    ''' Index of the last row whose check box changed. Add2_Click treats 0 and -1 as no selection
    ''' and sets it back to 0 after a delete.
    ''' </summary>
    Private selID As Integer
    ''' <summary>
    ''' Set to "Customscan" or "USBscan" by the loader that last ran. If neither loader has run,
    ''' cmdOK_Click matches no case and does nothing.
    ''' </summary>
    Private ScanningMode As String
    Public Declare Function GetLogicalDrives Lib "kernel32" () As Long

    ''' <summary>
    ''' Adds the CS_DROPSHADOW class style to the window parameters, so Windows draws a shadow under
    ''' the form.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Const CS_DROPSHADOW As Integer = &H20000
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ClassStyle = cp.ClassStyle Or CS_DROPSHADOW
            Return cp
        End Get
    End Property


    ''' <summary>
    ''' Creates the toolbar icons and the OK and Cancel buttons in code. Their images come from the
    ''' Skin folder under the startup path, so a missing image file makes the Bitmap constructor
    ''' throw during load.
    ''' </summary>
    Private Sub frmLocate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        exit3 = New ELVILOR.JalbeRel.Aqua.Controls.TopControls
        Me.Controls.Add(exit3)
        exit3.Location = New System.Drawing.Point(440, 4)
        exit3.Name = "exit3"
        exit3.DetailsText = "Help"
        exit3.Size = New System.Drawing.Size(50, 20)
        exit3.TabIndex = 5
        exit3.Cursor = Cursors.Hand
        exit3.Image = New Bitmap(Application.StartupPath & "/Skin/Help.png")

        Add1 = New ELVILOR.JalbeRel.Aqua.Controls.TopControls
        Me.Controls.Add(Add1)
        Add1.Location = New System.Drawing.Point(20, 30)
        Add1.Name = "Add1"
        Add1.DetailsText = "Add"
        Add1.Size = New System.Drawing.Size(50, 16)
        Add1.TabIndex = 1
        Add1.Cursor = Cursors.Hand
        Add1.Image = New Bitmap(Application.StartupPath & "/Skin/Add.png")

        Add2 = New ELVILOR.JalbeRel.Aqua.Controls.TopControls
        Me.Controls.Add(Add2)
        Add2.Location = New System.Drawing.Point(70, 30)
        Add2.Name = "Add2"
        ' Delete stays disabled until ListView1_ItemCheck reports a change in a row's check state.
        Add2.Enabled = False
        Add2.DetailsText = "Delete"
        Add2.Size = New System.Drawing.Size(70, 16)
        Add2.TabIndex = 2
        Add2.Cursor = Cursors.Hand
        Add2.Image = New Bitmap(Application.StartupPath & "/Skin/Delete.png")

        cmdOK = New ELVILOR.JalbeRel.Aqua.Controls.Button
        Me.Controls.Add(cmdOK)
        cmdOK.Press = True
        cmdOK.BackColor = System.Drawing.Color.LightGray
        cmdOK.Location = New System.Drawing.Point(281, 295)
        cmdOK.Name = "cmdOK"
        cmdOK.Size = New System.Drawing.Size(106, 28)
        cmdOK.TabIndex = 6
        cmdOK.Text = "OK"
        cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9)
        cmdOK.Cursor = Cursors.Hand
        cmdOK.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/ok.png")

        cmdCancel = New ELVILOR.JalbeRel.Aqua.Controls.Button
        Me.Controls.Add(cmdCancel)
        cmdCancel.Press = True
        cmdCancel.BackColor = System.Drawing.Color.LightGray
        cmdCancel.Location = New System.Drawing.Point(392, 295)
        cmdCancel.Name = "cmdCancel"
        cmdCancel.Size = New System.Drawing.Size(106, 28)
        cmdCancel.TabIndex = 7
        cmdCancel.Text = "Cancel"
        cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9)
        cmdCancel.Cursor = Cursors.Hand
        cmdCancel.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/Cancel.png")


        ToolTip1.SetToolTip(exit3, "Help")
        ToolTip1.SetToolTip(Add1, "Add")
        ToolTip1.SetToolTip(Add2, "Delete")
        ToolTip1.SetToolTip(cmdOK, "OK")
        ToolTip1.SetToolTip(cmdCancel, "Cancel")


    End Sub

    ''' <summary>
    ''' Rebuilds the list in a fixed order: the three special folders, then every ready drive, then
    ''' the saved user paths from ReadUserList. The form is shown only at the end. Any exception
    ''' goes to a message box, and the form is not shown.
    ''' </summary>
    Sub LoadLocate()
        Try
            ListView1.Items.Clear()
            mTAV.DBLOAD()
            Me.Text = "Custom scan"
            ScanningMode = "Customscan"
            ' Image index 0 is the folder icon. The "System" tag in subitem 2 keeps Add2_Click
            ' from deleting these rows.
            li = ListView1.Items.Add(" My Documents", 0)
            li.SubItems.Add(My.Computer.FileSystem.SpecialDirectories.MyDocuments)
            li.SubItems.Add("System")
            li = ListView1.Items.Add(" Desktop", 0)
            li.SubItems.Add(My.Computer.FileSystem.SpecialDirectories.Desktop)
            li.SubItems.Add("System")
            li = ListView1.Items.Add(" Program Files", 0)
            li.SubItems.Add(My.Computer.FileSystem.SpecialDirectories.ProgramFiles)
            li.SubItems.Add("System")

            ' Each entry is a drive root such as "C:\". A fixed drive labelled DATA at D:\ becomes
            ' " DATA (D:\)" with image 3. Without a label it becomes " Local Disk (D:\)".
            Dim drives As String() = Directory.GetLogicalDrives()
            Dim item As String
            For Each item In drives

                Dim info As New DriveInfo(item)

                ' Drives that are not ready, such as an empty optical drive, are skipped before
                ' VolumeLabel is read, because reading it on such a drive throws. Icon indexes by
                ' type are CDRom 5, Fixed 3, Network 2, NoRootDirectory 8, Ram 7, Removable 4 and
                ' Unknown 6.
                If info.IsReady = True Then
                    If info.DriveType = DriveType.CDRom Then
                        If info.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" CD Rom (" & item & ")", 5)
                            li.SubItems.Add(item)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " & info.VolumeLabel & " (" & item & ")", 5)
                            li.SubItems.Add(item)
                            li.SubItems.Add("System")
                        End If

                    ElseIf info.DriveType = DriveType.Fixed Then
                        If info.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" Local Disk (" & item & ")", 3)
                            li.SubItems.Add(item)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " & info.VolumeLabel & " (" & item & ")", 3)
                            li.SubItems.Add(item)
                            li.SubItems.Add("System")
                        End If

                    ElseIf info.DriveType = DriveType.Network Then
                        If info.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" Network (" & item & ")", 2)
                            li.SubItems.Add(item)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " & info.VolumeLabel & " (" & item & ")", 2)
                            li.SubItems.Add(item)
                            li.SubItems.Add("System")
                        End If

                    ElseIf info.DriveType = DriveType.NoRootDirectory Then
                        If info.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" No Root Directory (" & item & ")", 8)
                            li.SubItems.Add(item)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " & info.VolumeLabel & " (" & item & ")", 8)
                            li.SubItems.Add(item)
                            li.SubItems.Add("System")
                        End If
                    ElseIf info.DriveType = DriveType.Ram Then
                        If info.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" Ram (" & item & ")", 7)
                            li.SubItems.Add(item)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " & info.VolumeLabel & " (" & item & ")", 7)
                            li.SubItems.Add(item)
                            li.SubItems.Add("System")
                        End If
                    ElseIf info.DriveType = DriveType.Removable Then
                        If info.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" Removable (" & item & ")", 4)
                            li.SubItems.Add(item)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " & info.VolumeLabel & " (" & item & ")", 4)
                            li.SubItems.Add(item)
                            li.SubItems.Add("System")
                        End If
                    ElseIf info.DriveType = DriveType.Unknown Then
                        If info.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" Unknown (" & item & ")", 6)
                            li.SubItems.Add(item)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " & info.VolumeLabel & " (" & item & ")", 6)
                            li.SubItems.Add(item)
                            li.SubItems.Add("System")
                        End If

                    End If
                End If
                ' Pumps pending window messages between drive probes so the form keeps responding
                ' while slow drives are queried.
                System.Windows.Forms.Application.DoEvents()
            Next

            ReadUserList()
            Me.Show()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Lists only Removable and Unknown drives. It adds no special folders and no saved user paths.
    ''' There is no Try block here, so an exception from a drive probe goes back to the caller.
    ''' </summary>
    Sub LoadUSBLocate()
        ListView1.Items.Clear()
        mTAV.DBLOAD()
        Me.Text = "USB scan"
        ScanningMode = "USBscan"

        Dim drives As String() = Directory.GetLogicalDrives()
        Dim item As String
        For Each item In drives
            Dim info As New DriveInfo(item)
            If info.IsReady = True Then
                ' These empty branches are there only to leave every other drive type out of a USB
                ' scan.
                If info.DriveType = DriveType.CDRom Then
                    'USB SCAN NO CDROM
                ElseIf info.DriveType = DriveType.Fixed Then
                    'USB SCAN NO HARD DISK
                ElseIf info.DriveType = DriveType.Network Then
                    'USB SCAN NO NETWORK
                ElseIf info.DriveType = DriveType.NoRootDirectory Then
                    'USB SCAN NO ROOT
                ElseIf info.DriveType = DriveType.Ram Then
                    'USB SCAN NO RAM DRIVE
                ElseIf info.DriveType = DriveType.Removable Then
                    If info.VolumeLabel = "" Then
                        li = ListView1.Items.Add(" Removable (" & item & ")", 4)
                        li.SubItems.Add(item)
                        li.SubItems.Add("System")
                    Else
                        li = ListView1.Items.Add(" " & info.VolumeLabel & " (" & item & ")", 4)
                        li.SubItems.Add(item)
                        li.SubItems.Add("System")
                    End If
                ElseIf info.DriveType = DriveType.Unknown Then
                    If info.VolumeLabel = "" Then
                        li = ListView1.Items.Add(" Unknown (" & item & ")", 6)
                        li.SubItems.Add(item)
                        li.SubItems.Add("System")
                    Else
                        li = ListView1.Items.Add(" " & info.VolumeLabel & " (" & item & ")", 6)
                        li.SubItems.Add(item)
                        li.SubItems.Add("System")
                    End If

                End If
            End If
            System.Windows.Forms.Application.DoEvents()
        Next
        Me.Show()
    End Sub

    ''' <summary>
    ''' An empty SelectedPath, as when the dialog is cancelled, ends the handler before any database
    ''' work. After the insert, the whole list is rebuilt through LoadLocate, which also sets the
    ''' mode to Customscan.
    ''' </summary>
    Private Sub Add1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Add1.Click
        Dim fo As New FolderBrowserDialog
        fo.ShowDialog()
        If fo.SelectedPath = "" Then Exit Sub
        Try
            ' OleDb binds ? placeholders by position, so the order in which parameters are added
            ' matters, not the "@Path" name.
            Dim tSQL As String = "INSERT INTO tblLocate (Path) VALUES (?)"
            Dim frontCmd As New OleDbCommand(tSQL, mTAV.Engine32.CuConn)
            frontCmd.Parameters.AddWithValue("@Path", fo.SelectedPath)
            frontCmd.ExecuteNonQuery()
            frontCmd.Dispose()
            ' Blocks the UI thread for half a second before the list is rebuilt.
            System.Threading.Thread.Sleep(500)
            LoadLocate()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Only rows tagged "User" lead to a delete, using the tblLocate ID kept in subitem 3. For a
    ''' "System" row, the button is simply disabled again.
    ''' </summary>
    Private Sub Add2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Add2.Click
        If selID = 0 Or selID = -1 Then Exit Sub
        If ListView1.Items(selID).SubItems(2).Text = "User" Then
            Dim tSQL1 As String = "DELETE FROM tblLocate WHERE(id= ?)"
            Dim removeCMD As New OleDbCommand(tSQL1, mTAV.Engine32.CuConn)
            ' CInt throws if subitem 3 is not numeric. No Try block surrounds this code.
            removeCMD.Parameters.AddWithValue("@id", CInt(ListView1.Items(selID).SubItems(3).Text))
            removeCMD.ExecuteNonQuery()
            removeCMD.Dispose()
            Add2.Enabled = False
            selID = 0
            System.Threading.Thread.Sleep(500)
            LoadLocate()
        Else
            Add2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Joins the paths of checked rows, each with a "|" in front. For example, checking C:\ and
    ''' D:\Docs gives "|C:\|D:\Docs". In custom mode this produces the command line myt &amp; "
    ''' /cussc|C:\|D:\Docs".
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim Index1 As Integer
        Dim scanList As String
        For Index1 = 0 To ListView1.Items.Count - 1
            ' scanList starts as Nothing. VB concatenation treats Nothing as an empty string, so
            ' the first checked path simply gets a leading "|".
            If ListView1.Items.Item(Index1).Checked = True Then scanList = scanList & "|" & ListView1.Items.Item(Index1).SubItems(1).Text
        Next

        Select Case ScanningMode
            Case "Customscan"
                If Trim(scanList) <> "" Then
                    ' With Wait set to False, Shell returns as soon as the process starts, and the
                    ' form then closes.
                    Shell(mTAV.Engine32.myt & " /cussc" & scanList, AppWinStyle.NormalFocus, False)
                    Me.Close()
                Else
                    ' Trim of an unset list gives "", so pressing OK with nothing checked lands
                    ' here instead of starting a scan.
                    MsgBox("Select items on list", vbInformation, My.Application.Info.Title)
                End If

            Case "USBscan"
                If Trim(scanList) <> "" Then
                    Shell(mTAV.Engine32.myt & " /usbsc" & scanList, AppWinStyle.NormalFocus, False)
                    Me.Close()
                Else
                    MsgBox("Select items on list", vbInformation, My.Application.Info.Title)
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Loads every tblLocate row into a DataSet and appends one "User" row per record, using the
    ''' Path and ID columns. CStr throws on a DBNull field. The catch block then reports the error,
    ''' and the remaining records are not added.
    ''' </summary>
    Sub ReadUserList()
        Try
            Dim frontCmd As New OleDbCommand
            Dim da As New OleDbDataAdapter
            Dim ds As New DataSet
            Dim tSQL As String = "SELECT * FROM tblLocate;"
            frontCmd.CommandText = tSQL
            frontCmd.Connection = mTAV.Engine32.CuConn
            da.SelectCommand = frontCmd
            ds.Clear()
            da.Fill(ds)

            If ds.Tables(0).Rows.Count > 0 Then
                Dim itm As DataRow
                For Each itm In ds.Tables(0).Rows

                    ' The leading space matches the padding used for the system rows. Subitem 1
                    ' repeats the path so that cmdOK_Click reads it the same way for every row.
                    li = ListView1.Items.Add(" " & mTAV.NotNull(CStr(itm("Path"))), 0)
                    li.SubItems.Add(mTAV.NotNull(CStr(itm("Path"))))
                    li.SubItems.Add("User")
                    li.SubItems.Add(mTAV.NotNull(CStr(itm("ID"))))

                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' ItemCheck fires before the new check state is applied, both when checking and when
    ''' unchecking. Either way the row becomes the Delete target and the Delete button is enabled.
    ''' </summary>
    Private Sub ListView1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListView1.ItemCheck

        selID = e.Index
        Add2.Enabled = True
    End Sub

    ''' <summary>
    ''' The Help icon hands off to Engine32.HelpSupp.
    ''' </summary>
    Private Sub exit3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exit3.Click
        mTAV.Engine32.HelpSupp()
    End Sub


End Class
