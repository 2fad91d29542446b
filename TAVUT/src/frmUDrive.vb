''' <summary>
''' Watches for removable drives and records each newly seen volume serial in the tblUSB table of
''' the database opened through Engine32. For each drive it then deletes the drive's autorun.inf,
''' shows an alert or launches the scanner. On load the form hides itself, then ReaddDri prunes
''' table rows whose serial is no longer plugged in, and addDri registers drives not yet listed;
''' addDri first rebuilds the in-memory Disk table from WMI through FindNewDisks. The tmCountDisk
''' timer compares NowCount with LastDiskCount: equal counts trigger a fresh count of ready drives,
''' unequal ones a full ReaddDri pass. Floppy letters A: and B: are skipped when counting and
''' pruning.
''' </summary>
Public Class frmUDrive
    ''' <summary>
    ''' In-memory "Disk" table joining drive letter, partition, serial, physical device, caption and
    ''' bus type; its columns are addressed by index 0 to 5 in that order throughout the form.
    ''' </summary>
    Dim DeviceDataSet As New DataSet("Device")
    ''' <summary>
    ''' Local machine name, used to build every WMI moniker in the form.
    ''' </summary>
    Dim strComputer As String = SystemInformation.ComputerName
    Friend WithEvents Engine32 As TEngine.cEngine32
    Dim uSQL As String
    ''' <summary>
    ''' The u-prefixed command, adapter and dataset serve the full-table read behind inserts and the
    ''' DELETE in ReaddDri; the unprefixed trio below serves serial lookups and the table scan.
    ''' </summary>
    Dim ucmd As New OleDb.OleDbCommand
    Dim uadp As New OleDb.OleDbDataAdapter
    Dim udts As New DataSet
    Dim hSQL As String
    Dim cmd As New OleDb.OleDbCommand
    Dim adp As New OleDb.OleDbDataAdapter
    Dim dts As New DataSet
    ''' <summary>
    ''' Removable drives with a serial seen by the latest count. The timer compares it with
    ''' LastDiskCount, which FirstLoadCount sets to the same value, so the two differ only after a
    ''' drive appears or disappears.
    ''' </summary>
    Dim NowCount As Integer
    Dim LastDiskCount As Integer
    Dim AlertWindow As frmAlertWindow

    Sub DBLOAD()
        ' Settings are reloaded only when the registry value named by Engine32.OSName under
        ' Engine32.HKEYCU is non-empty.
        If My.Computer.Registry.GetValue(Engine32.HKEYCU, Engine32.OSName, "") = "" Then Exit Sub
        Engine32.ReadRegistrys()
    End Sub
    Private Sub frmUDrive_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Engine32 = New TEngine.cEngine32
        ' The Disk table must exist before addDri, which runs inside ReaddDri and fills the table
        ' through FindNewDisks.
        CreatDeviceDataset()
        TimeDelay(100)
        Me.Hide()
        DBLOAD()
        TimeDelay(100)
        ReaddDri()
        TimeDelay(100)
        ' ReaddDri already ends with addDri, so a second registration pass runs here and
        ' reprocesses every plugged drive.
        addDri()
    End Sub
    ''' <summary>
    ''' Order matters: rows are created by partition first, then given a device ID, and that ID is
    ''' the key for the caption and bus type lookup.
    ''' </summary>
    Public Sub FindNewDisks()
        FirstLoadCount()
        TimeDelay(100)
        FindDisknPartition()
        TimeDelay(100)
        FindDeviceID()
        TimeDelay(100)
        FindManufacturer()
        TimeDelay(100)
    End Sub
    ''' <summary>
    ''' Every column is a string, and a row's later columns stay DBNull until the matching WMI
    ''' association fills them.
    ''' </summary>
    Private Sub CreatDeviceDataset()
        With DeviceDataSet.Tables.Add("Disk")
            .Columns.Add("DiskLetter", Type.GetType("System.String"))
            .Columns.Add("Partition", Type.GetType("System.String"))
            .Columns.Add("Serial", Type.GetType("System.String"))
            .Columns.Add("DeviceID", Type.GetType("System.String"))
            .Columns.Add("Manufacturer", Type.GetType("System.String"))
            .Columns.Add("Type", Type.GetType("System.String"))
        End With
    End Sub
    Private Sub FindDisknPartition()
        Dim colitems As Object
        Dim colitem As Object
        Dim DiskLetter As String
        Dim DiskPartition As DataRow
        Dim objWMIService As Object = GetObject("winmgmts:\\" & strComputer & "\root\cimv2")
        colitems = objWMIService.ExecQuery("Select * From Win32_LogicalDiskToPartition ")
        For Each colitem In colitems
            ' Dependent is a WMI object path such as Win32_LogicalDisk.DeviceID="E:"; the two
            ' characters after the first quote give "E:".
            DiskLetter = Replace(Mid(colitem.Dependent, InStr(colitem.Dependent, Chr(34)) + 1, 2), Chr(34), "")
            DiskPartition = DeviceDataSet.Tables("Disk").NewRow
            DiskPartition(0) = DiskLetter
            ' The partition ID is everything after the first quote with the quotes removed, e.g.
            ' Disk #1, Partition #0.
            DiskPartition(1) = Replace(Mid(colitem.Antecedent, InStr(colitem.Antecedent, Chr(34)) + 1), Chr(34), "")
            DiskPartition(2) = DeviceSerial(DiskLetter)
            DeviceDataSet.Tables("Disk").Rows.Add(DiskPartition)
        Next
    End Sub
    Private Sub FindDeviceID()
        Dim colitems As Object
        Dim colitem As Object
        Dim EscapedID As String
        Dim DeviceID As String
        Dim PartitionID As String
        Dim objWMIService As Object = GetObject("winmgmts:\\" & strComputer & "\root\cimv2")
        colitems = objWMIService.ExecQuery("Select * From Win32_DiskDriveToDiskPartition ")
        For Each colitem In colitems
            ' The partition ID is extracted the same way as in FindDisknPartition, so it matches
            ' column 1 of the rows created there.
            PartitionID = Replace(Mid(colitem.Dependent, InStr(colitem.Dependent, Chr(34)) + 1), Chr(34), "")
            EscapedID = Replace(Mid(colitem.Antecedent, InStr(colitem.Antecedent, Chr(34)) + 1), Chr(34), "")
            ' Object paths double their backslashes, so \\\\.\\PHYSICALDRIVE1 becomes
            ' \\.\PHYSICALDRIVE1, the form Win32_DiskDrive reports as DeviceID.
            DeviceID = Replace(EscapedID, "\\\\.\\", "\\.\")
            For i = 0 To DeviceDataSet.Tables("Disk").Rows.Count - 1
                If DeviceDataSet.Tables("Disk").Rows(i).Item(1) = PartitionID Then DeviceDataSet.Tables("Disk").Rows(i).Item(3) = DeviceID
            Next
        Next
    End Sub
    Private Sub FindManufacturer()
        Dim colitems As Object
        Dim colitem As Object
        Dim DeviceCaption As String
        Dim DeviceID As String
        Dim PnpDeviceID As String
        Dim BusType As String
        Dim objWMIService As Object
        objWMIService = GetObject("winmgmts:\\" & strComputer & "\root\cimv2")
        colitems = objWMIService.ExecQuery("Select * From win32_DiskDrive")
        For Each colitem In colitems
            DeviceCaption = colitem.Caption
            DeviceID = colitem.DeviceID
            PnpDeviceID = colitem.PNPDeviceID
            ' The bus type is the PNP ID up to its first backslash, e.g. USBSTOR\DISK&VEN_...
            ' gives USBSTOR.
            BusType = Mid(PnpDeviceID, 1, InStr(PnpDeviceID, "\") - 1)
            For i = 0 To DeviceDataSet.Tables("Disk").Rows.Count - 1
                ' Several partitions of one physical disk share a DeviceID, so each matching row
                ' gets the same caption and bus type.
                If DeviceDataSet.Tables("Disk").Rows(i).Item(3) = DeviceID Then
                    DeviceDataSet.Tables("Disk").Rows(i).Item(4) = DeviceCaption
                    DeviceDataSet.Tables("Disk").Rows(i).Item(5) = BusType
                End If
            Next
        Next
    End Sub
    Private Sub tmCountDisk_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmCountDisk.Tick
        Me.Hide()
        ' A count change seen on one tick is acted on at the next tick, because LoadAvalableCount
        ' only refreshes NowCount while ReaddDri ends in addDri, which resets both counters.
        If NowCount = LastDiskCount Then
            LoadAvalableCount()
        Else
            ReaddDri()
        End If
    End Sub
    ''' <summary>
    ''' Counts removable drives, other than A: and B:, that report a serial, and sets both counters
    ''' to that total. Any exception is swallowed, leaving the counts reached so far.
    ''' </summary>
    Sub FirstLoadCount()
        Try
            NowCount = 0
            LastDiskCount = 0
            Dim allDrives() As String
            Dim d As IO.DriveInfo
            Dim DriveLetter, serial As String
            allDrives = IO.Directory.GetLogicalDrives()
            For Each DriveLetter In allDrives
                d = New System.IO.DriveInfo(DriveLetter)
                If d.DriveType = IO.DriveType.Removable Then
                    serial = DeviceSerial(Mid(DriveLetter, 1, 2))
                    If DriveLetter <> "A:\" And DriveLetter <> "B:\" Then
                        If serial <> "" Then
                            LastDiskCount = LastDiskCount + 1
                            NowCount = NowCount + 1
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Refreshes only NowCount and also requires the drive to be ready, so a removable drive that
    ''' is present but not ready counts here but not in FirstLoadCount.
    ''' </summary>
    Sub LoadAvalableCount()
        Try
            NowCount = 0
            Dim allDrives() As String
            Dim d As IO.DriveInfo
            Dim DriveLetter, serial As String
            allDrives = IO.Directory.GetLogicalDrives()
            For Each DriveLetter In allDrives
                d = New System.IO.DriveInfo(DriveLetter)
                If d.DriveType = IO.DriveType.Removable Then
                    If d.IsReady = True Then
                        If DriveLetter <> "A:\" And DriveLetter <> "B:\" Then
                            serial = DeviceSerial(Mid(DriveLetter, 1, 2))
                            If serial <> "" Then NowCount = NowCount + 1
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A new alert window is created for each call; callers pass the drive root and device caption
    ''' joined by "|", e.g. E:\|caption.
    ''' </summary>
    Sub Masseges(ByVal str As String)
        AlertWindow = New frmAlertWindow()
        AlertWindow.Display(str)
        System.Threading.Thread.Sleep(100)
    End Sub
    Sub addDri()
        ' Any run-time error jumps to the handler and leaves the method, skipping the remaining
        ' drives and the final FirstLoadCount and CloseScanHandle calls.
        On Error GoTo 100
        Dim allDrives() As String
        Dim d As IO.DriveInfo
        Dim DriveLetter, serial As String
        Dim i As Integer
        Dim cb As OleDb.OleDbCommandBuilder
        Dim dr As DataRow
        Dim deviceName As String
        Engine32.LoadDataBase(Engine32.pw)
        DBLOAD()
        ' Refreshes the Disk table so the device caption can be found by serial below; it also
        ' resets both counters, which the loop then raises again.
        FindNewDisks()
        allDrives = IO.Directory.GetLogicalDrives()
        For Each DriveLetter In allDrives
            d = New System.IO.DriveInfo(DriveLetter)
            If d.DriveType = IO.DriveType.Removable Then
                serial = DeviceSerial(Mid(DriveLetter, 1, 2))
                If serial <> "" Then
                    If serial <> "" Then
                        LastDiskCount = LastDiskCount + 1
                        deviceName = ""
                        ' Only an elevated process reads or writes tblUSB; otherwise every plugged
                        ' drive is handled as new on every pass.
                        If IsRunningAsAdmin() Then
                            ' OleDb parameters are positional, so the "@DeviceSerial" name is only
                            ' a label for the single "?" placeholder.
                            hSQL = "SELECT * FROM tblUSB WHERE DeviceSerial=?;"
                            cmd.CommandText = hSQL
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@DeviceSerial", serial)
                            cmd.Connection = Engine32.CuConn
                            adp.SelectCommand = cmd
                            dts.Clear()
                            adp.Fill(dts)
                            ' A drive already recorded in tblUSB gets no alert, scan or autorun
                            ' handling in the elevated branch.
                            If dts.Tables(0).Rows.Count = 0 Then
                                uSQL = "SELECT * From tblUSB;"
                                ucmd.CommandText = uSQL
                                ucmd.Parameters.Clear()
                                ucmd.Connection = Engine32.CuConn
                                uadp.SelectCommand = ucmd
                                udts.Clear()
                                uadp.Fill(udts)
                                ' The command builder derives the INSERT from the full-table
                                ' SELECT, so that SELECT must return the table's primary key for
                                ' Update to succeed.
                                cb = New OleDb.OleDbCommandBuilder(uadp)
                                dr = udts.Tables(0).NewRow()
                                dr("DiskLetter") = DriveLetter
                                dr("DeviceSerial") = serial
                                For i = 0 To DeviceDataSet.Tables("Disk").Rows.Count - 1
                                    ' Serials are matched against column 2, filled by
                                    ' FindDisknPartition; when several partitions share the
                                    ' serial, the last row's caption wins.
                                    If serial = DeviceDataSet.Tables("Disk").Rows(i).Item(2) Then
                                        deviceName = DeviceDataSet.Tables("Disk").Rows(i).Item(4)
                                        dr("DeviceName") = deviceName
                                    End If
                                Next
                                dr("Scan") = False
                                ' The date is stored as a short date string in the current
                                ' culture's format.
                                dr("tDate") = Date.Now.ToShortDateString
                                udts.Tables(0).Rows.Add(dr)
                                uadp.Update(udts.GetChanges())
                                udts.AcceptChanges()
                                udts.Dispose()
                                uadp.Dispose()
                                ucmd.Dispose()
                                Engine32.ReadRegistrys()
                                ' When AutoINFRemove is set, the file is deleted here, so the
                                ' second AutorunINF call below finds nothing and returns False,
                                ' and the alert is shown.
                                If Engine32.AutoINFRemove = True Then AutorunINF(DriveLetter)
                                If Engine32.AutoPlugScan = False Then
                                    ' With plug-scan off, an existing autorun.inf is deleted
                                    ' (which itself launches a scan); when no file is found, the
                                    ' user gets an alert instead.
                                    If AutorunINF(DriveLetter) = False Then Masseges(DriveLetter & "|" & deviceName)
                                Else
                                    ' Starts the program named by Engine32.myt with "/usbsc|" and
                                    ' the drive root, e.g. /usbsc|E:\, without waiting for it.
                                    Shell(Engine32.myt & " /usbsc|" & DriveLetter, AppWinStyle.NormalFocus, False)
                                End If
                            End If
                            cmd.Dispose()
                            adp.Dispose()
                            dts.Dispose()
                        Else
                            For i = 0 To DeviceDataSet.Tables("Disk").Rows.Count - 1
                                If serial = DeviceDataSet.Tables("Disk").Rows(i).Item(2) Then
                                    deviceName = DeviceDataSet.Tables("Disk").Rows(i).Item(4)
                                End If
                            Next
                            Engine32.ReadRegistrys()
                            If Engine32.AutoINFRemove = True Then AutorunINF(DriveLetter)
                            If Engine32.AutoPlugScan = False Then
                                If AutorunINF(DriveLetter) = False Then Masseges(DriveLetter & "|" & deviceName)
                            Else
                                Shell(Engine32.myt & " /usbsc|" & DriveLetter, AppWinStyle.NormalFocus, False)
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' Resets NowCount and LastDiskCount to the same fresh total, so the timer sees no change
        ' until a drive is added or removed.
        FirstLoadCount()
        Engine32.CloseScanHandle()
        System.Threading.Thread.Sleep(100)
        Exit Sub
100:
        If Err.Number = 0 Then Exit Sub
        If Err.Number = 9 Then
        Else
        End If
    End Sub
    ''' <summary>
    ''' Expects a drive root with its trailing backslash as GetLogicalDrives returns it, so "E:\"
    ''' deletes E:\autorun.inf. Returns True only when the file existed and deletion was attempted.
    ''' </summary>
    Function AutorunINF(ByVal Drive As String) As Boolean
        If IO.File.Exists(Drive & "\autorun.inf") = True Then
            DeletePermantly(Drive & "autorun.inf", Drive)
            Return True
        End If
        Return False
    End Function
    Sub DeletePermantly(ByVal FilePath As String, ByVal Drive As String)
        On Error GoTo 100
        ' Bypasses the Recycle Bin; a cancelled or failed delete goes to the handler, and the
        ' scanner is then not started.
        My.Computer.FileSystem.DeleteFile(FilePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
        Shell(Engine32.myt & " /usbsc|" & Drive, AppWinStyle.NormalFocus, False)
        Exit Sub
100:
        If Err.Number = 0 Then Exit Sub
    End Sub
    Sub ReaddDri()
        On Error GoTo 100
        DBLOAD()
        Engine32.LoadDataBase(Engine32.pw)
        Dim allDrives() As String
        Dim dFound As IO.DriveInfo
        Dim serial, serialFound, DriveLetterFound As String
        Dim i As Integer
        Dim stillPresent As Boolean
        allDrives = IO.Directory.GetLogicalDrives()
        ' Elevated runs compare every serial stored in tblUSB against the serials of the removable
        ' drives now present.
        If IsRunningAsAdmin() Then
            hSQL = "SELECT * FROM tblUSB;"
            cmd.CommandText = hSQL
            cmd.Parameters.Clear()
            cmd.Connection = Engine32.CuConn
            adp.SelectCommand = cmd
            dts.Clear()
            adp.Fill(dts)
            If dts.Tables(0).Rows.Count > 0 Then
                For i = 0 To dts.Tables(0).Rows.Count - 1
                    serialFound = NotNull(dts.Tables(0).Rows(i).Item("DeviceSerial"))
                    stillPresent = False
                    ' A serial counts as present if any removable drive other than A: or B:
                    ' reports it.
                    For Each DriveLetterFound In allDrives
                        If DriveLetterFound <> "A:\" And DriveLetterFound <> "B:\" Then
                            dFound = New IO.DriveInfo(DriveLetterFound)
                            If dFound.DriveType = IO.DriveType.Removable Then
                                serial = DeviceSerial(Mid(DriveLetterFound, 1, 2))
                                If serial <> "" Then
                                    If serialFound = serial Then
                                        stillPresent = True
                                    End If
                                End If
                            End If
                        End If
                    Next
                    If stillPresent = False Then
                        ucmd.CommandText = "DELETE FROM tblUSB WHERE(DeviceSerial =?);"
                        ucmd.Parameters.Clear()
                        ucmd.Parameters.AddWithValue("@DeviceSerial", serialFound)
                        ucmd.Connection = Engine32.CuConn
                        uadp.DeleteCommand = ucmd
                        ' The row is deleted directly on the connection; dts still holds it, so
                        ' the loop carries on over the rows read before deletion.
                        uadp.DeleteCommand.ExecuteNonQuery()
                        uadp.Dispose()
                        ucmd.Dispose()
                        ' Each removed serial triggers a full addDri pass inside the loop, before
                        ' the remaining rows are checked.
                        addDri()
                    End If
                Next
            End If
            Engine32.CloseScanHandle()
        Else
            For Each DriveLetterFound In allDrives
                If DriveLetterFound <> "A:\" And DriveLetterFound <> "B:\" Then
                    dFound = New IO.DriveInfo(DriveLetterFound)
                    If dFound.DriveType = IO.DriveType.NoRootDirectory Then
                        serial = DeviceSerial(Mid(DriveLetterFound, 1, 2))
                        If serial <> "" Then
                            If serialFound = serial Then
                                stillPresent = True
                            Else
                                stillPresent = False
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' Runs in both branches, so every ReaddDri ends by re-registering drives and resetting the
        ' counters.
        addDri()
        Exit Sub
100:
        If Err.Number = 0 Then Exit Sub
        If Err.Number = 9 Then
        Else
        End If
    End Sub
    ''' <summary>Waits that long while the form keeps handling its messages.</summary>
    Sub TimeDelay(ByVal ms As Integer)
        ' Waits in steps of about 10 ms; other form events, including timer ticks, can run during
        ' the wait.
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do While watch.ElapsedMilliseconds < ms
            Application.DoEvents()
            System.Threading.Thread.Sleep(10)
        Loop
    End Sub
    ''' <summary>
    ''' The volume serial number of a drive ("E:") from WMI's Win32_LogicalDisk; "" when there is no
    ''' such drive or WMI cannot be reached.
    ''' </summary>
    Function DeviceSerial(ByVal Drive As String) As String
        DeviceSerial = ""
        Try
            ' Each call enumerates every logical disk through WMI. The match on DeviceID is exact,
            ' so callers pass the first two characters of a root such as "E:\".
            For Each disk As Object In GetObject("winmgmts:\\" & strComputer & "\root\cimv2").ExecQuery("Select * From Win32_LogicalDisk")
                ' Appending "" turns a missing VolumeSerialNumber into an empty string, which
                ' callers treat as "no usable drive".
                If disk.DeviceID = Drive Then DeviceSerial = disk.VolumeSerialNumber & ""
            Next
        Catch ex As Exception
        End Try
    End Function
    Private Sub tsMnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsMnuExit.Click
        ' Stops the timer first so no tick can start a drive pass while the form closes.
        tmCountDisk.Enabled = False
        Me.Close()
    End Sub

End Class
