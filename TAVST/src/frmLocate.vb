' Lets the user pick one scan target from a checked list and hands the chosen path back through
' the shared nNewSelectDisk. LoadLocate fills the list with three special folders, every ready
' drive and the folders stored in tblLocate (through ReadUserList), while LoadUSBLocate lists only
' ready removable and unknown drives. Each row carries a label, the path in sub-item 1, "System"
' or "User" in sub-item 2 and, for User rows only, the table ID in sub-item 3. Add and Delete
' change tblLocate and then rebuild the list, and OK copies the checked path and closes the form.
' One of the two loaders must run before OK is used, because it sets ScanningMode, which OK
' switches on.
Imports System.IO
Imports TScanner
Imports TEngine
Imports OleDb

Public Class frmLocate
    ''' <summary>
    ''' Scratch reference to the row just added, so its sub-items can be appended right after.
    ''' </summary>
    Private li As ListViewItem
    ''' <summary>
    ''' Index of the row whose check state last changed, set by ItemCheck; Delete treats both 0 and
    ''' -1 as no selection, so it never acts on row 0.
    ''' </summary>
    Private selID As Integer
    Friend WithEvents SearchFile As cFileSearch
    ''' <summary>
    ''' Source of the database connection; each loader and ReadUserList replace it with a new
    ''' instance, so later calls always use the newest one.
    ''' </summary>
    Friend WithEvents Engine32 As cEngine32
    ''' <summary>
    ''' Holds "Customscan" or "USBscan" as set by the loaders; cmdOK does nothing for any other
    ''' value, including Nothing before a loader has run.
    ''' </summary>
    Dim ScanningMode As String
#Region " Declarations "
    Public Declare Function GetLogicalDrives Lib "kernel32" () As Long
#End Region

    ' Drop Shadow When Form Loaded
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' The Or keeps every class style the base class already set and adds only this one
            ' bit.
            cp.ClassStyle = cp.ClassStyle Or &H20000
            Return cp
        End Get
    End Property

    Private Sub frmLocate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Engine32 = New cEngine32
        ' These controls are built here at run time; their handlers below use Handles clauses, so
        ' assigning each new instance to its field is what wires its Click event, and removing an
        ' assignment silences that handler.
        exit3 = New JalbeRel.Aqua.Controls.TopControls
        Me.Controls.Add(exit3)
        With exit3
            .Location = New Point(440, 4)
            .Name = "exit3"
            .DetailsText = "Help"
            .Size = New Size(50, 20)
            .TabIndex = 5
            .Cursor = Cursors.Hand
            ' Skin images are read from a folder under the startup path; a missing file makes the
            ' Bitmap constructor throw, and Load has no handler for that.
            .Image = New Bitmap(Application.StartupPath & "/Skin/" & "Help.png")
        End With

        Add1 = New JalbeRel.Aqua.Controls.TopControls
        Me.Controls.Add(Add1)
        With Add1
            .Location = New Point(20, 30)
            .Name = "Add1"
            .DetailsText = "Add"
            .Size = New Size(50, 16)
            .TabIndex = 1
            .Cursor = Cursors.Hand
            .Image = New Bitmap(Application.StartupPath & "/Skin/" & "Add.png")
        End With
        Add2 = New JalbeRel.Aqua.Controls.TopControls
        Me.Controls.Add(Add2)
        With Add2
            .Location = New Point(70, 30)
            .Name = "Add2"
            ' Delete starts disabled and is switched on only by ItemCheck.
            .Enabled = False
            .DetailsText = "Delete"
            .Size = New Size(70, 16)
            .TabIndex = 2
            .Cursor = Cursors.Hand
            .Image = New Bitmap(Application.StartupPath & "/Skin/" & "Delete.png")
        End With
        cmdOK = New JalbeRel.Aqua.Controls.Button
        Me.Controls.Add(cmdOK)
        With cmdOK
            .Press = True
            .BackColor = Color.LightGray
            .Location = New Point(281, 295)
            .Name = "cmdOK"
            .Size = New Size(106, 28)
            .TabIndex = 6
            .Text = "OK"
            .Font = New Font("Microsoft Sans Serif", 9.0!)
            .Cursor = Cursors.Hand
            .BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/" & "ok.png")
        End With
        cmdCancel = New JalbeRel.Aqua.Controls.Button
        Me.Controls.Add(cmdCancel)
        With cmdCancel
            .Press = True
            .BackColor = Color.LightGray
            .Location = New Point(392, 295)
            .Name = "cmdCancel"
            .Size = New Size(106, 28)
            .TabIndex = 7
            .Text = "Cancel"
            .Font = New Font("Microsoft Sans Serif", 9.0!)
            .Cursor = Cursors.Hand
            .BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/" & "Cancel.png")
        End With
        Me.ToolTip1.SetToolTip(exit3, "Help")
        Me.ToolTip1.SetToolTip(Add1, "Add")
        Me.ToolTip1.SetToolTip(Add2, "Delete")
        Me.ToolTip1.SetToolTip(cmdOK, "OK")
        Me.ToolTip1.SetToolTip(cmdCancel, "Cancel")

    End Sub
    Public Function LoadLocate() As String
        Try
            Engine32 = New cEngine32
            ' Clearing the shared result first keeps a path chosen in an earlier use of the picker
            ' from being handed back.
            nNewSelectDisk = ""

            ListView1.Items.Clear()

            Me.Text = "Custom scan"
            ScanningMode = "Customscan"

            ' Image index 0 is the folder icon, shared with User rows; "System" in sub-item 2
            ' marks a row that Delete must leave alone.
            li = ListView1.Items.Add(" My Documents", 0)
            li.SubItems.Add(My.Computer.FileSystem.SpecialDirectories.MyDocuments)
            li.SubItems.Add("System")

            li = ListView1.Items.Add(" Desktop", 0)
            li.SubItems.Add(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
            li.SubItems.Add("System")

            li = ListView1.Items.Add(" Program Files", 0)
            li.SubItems.Add(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles))
            li.SubItems.Add("System")

            ' Each ready drive root becomes one row whose label is its volume label or, if that is
            ' empty, a type name, and whose icon index follows the type (CD 5, fixed 3, network 2,
            ' no root 8, RAM 7, removable 4, unknown 6); for example an unlabelled removable "E:\"
            ' gives " Removable (E:\)" with icon 4, while one labelled BACKUP gives " BACKUP
            ' (E:\)".
            Dim strs() As String = IO.Directory.GetLogicalDrives()
            'Add root drives in list
            For Each Str As String In strs
                Dim d As New System.IO.DriveInfo(Str)
                ' Drives that are not ready, such as an empty card reader or disc tray, are
                ' skipped, since reading VolumeLabel on them would throw.
                If d.IsReady Then
                    If d.DriveType = IO.DriveType.CDRom Then
                        If d.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" CD Rom " + "(" + Str + ")", 5)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " + d.VolumeLabel + " (" + Str + ")", 5)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        End If
                    ElseIf d.DriveType = IO.DriveType.Fixed Then
                        If d.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" Local Disk " + "(" + Str + ")", 3)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " + d.VolumeLabel + " (" + Str + ")", 3)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        End If
                    ElseIf d.DriveType = IO.DriveType.Network Then
                        If d.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" Network " + "(" + Str + ")", 2)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " + d.VolumeLabel + " (" + Str + ")", 2)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        End If
                    ElseIf d.DriveType = IO.DriveType.NoRootDirectory Then
                        If d.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" No Root Directory " + "(" + Str + ")", 8)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " + d.VolumeLabel + " (" + Str + ")", 8)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        End If
                    ElseIf d.DriveType = IO.DriveType.Ram Then
                        If d.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" Ram " + "(" + Str + ")", 7)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " + d.VolumeLabel + " (" + Str + ")", 7)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        End If
                    ElseIf d.DriveType = IO.DriveType.Removable Then
                        If d.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" Removable " + "(" + Str + ")", 4)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " + d.VolumeLabel + " (" + Str + ")", 4)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        End If
                    ElseIf d.DriveType = IO.DriveType.Unknown Then
                        If d.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" Unknown " + "(" + Str + ")", 6)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " + d.VolumeLabel + " (" + Str + ")", 6)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        End If
                    End If
                End If
                ' Lets the form repaint between possibly slow drive queries; it also lets user
                ' clicks run while the list is still being filled.
                Application.DoEvents()
            Next Str
            'Previously user defined folder too add on custom scan
            ReadUserList()
            ' This returns nNewSelectDisk as it stands when loading finishes, before the user
            ' picks anything: loading clears it and only cmdOK_Click sets it, so a picker closed
            ' without OK hands back "". If an exception occurs, the function returns Nothing.
            LoadLocate = nNewSelectDisk
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Builds rows in the same layout as LoadLocate, but only for removable and unknown drives;
    ''' every other drive type falls through an empty branch, and no User folders are added. The
    ''' choice reaches the caller only through nNewSelectDisk, set by OK.
    ''' </summary>
    Public Sub LoadUSBLocate()
        Try
            Engine32 = New cEngine32
            nNewSelectDisk = ""

            ListView1.Items.Clear()

            Me.Text = "USB scan"
            ScanningMode = "USBscan"

            Dim strs() As String = IO.Directory.GetLogicalDrives()
            'Add USB drives in list
            For Each Str As String In strs
                Dim d As New System.IO.DriveInfo(Str)
                If d.IsReady Then
                    If d.DriveType = IO.DriveType.CDRom Then

                    ElseIf d.DriveType = IO.DriveType.Fixed Then

                    ElseIf d.DriveType = IO.DriveType.Network Then

                    ElseIf d.DriveType = IO.DriveType.NoRootDirectory Then

                    ElseIf d.DriveType = IO.DriveType.Ram Then

                    ElseIf d.DriveType = IO.DriveType.Removable Then
                        If d.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" Removable " + "(" + Str + ")", 4)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " + d.VolumeLabel + " (" + Str + ")", 4)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        End If
                    ElseIf d.DriveType = IO.DriveType.Unknown Then
                        If d.VolumeLabel = "" Then
                            li = ListView1.Items.Add(" Unknown " + "(" + Str + ")", 6)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        Else
                            li = ListView1.Items.Add(" " + d.VolumeLabel + " (" + Str + ")", 6)
                            li.SubItems.Add(Str)
                            li.SubItems.Add("System")
                        End If
                    End If
                End If
                Application.DoEvents()
            Next Str
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Add1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Add1.Click
        Dim fd As FolderBrowserDialog
        fd = New FolderBrowserDialog
        ' The dialog result is not checked; cancelling leaves SelectedPath empty, which the next
        ' line catches.
        fd.ShowDialog()
        If fd.SelectedPath = "" Then Exit Sub
        Dim comm As OleDbCommand = Nothing
        Try
            Dim CuSQl As String
            Engine32.LoadDataBase(Engine32.pw)
            ' OleDb binds ? placeholders by position, so the "@Path" name below is only a label;
            ' the path is passed as a parameter, not pasted into the SQL.
            CuSQl = "INSERT INTO tblLocate (Path) VALUES (?)"
            comm = New OleDbCommand(CuSQl, Engine32.CuConn)
            comm.Parameters.AddWithValue("@Path", fd.SelectedPath)
            comm.ExecuteNonQuery()
            comm.Dispose()
            ' Paired with the LoadDataBase call above, and repeated in the Catch so it runs on
            ' failure too.
            Engine32.CloseScanHandle()
            Threading.Thread.Sleep(500)
            ' Rebuilds the whole list from scratch, so the new folder shows up as a User row after
            ' the drives; it also resets the mode to "Customscan" and clears the shared result.
            LoadLocate()
        Catch ex As Exception
            ' The folder was not saved: the command and the connection are let go, and the user is told.
            If comm IsNot Nothing Then comm.Dispose()
            Engine32.CloseScanHandle()
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Application.Info.Title)
        End Try
    End Sub


    Private Sub Add2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Add2.Click
        Dim comm As OleDbCommand = Nothing
        Try
            ' In custom mode row 0 is always My Documents, a System row, so treating 0 as no
            ' selection loses nothing there.
            If selID = 0 Or selID = -1 Then Exit Sub
            ' Only User rows carry the ID in sub-item 3, so this test both protects System rows
            ' and avoids reading a sub-item that isn't there; for example, with three folders and
            ' two ready drives, the first User row has index 5, and checking it makes this delete
            ' the tblLocate row whose ID it shows.
            If ListView1.Items.Item(selID).SubItems.Item(2).Text = "User" Then
                Dim cUSQl As String
                Engine32.LoadDataBase(Engine32.pw)
                cUSQl = "DELETE FROM tblLocate WHERE(id= ?)"
                comm = New OleDbCommand(cUSQl, Engine32.CuConn)
                comm.Parameters.AddWithValue("@id", CInt(ListView1.Items.Item(selID).SubItems.Item(3).Text))
                comm.ExecuteNonQuery()
                comm.Dispose()
                Add2.Enabled = False
                selID = 0
                Engine32.CloseScanHandle()
                Threading.Thread.Sleep(500)
                LoadLocate()
            Else
                ' Checking a System row enables Delete through ItemCheck; pressing it then simply
                ' disables it again until another row is toggled.
                Add2.Enabled = False
            End If
        Catch ex As Exception
            ' Unlike Add, a failed delete is silent: no message is shown and the list is left as
            ' it was.
            If comm IsNot Nothing Then comm.Dispose()
            Engine32.CloseScanHandle()
        End Try
    End Sub

