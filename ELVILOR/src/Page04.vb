Imports Microsoft.Win32
Imports System.IO
''' <summary>
''' Settings page that mirrors values under mTAV.Engine32.HKEYCU into checkboxes and check lists,
''' writes each change straight back to the registry, and installs update packages chosen from disk.
''' </summary>
Public Class Page04

    ''' <summary>
    ''' ListView1_ItemChecked writes to the registry only while this flag is True and sets it back
    ''' to False after one write, so checks made by SettingLoad while it is False never rewrite
    ''' URLBrowsers; userClick2 plays the same part for ListView2 and UnpackFormats.
    ''' </summary>
    Private userClick As Boolean = False
    Private userClick2 As Boolean = False

    ''' <summary>
    ''' Builds the two image buttons at run time in Panel5, then fills every control from the
    ''' registry; a missing image file under Skin makes the Bitmap constructor throw and stops the
    ''' load before SettingLoad runs.
    ''' </summary>
    Private Sub Page04_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Update1 = New ELVILOR.JalbeRel.Aqua.Controls.TopControls
        Panel5.Controls.Add(Update1)
        Update1.Location = New Point(50, 40)
        Update1.Name = "Update1"
        Update1.Size = New System.Drawing.Size(100, 30)
        Update1.TabIndex = 2
        Update1.Cursor = Cursors.Hand
        Update1.Image = New Bitmap(Application.StartupPath & "/Skin/live.png")
        Update1.IconSize = New Size(100, 30)
        Update1.Refresh()

        Update2 = New ELVILOR.JalbeRel.Aqua.Controls.TopControls
        Panel5.Controls.Add(Update2)
        Update2.Location = New Point(160, 40)
        Update2.Name = "Update2"
        Update2.Size = New System.Drawing.Size(100, 30)
        Update2.TabIndex = 2
        Update2.Cursor = Cursors.Hand
        Update2.Image = New Bitmap(Application.StartupPath & "/Skin/manual.png")
        Update2.IconSize = New Size(100, 30)
        Update2.Refresh()

        SettingLoad()

    End Sub
    ''' <summary>
    ''' Runs on Load and on every VisibleChanged. It refreshes the Engine32 fields from the registry
    ''' first, because every later step reads those fields. Setting a checkbox to a new value raises
    ''' its CheckedChanged handler, which writes the same value back and, for ch4, ch8 and ch9, may
    ''' start a process.
    ''' </summary>
    Public Sub SettingLoad()
        mTAV.Engine32.ReadRegistrys()

        ''''URL Browser Load
        Dim myitems As ListViewItem = New ListViewItem
        Dim mystr As String = ""
        Dim myArray() As String ' Define a string array (括弧は何も書かない)
        Dim i As Short
        ' Both lists are rebuilt from scratch on each call, so clearing them first keeps repeated
        ' shows from adding duplicate rows.
        ListView1.Items.Clear()
        ListView2.Items.Clear()


        ' Registry.GetValue returns the default "" when the value is absent and Nothing when the
        ' key is absent, and both compare equal to "", so a browser row is added only when its App
        ' Paths key has a non-empty default value.
        If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\IEXPLORE.exe", "", "") <> "" Then
            ' The second argument is the image index; SubItems(1) holds the name that is stored in
            ' URLBrowsers and matched against it further down.
            myitems = ListView1.Items.Add("Explorer", 0)
            myitems.SubItems.Add("Explorer")
        End If
        If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\firefox.exe", "", "") <> "" Then
            myitems = ListView1.Items.Add("Firefox", 1)
            myitems.SubItems.Add("Firefox")
        End If
        If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\chrome.exe", "", "") <> "" Then
            myitems = ListView1.Items.Add("Chrome", 2)
            myitems.SubItems.Add("Chrome")
        End If

        '-----------Unpack Settings Plane ------------------

        mTAV.Engine32.UnpackFormats = My.Computer.Registry.GetValue(mTAV.Engine32.HKEYCU, "UnpackFormats", "")

        ' Rows are always added in this fixed order; SubItems(1), the extension, is what
        ' UnpackFormats stores and what the check-matching loop compares, while the padded first
        ' column is only display text.
        myitems = ListView2.Items.Add("ZIP  ", 0)
        myitems.SubItems.Add(".zip")

        myitems = ListView2.Items.Add("RAR  ", 1)
        myitems.SubItems.Add(".rar")

        myitems = ListView2.Items.Add("LZH  ", 0)
        myitems.SubItems.Add(".lzh")

        myitems = ListView2.Items.Add("LZA  ", 0)
        myitems.SubItems.Add(".lza")

        myitems = ListView2.Items.Add("CAB  ", 4)
        myitems.SubItems.Add(".cab")

        myitems = ListView2.Items.Add("GZIP", 0)
        myitems.SubItems.Add(".gzip")

        myitems = ListView2.Items.Add("tar  ", 0)
        myitems.SubItems.Add(".tar")

        myitems = ListView2.Items.Add("ARJ  ", 0)
        myitems.SubItems.Add(".arj")

        myitems = ListView2.Items.Add("WIM  ", 0)
        myitems.SubItems.Add(".wim")

        myitems = ListView2.Items.Add("7Z   ", 2)
        myitems.SubItems.Add(".7z")

        myitems = ListView2.Items.Add("EXE  ", 5)
        myitems.SubItems.Add(".exe")

        myitems = ListView2.Items.Add("ISO  ", 0)
        myitems.SubItems.Add(".iso")

        myitems = ListView2.Items.Add("NRG  ", 0)
        myitems.SubItems.Add(".nrg")

        myitems = ListView2.Items.Add("DAA  ", 0)
        myitems.SubItems.Add(".daa")

        myitems = ListView2.Items.Add("ACE  ", 0)
        myitems.SubItems.Add(".ace")

        myitems = ListView2.Items.Add("BZA  ", 0)
        myitems.SubItems.Add(".bz2")

        myitems = ListView2.Items.Add("GZ   ", 0)
        myitems.SubItems.Add(".gz")

        myitems = ListView2.Items.Add("UUE  ", 0)
        myitems.SubItems.Add(".uue")

            ' These values come from the ReadRegistrys call at the top of this method.
            ch1.Checked = mTAV.Engine32.AutomaticallyStart
            ch2.Checked = mTAV.Engine32.EnableSound
            ch3.Checked = mTAV.Engine32.EnableUnpack
            ' UnpackFormats holds extensions joined by "|"; for ".zip|.7z" the split gives two
            ' entries, and the inner loop checks the .zip and .7z rows. Entries with no matching
            ' row are skipped.
            If mTAV.Engine32.UnpackFormats <> "" Then

                mystr = mTAV.Engine32.UnpackFormats & ""
                ' A limit of -1 means the string is split at every "|"; CompareMethod.Text only
                ' affects how the delimiter is matched.
                myArray = Split(mystr, "|", -1, CompareMethod.Text) ' Split the string up, into the 
                For i = 0 To UBound(myArray) ' Loop through the string array
                    For j As Integer = 0 To ListView2.Items.Count - 1
                        If ListView2.Items(j).SubItems(1).Text = myArray(i) Then
                            ListView2.Items(j).Checked = True
                        End If
                    Next
                Next
            End If

        ch4.Checked = mTAV.Engine32.EnableRNTScan
        ch5.Checked = mTAV.Engine32.AutoPlugScan
        ch6.Checked = mTAV.Engine32.AutoINFRemove
        ch7.Checked = mTAV.Engine32.AutoExplore
        ch8.Checked = mTAV.Engine32.EnableURLScan
            ch9.Checked = mTAV.Engine32.EnableUSBScan

        ' Same matching as for formats: "Firefox|Chrome" checks each row whose SubItems(1) equals
        ' one of those names, and names with no row, for example a browser whose App Paths key is
        ' absent, are ignored.
        If mTAV.Engine32.URLBrowsers <> "" Then
            mystr = ""
            mystr = mTAV.Engine32.URLBrowsers & ""

            myArray = Split(mystr, "|", -1, CompareMethod.Text) ' Split the string up, into the
            For i = 0 To UBound(myArray)
                For j As Integer = 0 To ListView1.Items.Count - 1
                    If ListView1.Items(j).SubItems(1).Text = myArray(i) Then
                        ListView1.Items(j).Checked = True
                    End If
                Next
            Next
        End If

            ' ListView3 must already hold at least four rows, ordered Rename, Delete, Create,
            ' Change, because they are addressed by index here. Each Checked assignment that
            ' changes a row raises ListView3_ItemChecked, which writes at once with no click flag.
            ch10.Checked = mTAV.Engine32.SBehvoerOK
            ListView3.Visible = mTAV.Engine32.SBehvoerOK
            ListView3.Items(1).Checked = mTAV.Engine32.SBehDelete
            ListView3.Items(0).Checked = mTAV.Engine32.SBehRename
            ListView3.Items(2).Checked = mTAV.Engine32.SBehCreate
            ListView3.Items(3).Checked = mTAV.Engine32.SBehChange
    End Sub

    ''' <summary>
    ''' Each checkbox handler follows the same order: write the new value, then ReadRegistrys, so
    ''' the Engine32 fields match the registry before anything reads them.
    ''' </summary>
    Private Sub ch1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch1.CheckedChanged
        My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "AutomaticallyStart", ch1.Checked)
        mTAV.Engine32.ReadRegistrys()
    End Sub

    Private Sub ch2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch2.CheckedChanged
        My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "EnableSound", ch2.Checked)
        mTAV.Engine32.ReadRegistrys()
    End Sub

    Private Sub ch3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch3.CheckedChanged
        My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "EnableUnpack", ch3.Checked)
        mTAV.Engine32.ReadRegistrys()
        ' The format list is shown only while unpacking is on.
        ListView2.Visible = ch3.Checked
    End Sub
    Private Sub ch4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch4.CheckedChanged
        My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "EnableRNTScan", ch4.Checked)
        mTAV.Engine32.ReadRegistrys()
        ' Starts the process only when the setting is on and Engine32 does not already mark it as
        ' running. Setting RNTScannerON afterwards stops repeated toggles from starting a second
        ' copy. Unchecking the box changes only the registry value.
        If mTAV.Engine32.RNTScannerON = False And mTAV.Engine32.EnableRNTScan = True Then
            My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "EnableRNTScan", True)
            Shell(mTAV.Engine32.mytRNT, AppWinStyle.NormalFocus)
            mTAV.Engine32.RNTScannerON = True
        End If
    End Sub
    Private Sub ch5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch5.CheckedChanged
        My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "AutoPlugScan", ch5.Checked)
        mTAV.Engine32.ReadRegistrys()
    End Sub

    Private Sub ch6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch6.CheckedChanged
        My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "AutoINFRemove", ch6.Checked)
        mTAV.Engine32.ReadRegistrys()
    End Sub

    Private Sub ch7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch7.CheckedChanged
        My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "AutoExplore", ch7.Checked)
        mTAV.Engine32.ReadRegistrys()
    End Sub

    Private Sub ch8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch8.CheckedChanged
        My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "EnableURLScan", ch8.Checked)
        mTAV.Engine32.ReadRegistrys()

        ' The list follows the value read back from the registry rather than ch8 directly, which
        ' is the same after the write above.
        ListView1.Visible = mTAV.Engine32.EnableURLScan
        If mTAV.Engine32.URLScannerON = False And mTAV.Engine32.EnableURLScan = True Then
            My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "EnableURLScan", True)
            Shell(mTAV.Engine32.myturl, AppWinStyle.NormalFocus)
            mTAV.Engine32.URLScannerON = True
        End If

    End Sub

    ''' <summary>
    ''' The whole UnpackFormats value is rebuilt from every checked row in list order, not only from
    ''' the row that changed; with .zip and .rar checked the stored value becomes ".zip|.rar", and
    ''' with none checked it becomes "".
    ''' </summary>
    Private Sub ListView2_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView2.ItemChecked

        If userClick2 = True Then
            Dim mystr As String = ""
            Dim i As Integer

            ' The value is blanked first and then overwritten with the rebuilt string below.
            My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "UnpackFormats", "")

            With ListView2
                For i = 0 To .Items.Count - 1
                    If .Items(i).Checked Then

                        If mystr = "" Then
                            mystr = .Items(i).SubItems(1).Text

                        Else
                            mystr = mystr & "|" & .Items(i).SubItems(1).Text
                        End If
                    End If
                Next
            End With

            My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "UnpackFormats", mystr)
            ' Clearing the flag means only the first ItemChecked after a mouse click writes; later
            ' events wait for another click.
            userClick2 = False
        End If
    End Sub

    ''' <summary>
    ''' Same rebuild as for ListView2, writing URLBrowsers from SubItems(1) of each checked browser
    ''' row, for example "Explorer|Chrome".
    ''' </summary>
    Private Sub ListView1_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView1.ItemChecked
        If userClick = True Then
            Dim i As Integer

            My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "URLBrowsers", "")
            Dim mystr As String = ""
            With ListView1
                For i = 0 To .Items.Count - 1
                    If .Items(i).Checked Then
                        If mystr = "" Then
                            mystr = .Items(i).SubItems(1).Text
                        Else
                            mystr = mystr & "|" & .Items(i).SubItems(1).Text
                        End If
                    End If
                Next
            End With
            My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "URLBrowsers", mystr)
            userClick = False
        End If

    End Sub

    ''' <summary>
    ''' Same launch rule as ch4 and ch8, using USBScannerON and mytUSB.
    ''' </summary>
    Private Sub ch9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch9.CheckedChanged
        My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "EnableUSBScan", ch9.Checked)
        mTAV.Engine32.ReadRegistrys()
        If mTAV.Engine32.USBScannerON = False And mTAV.Engine32.EnableUSBScan = True Then
            My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "EnableUSBScan", True)
            Shell(mTAV.Engine32.mytUSB, AppWinStyle.NormalFocus)
            mTAV.Engine32.USBScannerON = True
        End If
    End Sub

    ''' <summary>
    ''' VisibleChanged fires on both showing and hiding, so the page reloads from the registry each
    ''' time either happens.
    ''' </summary>
    Private Sub Page04_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        SettingLoad()
    End Sub

    Private Sub ListView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseClick
        userClick = True
    End Sub

    Private Sub ListView2_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView2.MouseClick
        userClick2 = True
    End Sub

    Friend WithEvents Donate1 As JalbeRel.Aqua.Controls.TopControls
    Friend WithEvents Update1 As JalbeRel.Aqua.Controls.TopControls
    Friend WithEvents Update2 As JalbeRel.Aqua.Controls.TopControls
    ''' <summary>
    ''' Update1 hands off to Engine32.VisiteNow; Update2 runs the manual file update below.
    ''' </summary>
    Private Sub Update1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Update1.Click
        mTAV.Engine32.VisiteNow()
    End Sub

    Private Sub Update2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Update2.Click
        FindUpdate()
    End Sub
    ''' <summary>
    ''' Dialog setup is in the Try and ShowDialog in the Finally, so the dialog is still shown if
    ''' setup throws. After OK, matching processes are killed and remembered, TAVM.tsf is replaced
    ''' with a backup kept, the data and details are reloaded, and only the processes this call
    ''' killed are started again.
    ''' </summary>
    Public Sub FindUpdate()
        Dim ofd As New OpenFileDialog()
 
            Try

                Dim strFilter As String = "Update Files (*.tup)|*.tup;|All Files (*.*)|*.*;"
                'Lets set some properties (that work like the Form properties window).
                ofd.Title = "Select the Update File."
                ofd.Multiselect = False
                ofd.Filter = strFilter
                ofd.FilterIndex = 1
            Catch ex As Exception
                MessageBox.Show(ex.Message, "  Update Selection Error", MessageBoxButtons.OK)
            Finally

                If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Try
                        Dim stoppedURL As Boolean = False
                        Dim stoppedUSB As Boolean = False
                        Dim stoppedRNT As Boolean = False

                        ' A stopped flag turns True only if at least one process with that name
                        ' existed and was killed. A flag marked on with no such process running is
                        ' not restarted later.
                        If mTAV.Engine32.URLScannerON = True Then
                            Dim processes As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName("TAVUS")
                            For Each p As Process In processes
                                p.Kill()
                                stoppedURL = True
                            Next
                        End If

                        If mTAV.Engine32.USBScannerON = True Then
                            Dim processes As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName("TAVUT")
                            For Each p As Process In processes
                                p.Kill()
                                stoppedUSB = True
                            Next
                        End If

                        If mTAV.Engine32.RNTScannerON = True Then
                            Dim processes As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName("TAVRN")
                            For Each p As Process In processes
                                p.Kill()
                                stoppedRNT = True
                            Next
                        End If

                        Dim scanners As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName("TAVST")
                        For Each scanner As Process In scanners
                            ' The user is asked once for each running process with this name, and
                            ' only the ones confirmed are killed.
                            If MsgBox("Terminate Scanner ?", MsgBoxStyle.YesNo, "Terminate?") = MsgBoxResult.Yes Then
                                scanner.Kill()
                            End If
                        Next
                        Dim appPath As [String] = My.Application.Info.DirectoryPath
                        Dim removed As Boolean = False
                        Try
                            ' The copy further down expects this call to leave the new TAVM.tsf at
                            ' Update\NewFile.tmp\TAVM.tsf. If that file is missing, the copy
                            ' throws and the Catch below runs.
                            Call ZipUnzipCode.unpackFiles(ofd.FileName, "[scan]", "Scanner")
                            ' The connection is closed before TAVM.tsf is copied and deleted, and
                            ' DBLOAD runs only after the new file is in place.
                            If mTAV.Engine32.dbConn.State = ConnectionState.Open Then
                                mTAV.Engine32.dbConn.Close()
                            End If
                            ' The backup overwrites any earlier OldFile.tmp. removed is set only
                            ' after the original is deleted, so the Catch restores the backup only
                            ' when there is something to restore.
                            System.IO.File.Copy(appPath & "\TAVM.tsf", appPath & "\Update\OldFile.tmp", True)
                            Kill(appPath & "\TAVM.tsf")
                            removed = True
                            System.IO.File.Copy(appPath & "\Update\NewFile.tmp\TAVM.tsf", appPath & "\TAVM.tsf", True)
                            Kill(appPath & "\Update\NewFile.tmp\TAVM.tsf")

                            ' These three calls run only when the file swap succeeded; any
                            ' exception from them also falls into the Catch below.
                            mTAV.DBLOAD()
                            mTAV.SystemDetails()
                            mTAV.Engine32.onPlayEvent("UpdateComplete")
                        Catch ex As Exception
                            ' A failed update, or one whose definitions do not load, keeps the definitions it had and
                            ' loads them again; the guards start again below.
                            mTAV.Engine32.dbConn.Close()
                            If removed Then File.Copy(appPath & "\Update\OldFile.tmp", appPath & "\TAVM.tsf", True)
                            MessageBox.Show(ex.Message, "  Update Error", MessageBoxButtons.OK)
                            mTAV.DBLOAD()
                        End Try

                        ' The restarts run after both success and failure of the inner Try, so
                        ' stopped processes are started again either way.
                        If stoppedURL = True Then
                            My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "EnableURLScan", True)
                            Shell(mTAV.Engine32.myturl, AppWinStyle.NormalFocus)
                        End If
                        If stoppedUSB = True Then
                            My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "EnableUSBScan", True)
                            Shell(mTAV.Engine32.mytUSB, AppWinStyle.NormalFocus)
                        End If
                        If stoppedRNT = True Then
                            My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "EnableRNTScan", True)
                            Shell(mTAV.Engine32.mytRNT, AppWinStyle.NormalFocus)
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "  Update Error", MessageBoxButtons.OK)
                    End Try
                End If
            End Try
    End Sub

    ''' <summary>
    ''' This handler does not call ReadRegistrys, so Engine32.SBehvoerOK keeps its old value until
    ''' the next SettingLoad or another handler refreshes it.
    ''' </summary>
    Private Sub ch10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch10.CheckedChanged
        ListView3.Visible = ch10.Checked
        My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "SBehvoerOK", ch10.Checked)
    End Sub
    ''' <summary>
    ''' The registry value is chosen from the row text, not its index, so the row texts must be
    ''' exactly these four words; any other text writes nothing.
    ''' </summary>
    Private Sub ListView3_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView3.ItemChecked
        Select Case e.Item.Text

            Case "Create"
                My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "SBehCreate", e.Item.Checked)
            Case "Change"
                My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "SBehChange", e.Item.Checked)
            Case "Delete"
                My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "SBehDelete", e.Item.Checked)
            Case "Rename"
                My.Computer.Registry.SetValue(mTAV.Engine32.HKEYCU, "SBehRename", e.Item.Checked)

        End Select
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub
End Class
