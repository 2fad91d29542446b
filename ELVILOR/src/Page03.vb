' Shows and edits two history tables read through Engine32: quarantined-threat records from
' tblHistory in ListView1 and URL records from tblUrlHistory in ListView2. loadlist and loadlist2
' refill each list through the shared command, adapter and dataset fields, and the restore and
' delete handlers reuse those same fields for their SELECT and DELETE statements before reloading
' a list. Each list item's Tag carries its row ID, which the handlers read back to build their
' WHERE clauses. TabON, set from the selected tab, picks which table Delete and Delete All act on.
' selNobe, set by a click in ListView1, holds the ThreatID that Restore uses.
Imports System
Imports TEngine.cEngine32
Imports TEngine.PubConst
Imports System.IO
Imports System.DateTime
Imports System.Threading
Imports OleDb

Public Class Page03

    ''' <summary>
    ''' Jet OLE DB connection strings naming two password-protected files under the application's
    ''' data directory; the queries in this form connect through Engine32.CuConn rather than through
    ''' these strings.
    ''' </summary>
    Public ca As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\TAVM.tsf;Jet OLEDB:Database Password=YOUR_DATABASE_PASSWORD"
    Public cu As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\TAVU.tsf;Jet OLEDB:Database Password=YOUR_DATABASE_PASSWORD"
    ''' <summary>
    ''' uSQL, ucmd, uadp and udts are shared by every load, restore and delete method, and each
    ''' method sets CommandText and Connection again before use; they are disposed after each query
    ''' but not replaced, so the next call works on the same objects.
    ''' </summary>
    Dim uSQL As String
    Dim ucmd As New OleDbCommand
    Dim uadp As New OleDbDataAdapter
    Dim udts As New DataSet
    ''' <summary>
    ''' ThreatID of the ListView1 item last clicked, read by cmdRestore_Click; it starts at 0, so
    ''' Restore before any click queries ThreatID 0.
    ''' </summary>
    Dim selNobe As Integer
    Dim selNobe2 As Integer
    ''' <summary>
    ''' Holds "File" or "Url"; any other value matches no Case in cmdDelete_Click or
    ''' cmdDelete2_Click, so those buttons then do nothing.
    ''' </summary>
    Dim TabON As String

    ''' <summary>
    ''' Declared WithEvents so Engine32_onEngineError receives the engine's onEngineError event.
    ''' </summary>
    Friend WithEvents Engine32 As TEngine.cEngine32


    Private Sub Page03_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Engine32 must exist before loadlist and loadlist2 run, since both call LoadDataBase and
        ' use CuConn.
        Engine32 = New TEngine.cEngine32

        mTAV.DBLOAD()
        ToolTip1.SetToolTip(cmdRestore, "Restore")
        ToolTip1.SetToolTip(cmdDelete, "Delete")
        ToolTip1.SetToolTip(cmdDelete2, "Delete All")
        loadlist()
        TabON = "File"
        loadlist2()
        'Threat Total
        lbltotal.Text = ListView1.Items.Count
    End Sub

    Sub loadlist()
        ' With On Error Resume Next, a failing step skips to the next statement; a DBNull in a
        ' column assigned to a String leaves that variable holding the previous row's value, and
        ' the item is still added.
        On Error Resume Next
        Engine32.LoadDataBase(Engine32.pw)
        ListView1.Items.Clear()
        uSQL = "SELECT * From tblHistory;"
        ucmd.CommandText = uSQL
        ucmd.Connection = Engine32.CuConn
        uadp.SelectCommand() = ucmd
        ' Clearing first keeps Tables(0) to this query's rows only, instead of adding them to the
        ' rows of the previous fill.
        udts.Clear()
        uadp.Fill(udts)
        If udts.Tables(0).Rows.Count > 0 Then
            Dim i As Integer
            Dim mLast As Integer

            mLast = udts.Tables(0).Rows.Count() - 1
            cmdRestore.Enabled = True
            cmdDelete.Enabled = True
            cmdDelete2.Enabled = True
            lbltotal.Text = udts.Tables(0).Rows.Count
            Dim nodX As New ListViewItem
            Dim FileBackup As String
            Dim cfilename As String
            Dim cPath As String
            Dim FDate As DateTime
            Dim cName As String
            Dim cAciton As String
            Dim [cType] As String

            For i = 0 To mLast
                With udts.Tables(0)
                    'virus name
                    cName = .Rows(i).Item("VirusAlias")
                    [cType] = .Rows(i).Item("VirusType")
                    cAciton = .Rows(i).Item("VirusAction")

                    cfilename = .Rows(i).Item("Filename")
                    cPath = .Rows(i).Item("FilePath")
                    FDate = .Rows(i).Item("tDate")
                    FileBackup = .Rows(i).Item("FileBackup")

                    ' Image index 1 is used for every threat row; the ThreatID stored in Tag is
                    ' what restore and delete read back.
                    nodX = ListView1.Items.Add(cName, 1)
                    nodX.Tag = .Rows(i).Item("ThreatID")
                    nodX.SubItems.Add([cType])
                    nodX.SubItems.Add(cAciton)
                    nodX.SubItems.Add(cPath)
                    nodX.SubItems.Add(FDate.ToString)
                    nodX.SubItems.Add(cfilename)
                    nodX.SubItems.Add(FileBackup)


                End With
            Next
        Else

            cmdRestore.Enabled = False
            cmdDelete.Enabled = False
            cmdDelete2.Enabled = False
            lbltotal.Text = 0
        End If

        udts.Dispose()
        uadp.Dispose()
        ucmd.Dispose()
        ' Each LoadDataBase call in the load methods is paired with CloseScanHandle at the end.
        Engine32.CloseScanHandle()
    End Sub
    ''' <summary>
    ''' Loads tblUrlHistory into ListView2 with the browser as item text and error, access and date
    ''' as subitems; unlike loadlist, the populated branch leaves lbltotal unchanged, and an
    ''' exception jumps to the message box, skipping the disposals and CloseScanHandle.
    ''' </summary>
    Sub loadlist2()
        Engine32.LoadDataBase(Engine32.pw)
        Dim i As Integer
        Dim mLast As Integer
        Dim nodX As ListViewItem


        Dim cUrlString As String
        Dim cUrl_Access As String
        Dim cUrl_Error As String
        Dim cBorwser As String

        Dim UrlID As Integer
        Dim FDate As DateTime
        Try
            ListView2.Items.Clear()
            uSQL = "SELECT * From tblUrlHistory;"
            ucmd.CommandText() = uSQL
            ucmd.Connection = Engine32.CuConn
            uadp.SelectCommand() = ucmd
            udts.Clear()
            uadp.Fill(udts)
            If udts.Tables(0).Rows.Count > 0 Then
                mLast = udts.Tables(0).Rows.Count() - 1
                cmdRestore.Enabled = True
                cmdDelete.Enabled = True
                cmdDelete2.Enabled = True
                nodX = New ListViewItem


                ' The image index comes from the browser name: Firefox 0, Internet Explorer 1,
                ' Chrome 5; any other name keeps the previous row's index (0 for the first row),
                ' so rows "Google Chrome" then "Opera" both get image 5.
                Dim BorwserType As Integer
                For i = 0 To mLast
                    With udts.Tables(0)
                        'virus name
                        If .Rows(i).Item("Borwser") = "Mozilla Firefox" Then
                            BorwserType = 0
                        ElseIf .Rows(i).Item("Borwser") = "Internet Explorer" Then
                            BorwserType = 1
                        ElseIf .Rows(i).Item("Borwser") = "Google Chrome" Then
                            BorwserType = 5

                        Else
                        End If

                        ' There is no On Error here, so a DBNull in any of these columns throws
                        ' into the Catch, and the list keeps only the items added before that row.
                        UrlID = .Rows(i).Item("UrlID")
                        cUrlString = .Rows(i).Item("Url_String")
                        cUrl_Access = .Rows(i).Item("Url_Access")
                        cUrl_Error = .Rows(i).Item("Url_Error")
                        cBorwser = .Rows(i).Item("Borwser")
                        FDate = .Rows(i).Item("tDate")

                        nodX = ListView2.Items.Add(cBorwser, BorwserType)
                        nodX.Tag = .Rows(i).Item("UrlID")

                        nodX.SubItems.Add(cUrl_Error)
                        nodX.SubItems.Add(cUrl_Access)
                        nodX.SubItems.Add(FDate.ToString)


                    End With
                Next
            Else

                cmdRestore.Enabled = False
                cmdDelete.Enabled = False
                cmdDelete2.Enabled = False
                lbltotal.Text = 0
            End If

            udts.Dispose()
            uadp.Dispose()
            ucmd.Dispose()
            Engine32.CloseScanHandle()

        Catch Ex As Exception
            MsgBox(Ex.Message & " Details")
        End Try

    End Sub

    Sub RestoreFiles(ByVal selectid As Integer)
    End Sub
    ''' <summary>
    ''' lbltotal is first set from the count before the reload; on the File tab loadlist then
    ''' overwrites it, while on the Url tab a non-empty loadlist2 leaves that earlier count. Restore
    ''' is hidden on the Url tab because URL rows have nothing to restore.
    ''' </summary>
    Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.Click

        If TabControl1.SelectedIndex = 0 Then
            'file
            lbltotal.Text = ListView1.Items.Count

            TabON = "File"
            cmdRestore.Visible = True
            cmdDelete.Enabled = True
            cmdDelete2.Enabled = True
            loadlist()

        Else

            'Url
            lbltotal.Text = ListView2.Items.Count
            TabON = "Url"
            cmdRestore.Visible = False
            cmdDelete.Enabled = True
            cmdDelete2.Enabled = True
            loadlist2()
        End If
    End Sub

    ''' <summary>
    ''' Expects at least one selected item in ListView2 and stores its UrlID in selNobe2.
    ''' </summary>
    Private Sub TreeView2_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)

        selNobe2 = ListView2.SelectedItems(0).Tag
        If selNobe2 <> -1 Then
            cmdDelete.Enabled = True
            cmdDelete2.Enabled = True
            cmdDelete2.Enabled = True
        Else
            cmdDelete.Enabled = False
            cmdDelete2.Enabled = False
            cmdDelete2.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' On the File tab, each selected row's VirusPakin and FileBackup files are removed through
    ''' mTAV.DeletePermantly before the row itself is deleted by ThreatID; on the Url tab only the
    ''' selected rows are deleted by UrlID. Both branches then reload their list.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

        ' Errors skip the failing statement, so a failed query or file deletion does not stop the
        ' loop over the selection.
        On Error Resume Next
        Select Case TabON
            Case "File"
                'delete file

                Dim i, ilast, id As Integer
                Dim cBakcup, PakinPath As String
                Dim iD1 As Integer
                ilast = ListView1.SelectedItems.Count
                If ilast = 0 Then Exit Sub
                For i = 0 To ilast - 1
                    id = ListView1.SelectedItems(i).Tag

                    ' A Tag of -1 ends the whole handler, so selected items after it are not
                    ' processed and the list is not reloaded.
                    If id = -1 Then Exit Sub

                    ' id is an Integer, so the concatenated WHERE clause contains only digits.
                    uSQL = "SELECT * From tblHistory WHERE(ThreatID = " & id & ");"
                    ucmd.CommandText = uSQL
                    ucmd.Connection = Engine32.CuConn
                    uadp.SelectCommand() = ucmd

                    udts.Clear()

                    uadp.Fill(udts)

                    If udts.Tables(0).Rows.Count > 0 Then

                        Dim i1 As Integer
                        Dim mLast As Integer

                        mLast = udts.Tables(0).Rows.Count() - 1

                        For i1 = 0 To mLast
                            With udts.Tables(0)
                                'virus name
                                iD1 = .Rows(i1).Item("ThreatID")
                                PakinPath = mTAV.NotNull(.Rows(i1).Item("VirusPakin"))
                                cBakcup = mTAV.NotNull(.Rows(i1).Item("FileBackup"))
                            End With
                        Next
                    End If

                    udts.Dispose()
                    uadp.Dispose()
                    ucmd.Dispose()

                    ' The VirusPakin file and the FileBackup file are each deleted when they
                    ' exist.
                    If File.Exists(PakinPath) Then
                        mTAV.DeletePermantly(PakinPath)
                    End If


                    If File.Exists(cBakcup) Then
                        'delete backup file
                        mTAV.DeletePermantly(cBakcup)
                    End If

                    If File.Exists(cBakcup) Then
                        'delete backup file
                        mTAV.DeletePermantly(cBakcup)
                    End If

                    ' iD1, PakinPath and cBakcup are declared outside the loop, so when a SELECT
                    ' returns no row they still hold the previous item's values.
                    ucmd.CommandText = "DELETE FROM tblHistory WHERE(ThreatID = " & iD1 & ");"
                    ucmd.Connection = Engine32.CuConn
                    uadp.DeleteCommand() = ucmd
                    uadp.DeleteCommand.ExecuteNonQuery()
                    uadp.Dispose()
                    ucmd.Dispose()
                Next

                Threading.Thread.Sleep(100)
                cmdRestore.Enabled = False
                cmdDelete.Enabled = False
                cmdDelete2.Enabled = False
                loadlist()
                lbltotal.Text = ListView1.Items.Count
            Case "Url"

                ' url delete

                Dim i, ilast, id As Integer

                ' Deletion goes by the Tag (UrlID) of each selected item, whatever the item's text
                ' shows.
                ilast = ListView2.SelectedItems.Count

                If ilast = 0 Then Exit Sub
                For i = 0 To ilast - 1
                    id = ListView2.SelectedItems(i).Tag
                    ucmd.CommandText = "DELETE FROM tblUrlHistory WHERE(UrlID = " & id & ");"
                    ucmd.Connection = Engine32.CuConn
                    uadp.DeleteCommand() = ucmd
                    uadp.DeleteCommand.ExecuteNonQuery()
                    uadp.Dispose()
                    ucmd.Dispose()

                Next

                Threading.Thread.Sleep(50)
                cmdDelete.Enabled = False
                cmdDelete2.Enabled = False
                ' lbltotal takes the count after the first reload, and the list is then filled a
                ' second time.
                loadlist2()
                lbltotal.Text = ListView2.Items.Count
                loadlist2()

        End Select

    End Sub

    ''' <summary>
    ''' The history row is deleted after either restore branch, also when no file was found to
    ''' restore; a restore that fails keeps the row, and the user is told why.
    ''' </summary>
    Private Sub cmdRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRestore.Click

        ' Errors skip to the next statement; Err is cleared just before the copy so that
        ' Err.Number afterwards reports only the copy.
        On Error Resume Next
        Dim i, mLast As Integer
        Dim id As Integer
        Dim PakinPath As String
        Dim iszip As Boolean
        Dim FileBackup As String

        ' Only -1 stops the restore; any other selNobe, including the initial 0, runs the query.
        Select Case selNobe
            Case -1
                Exit Sub
            Case Else

                uSQL = "SELECT * From tblHistory WHERE(ThreatID = " & selNobe & ");"
                ucmd.CommandText = uSQL
                ucmd.Connection = Engine32.CuConn
                uadp.SelectCommand() = ucmd

                udts.Clear()

                uadp.Fill(udts)

                ' If no row matches, id, PakinPath, iszip and FileBackup keep 0, Nothing, False
                ' and Nothing; the non-zip branch then finds no file, because File.Exists(Nothing)
                ' is False, and the DELETE runs with ThreatID = 0.
                If udts.Tables(0).Rows.Count > 0 Then

                    mLast = udts.Tables(0).Rows.Count() - 1

                    For i = 0 To mLast
                        With udts.Tables(0)
                            'virus name
                            id = .Rows(i).Item("ThreatID")
                            PakinPath = .Rows(i).Item("VirusPakin")

                            iszip = .Rows(i).Item("isZipFile")
                            FileBackup = .Rows(i).Item("FileBackup")

                        End With
                    Next
                End If

                udts.Dispose()
                uadp.Dispose()
                ucmd.Dispose()

                ' Zip case: the backup is copied over PakinPath with overwrite, a copy error shows
                ' its message and exits before the row is deleted, and the backup is removed only
                ' once PakinPath exists.
                If iszip = True Then
                    'restore backup files
                    If File.Exists(FileBackup) Then
                        Err.Clear()
                        System.IO.File.Copy(FileBackup, PakinPath, True)
                        If Err.Number <> 0 Then MsgBox(Err.Description & " Restore") : Exit Sub
                        If File.Exists(PakinPath) = True Then
                            mTAV.DeletePermantly(FileBackup)
                        End If
                    End If
                Else
                    If File.Exists(PakinPath) = True Then
                        ' Non-zip case: the engine restores from PakinPath, and a False result
                        ' exits before the row is deleted.
                        If Not Engine32.RestoreFiles(PakinPath) Then Exit Sub
                    End If
                End If


                ucmd.CommandText = "DELETE FROM tblHistory WHERE(ThreatID = " & id & ");"
                ucmd.Connection = Engine32.CuConn
                uadp.DeleteCommand() = ucmd
                uadp.DeleteCommand.ExecuteNonQuery()
                uadp.Dispose()
                ucmd.Dispose()

                ' The label is set from the count before the reload; loadlist then replaces it
                ' with the table's row count.
                lbltotal.Text = ListView1.Items.Count
                loadlist()
                loadlist()
        End Select

    End Sub

    ''' <summary>
    ''' The engine tells here of a threat it could not restore.
    ''' </summary>
    Private Sub Engine32_onEngineError(ByRef nstr As String) Handles Engine32.onEngineError
        MsgBox(nstr)
    End Sub

    ''' <summary>
    ''' This runs on every show and on every hide. It reloads both lists and sets TabON to the tab
    ''' that is selected, so Delete and Delete All act on the list that is shown.
    ''' </summary>
    Private Sub Page03_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' loadlist runs before TabON is set and loadlist2 after it; because only an empty URL
        ' table makes loadlist2 touch lbltotal, the label ends up showing the threat count, or 0
        ' when tblUrlHistory is empty, whichever tab is selected.
        loadlist()
        If TabControl1.SelectedIndex = 0 Then TabON = "File" Else TabON = "Url"

        loadlist2()

    End Sub

    Private Sub ListView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseClick

        ' Takes the ThreatID of the first selected item for cmdRestore_Click; the buttons are
        ' enabled or disabled from that value.
        selNobe = ListView1.SelectedItems(0).Tag

        If selNobe <> -1 Or selNobe = 0 Then
            cmdRestore.Enabled = True
            cmdDelete.Enabled = True
            cmdDelete2.Enabled = True
        Else
            cmdRestore.Enabled = False
            cmdDelete.Enabled = False
            cmdDelete2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' On the File tab this deletes both quarantine folders with all their contents and then
    ''' empties tblHistory; on the Url tab it empties tblUrlHistory. Either branch exits first when
    ''' its list has no items, so nothing is removed while the list is empty.
    ''' </summary>
    Private Sub cmdDelete2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete2.Click

        On Error Resume Next

        Select Case TabON

            Case "File"
                Dim ilast As Integer
                ilast = ListView1.Items.Count
                If ilast = 0 Then Exit Sub

                ' Passing True deletes the folder recursively, including all files and subfolders
                ' under it.
                If Directory.Exists(Engine32.SystemQuarantine) Then
                    Directory.Delete(Engine32.SystemQuarantine, True)
                End If
                If Directory.Exists(Engine32.SystemZipQuarantine) Then
                    Directory.Delete(Engine32.SystemZipQuarantine, True)
                End If

                ucmd.CommandText = "DELETE FROM tblHistory;"
                ucmd.Connection = Engine32.CuConn
                uadp.DeleteCommand() = ucmd
                uadp.DeleteCommand.ExecuteNonQuery()
                uadp.Dispose()
                ucmd.Dispose()

                cmdRestore.Enabled = False
                cmdDelete.Enabled = False
                cmdDelete2.Enabled = False

                Threading.Thread.Sleep(1000)
                loadlist()
                lbltotal.Text = ListView1.Items.Count
            Case "Url"


                ' url delete

                Dim ilast As Integer

                ' The count shown in ListView2, not the table itself, decides whether the delete
                ' runs.
                ilast = ListView2.Items.Count
                If ilast = 0 Then Exit Sub
                ucmd.CommandText = "DELETE FROM tblUrlHistory;"
                ucmd.Connection = Engine32.CuConn
                uadp.DeleteCommand() = ucmd
                uadp.DeleteCommand.ExecuteNonQuery()
                uadp.Dispose()
                ucmd.Dispose()

                Threading.Thread.Sleep(1000)

                cmdDelete.Enabled = False
                cmdDelete2.Enabled = False
                loadlist2()
                lbltotal.Text = ListView2.Items.Count
                loadlist2()
        End Select


    End Sub

    ''' <summary>
    ''' Does the same as TabControl1_Click; WinForms raises TabIndexChanged when the control's
    ''' TabIndex property changes.
    ''' </summary>
    Private Sub TabControl1_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.TabIndexChanged
        If TabControl1.SelectedIndex = 0 Then
            'file
            lbltotal.Text = ListView1.Items.Count

            TabON = "File"
            cmdRestore.Visible = True
            cmdDelete.Enabled = True
            cmdDelete2.Enabled = True
            loadlist()

        Else

            'Url
            lbltotal.Text = ListView2.Items.Count
            TabON = "Url"
            cmdRestore.Visible = False
            cmdDelete.Enabled = True
            cmdDelete2.Enabled = True
            loadlist2()
        End If
    End Sub
End Class