#Region " Get Directory Listing Checked "
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim dirListing As String
        ' The loop does not stop at the first match, so when several rows are checked the last one
        ' in list order wins; with rows 1 and 4 checked, row 4's path is used.
        For i As Integer = 0 To Me.ListView1.Items.Count - 1
            If ListView1.Items(i).Checked Then
                dirListing = ListView1.Items(i).SubItems(1).Text
            End If
        Next
        Select Case ScanningMode
            Case "Customscan"
                ' If nothing is checked dirListing is still Nothing, and VB's Trim turns Nothing
                ' into "", so the user is asked to select instead of the form closing.
                If Not (Trim(dirListing) = "") Then
                    nNewSelectDisk = dirListing
                    Me.Close()
                Else
                    MsgBox("Select items on list", MsgBoxStyle.Information, My.Application.Info.Title)
                End If
            Case "USBscan"
                If Not (Trim(dirListing) = "") Then
                    nNewSelectDisk = dirListing
                    Me.Close()
                Else
                    MsgBox("Select items on list", MsgBoxStyle.Information, My.Application.Info.Title)
                End If
        End Select
    End Sub
#End Region
    ''' <summary>
    ''' Appends one User row per tblLocate record without clearing the list, so called from
    ''' LoadLocate its rows always follow the folders and drives.
    ''' </summary>
    Public Sub ReadUserList()
        Try
            Dim dr As DataRow
            Dim da As OleDbDataAdapter
            Dim comm As OleDbCommand
            Dim ds As DataSet
            Dim sSQL As String
            ' Replaces the form's Engine32, so any caller continues with this new instance
            ' afterwards.
            Engine32 = New cEngine32
            Engine32.LoadDataBase(Engine32.pw)
            comm = New OleDbCommand
            da = New OleDbDataAdapter
            ds = New DataSet
            sSQL = "SELECT * FROM tblLocate;"
            comm.CommandText = sSQL
            comm.Connection = Engine32.CuConn
            da.SelectCommand = comm
            ds.Clear()
            da.Fill(ds)
            If ds.Tables(0).Rows.Count > 0 Then
                For Each dr In ds.Tables(0).Rows
                    ' The label is the stored path with the same leading space as the System rows,
                    ' using folder icon 0.
                    li = ListView1.Items.Add(" " & NotNull(CStr(dr.Item("Path"))), 0)
                    li.SubItems.Add(dr.Item("Path"))
                    li.SubItems.Add("User")
                    li.SubItems.Add(NotNull(CStr(dr.Item("ID"))))
                Next
            End If
            ' If anything above throws, this is skipped and any rows already added stay in the
            ' list.
            Engine32.CloseScanHandle()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub ListView1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListView1.ItemCheck
        ' ItemCheck fires before the check state changes, for unchecking as well as checking, so
        ' selID follows the last toggled row even if that row ends up unchecked.
        selID = e.Index()
        Add2.Enabled = True
    End Sub
    Private Sub exit3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles exit3.Click
        ' The Help button hands off entirely to the engine's help routine.
        Engine32.HelpSupp()
    End Sub
End Class
