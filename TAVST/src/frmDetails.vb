' Shows the rows of tblHistory as a tree and lets the user restore or delete a selected entry.
' Load builds the skinned title-bar icons and action buttons, then loadlist fills TreeView1 with
' one top-level node per row, and that node's Tag holds its ThreatID. Selecting a node copies that
' Tag into selNobe, which the Restore and Delete clicks pass to RestoreFiles or DeleteItems. Both
' re-read the row by ThreatID, act on the files it names, delete the row and call loadlist to
' rebuild the tree. All database work shares the form-level command, adapter and dataset, opening
' with Engine32.LoadDataBase and, on the normal path, ending with Engine32.CloseScanHandle.
Imports OleDb
Imports System.IO
Public Class frmDetails
    ''' <summary>
    ''' Shared by loadlist, DeleteItems and RestoreFiles; each routine overwrites CommandText and
    ''' Connection and clears the dataset before filling it.
    ''' </summary>
    Dim uSQL As String
    Dim ucmd As New OleDbCommand
    Dim uadp As New OleDbDataAdapter
    Dim udts As New DataSet
    ''' <summary>
    ''' ThreatID of the last selected node; it is 0 until a node is selected.
    ''' </summary>
    Dim selNobe As Integer
    Friend WithEvents SearchFile As TScanner.cFileSearch
    Friend WithEvents Engine32 As TEngine.cEngine32

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' Adds the Win32 CS_DROPSHADOW class style (0x20000), so the window is drawn with a
            ' drop shadow.
            cp.ClassStyle = cp.ClassStyle Or &H20000
            Return cp
        End Get
    End Property

    Private Sub frmDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Engine32 must exist before loadlist runs, since every database routine goes through its
        ' connection.
        Engine32 = New TEngine.cEngine32()
        SearchFile = New TScanner.cFileSearch()
        Dim butTop, butLeft, butHeight, butWidth As Integer
        ' Restore sits at (290, 205) and Delete at (395, 205), which leaves a 5 px gap between the
        ' two 100 px wide buttons.
        butLeft = 290
        butTop = 205
        butWidth = 100
        butHeight = 25

        ' The three 16 px title-bar icons sit at x = 422, 444 and 465 for close, minimize and
        ' help, and each loads its image from the Skin folder under the startup path; a missing
        ' file makes New Bitmap throw out of Load.
        exit1 = New JalbeRel.Aqua.Controls.TopControls()
        Me.Controls.Add(exit1)
        exit1.Location = New System.Drawing.Point(422, 4)
        exit1.Name = "Exit1"
        exit1.Size = New System.Drawing.Size(16, 16)
        exit1.TabIndex = 7
        exit1.Cursor = Cursors.Hand
        exit1.Image = New Bitmap(Application.StartupPath & "/Skin/Delete.png")

        exit2 = New JalbeRel.Aqua.Controls.TopControls()
        Me.Controls.Add(exit2)
        exit2.Location = New System.Drawing.Point(444, 4)
        exit2.Name = "Exit2"
        exit2.Size = New System.Drawing.Size(16, 16)
        exit2.TabIndex = 8
        exit2.Cursor = Cursors.Hand
        exit2.Image = New Bitmap(Application.StartupPath & "/Skin/Down.png")

        exit3 = New JalbeRel.Aqua.Controls.TopControls()
        Me.Controls.Add(exit3)
        exit3.Location = New System.Drawing.Point(465, 4)
        exit3.Name = "exit3"
        exit3.Size = New System.Drawing.Size(16, 16)
        exit3.TabIndex = 9
        exit3.Cursor = Cursors.Hand
        exit3.Image = New Bitmap(Application.StartupPath & "/Skin/Help.png")

        cmdRestore = New JalbeRel.Aqua.Controls.Button()
        Me.Controls.Add(cmdRestore)
        cmdRestore.BackColor = Color.LightGray
        cmdRestore.Location = New Point(butLeft, butTop)
        cmdRestore.Name = "but1"
        ' Both action buttons start disabled, and loadlist enables them only when tblHistory has
        ' rows.
        cmdRestore.Enabled = False
        cmdRestore.Size = New Size(butWidth, butHeight)
        cmdRestore.TabIndex = 1
        cmdRestore.Text = "Restore"
        cmdRestore.Font = New Font("Microsoft Sans Serif", 9, FontStyle.Regular)
        cmdRestore.Cursor = Cursors.Hand
        cmdRestore.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/icon2.png")

        cmdDelete = New JalbeRel.Aqua.Controls.Button()
        Me.Controls.Add(cmdDelete)
        cmdDelete.BackColor = Color.LightGray
        cmdDelete.Location = New Point(butLeft + 105, butTop)
        cmdDelete.Name = "but1"
        cmdDelete.Enabled = False
        cmdDelete.Size = New Size(butWidth, butHeight)
        cmdDelete.TabIndex = 1
        cmdDelete.Text = "Delete"
        cmdDelete.Font = New Font("Microsoft Sans Serif", 9, FontStyle.Regular)
        cmdDelete.Cursor = Cursors.Hand
        cmdDelete.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/icon3.png")

        ToolTip1.SetToolTip(exit1, "Exit")
        ToolTip1.SetToolTip(exit2, "Minimize")
        ToolTip1.SetToolTip(exit3, "Help")
        ToolTip1.SetToolTip(cmdRestore, "Restore")
        ToolTip1.SetToolTip(cmdDelete, "Delete")

        loadlist()
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from every tblHistory row. Each row becomes a top-level node keyed and
    ''' labelled by VirusAlias and tagged with ThreatID. Its six children hold type, action,
    ''' filename, path, date and backup, with image indices 1, 1, 4, 3, 5 and 3.
    ''' </summary>
    Sub loadlist()
        Try
            Engine32.LoadDataBase(Engine32.pw)
            TreeView1.Nodes.Clear()

                uSQL = "SELECT * From tblHistory;"
                ucmd.CommandText = uSQL
                ucmd.Connection = Engine32.CuConn
                uadp.SelectCommand = ucmd
                udts.Clear()
                uadp.Fill(udts)

                ' With 3 rows, K = 2, so the loop visits rows 0 to 2 and lbltotal shows 3; with no
                ' rows both buttons are disabled and the total shows 0.
                If udts.Tables(0).Rows.Count > 0 Then
                    Dim K As Integer = udts.Tables(0).Rows.Count - 1
                    cmdRestore.Enabled = True
                    cmdDelete.Enabled = True
                    lbltotal.Text = udts.Tables(0).Rows.Count
                    Dim uNode As New TreeNode
                    For i As Integer = 0 To K
                        With udts.Tables(0)
                            ' Each field is cast straight from the row, so a DBNull in any of
                            ' these columns throws; the empty Catch then stops the build and keeps
                            ' the nodes added so far.
                            Dim idx As Integer = .Rows(i).Item("ThreatID")
                            Dim VirusAlias As String = .Rows(i).Item("VirusAlias")
                            Dim VirusType As String = .Rows(i).Item("VirusType")
                            Dim VirusAct As String = "Action: " & .Rows(i).Item("VirusAction")
                            Dim uFilename As String = .Rows(i).Item("Filename")
                            Dim uPath As String = .Rows(i).Item("FilePath")
                            Dim rDate As Date = .Rows(i).Item("tDate")
                            Dim Backup As String = .Rows(i).Item("FileBackup")
                            uNode = TreeView1.Nodes.Add(VirusAlias, VirusAlias, 1, 1)
                            uNode.Tag = .Rows(i).Item("ThreatID")
                            uNode.Nodes.Add(VirusType, VirusType, 1, 1)
                            uNode.Nodes.Add(VirusAct, VirusAct, 1, 1)
                            uNode.Nodes.Add(uFilename, uFilename, 4, 4)
                            uNode.Nodes.Add(uPath, uPath, 3, 3)
                            ' The date child uses Date.ToString, so its text follows the current
                            ' culture.
                            uNode.Nodes.Add(rDate.ToString, rDate.ToString, 5, 5)
                            uNode.Nodes.Add(Backup, Backup, 3, 3)
                        End With
                    Next
                Else
                cmdRestore.Enabled = False
                cmdDelete.Enabled = False
                lbltotal.Text = 0
                End If
            ' Disposal and CloseScanHandle run only on the success path; an exception skips them.
            udts.Dispose()
            uadp.Dispose()
            ucmd.Dispose()
            Engine32.CloseScanHandle()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes one history entry: it reads the row, deletes the files named by VirusPakin and
    ''' FileBackup when they exist, deletes the row, then reloads the tree. Unlike the other
    ''' routines, it reports failures in a message box.
    ''' </summary>
    Sub DeleteItems(ByVal selectid As Integer)
        Try
            Engine32.LoadDataBase(Engine32.pw)
            Dim uFilename As String
            Dim uPath As String
            Dim Backup As String
            Dim xidx As Integer
            Dim VirusPakin As String
            Dim k As Integer
            ' The -1 check comes after LoadDataBase, so on -1 the method returns without reaching
            ' CloseScanHandle.
            If selectid = -1 Then Exit Sub

            uSQL = "SELECT * From tblHistory WHERE(ThreatID = " & selectid & ");"
            ucmd.CommandText = uSQL
            ucmd.Connection = Engine32.CuConn
            uadp.SelectCommand = ucmd
            udts.Clear()
            uadp.Fill(udts)
            ' The loop keeps the last matching row's values. With no match, xidx stays 0 and the
            ' paths stay Nothing, so File.Exists returns False for both and the DELETE targets
            ' ThreatID 0.
            If udts.Tables(0).Rows.Count > 0 Then
                k = udts.Tables(0).Rows.Count - 1
                For i As Integer = 0 To k
                    With udts.Tables(0)
                        xidx = .Rows(i).Item("ThreatID")
                        uFilename = .Rows(i).Item("Filename")
                        VirusPakin = .Rows(i).Item("VirusPakin")
                        Backup = .Rows(i).Item("FileBackup")
                        uPath = .Rows(i).Item("FilePath")

                    End With
                Next
            End If
            udts.Dispose()
            uadp.Dispose()
            ucmd.Dispose()
            ' Kill runs only when the file exists; otherwise DoEvents just pumps pending window
            ' messages.
            If System.IO.File.Exists(VirusPakin) Then Kill(VirusPakin) Else Application.DoEvents()
            If System.IO.File.Exists(Backup) Then Kill(Backup) Else Application.DoEvents()
            ' The shared command is repointed at the DELETE and run directly with ExecuteNonQuery;
            ' the adapter only holds it and updates no dataset.
            ucmd.CommandText = "DELETE FROM tblHistory WHERE(ThreatID = " & xidx & ");"
            ucmd.Connection = Engine32.CuConn
            uadp.DeleteCommand = ucmd
            uadp.DeleteCommand.ExecuteNonQuery()
            uadp.Dispose()
            ucmd.Dispose()
            ' CloseScanHandle comes before loadlist, which loads the database again itself.
            Engine32.CloseScanHandle()
            loadlist()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Application.Info.Title)
        End Try

    End Sub
    ''' <summary>
    ''' Undoes a quarantine entry: it reads the row, restores the file, deletes the row and reloads
    ''' the tree. Any exception is swallowed without notice.
    ''' </summary>
    Sub RestoreFiles(ByVal selectid As Integer)
        Try
            Engine32.LoadDataBase(Engine32.pw)
            Dim Backup, uFilename, uPath As String
            Dim VirusPakin As String
            Dim isZipFile As Boolean
            Dim xidx As Integer
            Dim k As Integer
            If selectid = -1 Then Exit Sub

            uSQL = "SELECT * From tblHistory WHERE(ThreatID = " & selectid & ");"
            ucmd.CommandText = uSQL
            ucmd.Connection = Engine32.CuConn
            uadp.SelectCommand = ucmd
            udts.Clear()
            uadp.Fill(udts)
            If udts.Tables(0).Rows.Count > 0 Then
                k = udts.Tables(0).Rows.Count - 1
                For i As Integer = 0 To k
                    With udts.Tables(0)
                        xidx = .Rows(i).Item("ThreatID")
                        uFilename = .Rows(i).Item("Filename")
                        VirusPakin = .Rows(i).Item("VirusPakin")
                        Backup = .Rows(i).Item("FileBackup")
                        uPath = .Rows(i).Item("FilePath")
                        ' isZipFile picks the restore branch below; with no matching row it stays
                        ' False.
                        isZipFile = .Rows(i).Item("isZipFile")
                    End With
                Next
            End If
            udts.Dispose()
            uadp.Dispose()
            ucmd.Dispose()

            ' For zip entries, the backup is copied over VirusPakin with overwrite, and the backup
            ' is deleted only once the copy target exists; if the backup is missing, nothing is
            ' copied.
            If isZipFile = True Then

                If System.IO.File.Exists(Backup) Then
                    File.Copy(Backup, VirusPakin, True)
                    If System.IO.File.Exists(VirusPakin) Then
                        Kill(Backup)
                    End If
                End If
            Else
                ' Other entries are handed to Engine32.RestoreFiles with the VirusPakin path.
                Engine32.RestoreFiles(VirusPakin)
            End If

            ' The row is deleted whichever branch ran, even when the zip backup was missing.
            ucmd.CommandText = "DELETE FROM tblHistory WHERE(ThreatID = " & xidx & ");"
            ucmd.Connection = Engine32.CuConn
            uadp.DeleteCommand = ucmd
            uadp.DeleteCommand.ExecuteNonQuery()
            uadp.Dispose()
            ucmd.Dispose()
            Engine32.CloseScanHandle()
            loadlist()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub cmdRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRestore.Click
        ' Passes whatever the last AfterSelect stored, which is 0 before any selection.
        RestoreFiles(selNobe)
    End Sub
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        ' Uses the same selNobe value as Restore, so both act on the last selected node.
        DeleteItems(selNobe)
    End Sub


    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Only top-level nodes carry a Tag; a detail node's Tag is Nothing, which converts to 0.
        selNobe = TreeView1.SelectedNode.Tag
    End Sub

    Private Sub exit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exit1.Click
        ' Closing the form ends its use of Engine32 with it.
        Me.Close()
    End Sub

    Private Sub exit2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exit2.Click
        ' The custom icon stands in for the standard minimize box.
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub exit3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exit3.Click
        ' Help display is delegated to the engine.
        Engine32.ViewHelp()
    End Sub
End Class
