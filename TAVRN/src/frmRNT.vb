''' <summary>
''' A hidden form that drives background scanning: on load it creates the engine, file searcher and
''' alert window, reads settings, and starts a watcher on C:\ when Engine32.SBehvoerOK is True.
''' Three timers poll the open shell windows. tmIE collects the folders of explorer windows into
''' LastIEPath and scans them once, then enables tmIE2, which records the current folders in
''' NowIEPath, and tmIE3, which rescans whenever the two strings differ. Each file the searcher
''' reports is checked by the engine, and a detection raises onVirusFound, which shows an alert and
''' appends a row to tblHistory; tmIE4 sets or clears the shared stop_Scan flag depending on whether
''' any shell windows remain.
''' </summary>
Public Class frmRNT
    Dim filename As String
    Dim shellWindows As SHDocVw.ShellWindows = New SHDocVw.ShellWindows
    Dim ie As SHDocVw.InternetExplorer
    Private LastIEPath As String
    Private NowIEPath As String
    Dim AlertWindow As frmAlertWindow
    Dim NCount As Integer
    ''' <summary>
    ''' Set True once the searcher reports a file; tmIE4 uses it to decide whether closing every
    ''' shell window should set stop_Scan.
    ''' </summary>
    Dim nowScanne As Boolean
    Dim uSQL As String
    ''' <summary>
    ''' The command, adapter and dataset are shared fields used only by Engine32_onVirusFound to
    ''' read and append tblHistory.
    ''' </summary>
    Dim ucmd As New OleDb.OleDbCommand
    Dim uadp As New OleDb.OleDbDataAdapter
    Dim udts As New DataSet
    Friend WithEvents iee As SHDocVw.ShellWindows

    Private Sub frmRNT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Hide()
            Engine32 = New TEngine.cEngine32
            SearchFile = New TScanner.cFileSearch
            AlertWindow = New frmAlertWindow

            ' Settings must be read before SBehvoerOK and the SBeh* flags tested by the watcher
            ' handlers are consulted.
            Engine32.ReadRegistrys()
            If Engine32.SBehvoerOK = True Then
                TWatchClass = New TWatch.TWatcher
                TWatchClass.StartWatch(Me, "C:\")
            End If
            Me.Hide()
        Catch ex As Exception
            Engine32.onLog("RNT : frmRNT Load", ex.Message)
        End Try
    End Sub

    Friend WithEvents SearchFile As TScanner.cFileSearch
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        End
    End Sub

    Private Sub SearchFile_onLNK(ByRef nPath As String, ByRef nFullLNKPath As String, ByRef nLNKArg As String) Handles SearchFile.onLNK

        Try
            Engine32.CekOneLNK(nPath, nFullLNKPath, nLNKArg)
        Catch ex As Exception
            Engine32.onLog("RNT : SearchFile onLNK", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Every reported file increments the global inCounter and the per-folder NCount; a file for
    ''' which CekOneFile returns False is shown in the alert window with the "no" flag.
    ''' </summary>
    Private Sub SearchFile_onSearch(ByRef nEventName As String, ByRef nFileInfo As TScanner.cFileInfo) Handles SearchFile.onSearch

        Try
            nowScanne = True
            Me.Focus()
            inCounter += 1
            NCount += 1
            If Engine32.CekOneFile(nFileInfo.FilePath, nFileInfo.FilePath, nFileInfo.BackUpZip, False) = False Then
                AlertWindow.Display(inCounter, nFileInfo.FilePath, "no")
            End If
        Catch ex As Exception
            Engine32.onLog("RNT : SearchFile onSearch", ex.Message)
        End Try

    End Sub


    Public Function ValidatePath(ByVal nstr As String) As String
        Dim i As Integer
        Dim sTemp As String
        Try
            sTemp = nstr
            sTemp = Replace(sTemp, "file:///", "")
            sTemp = Replace(sTemp, "/", "\")

            ' Hex gives two uppercase digits across this range, and CompareMethod.Text lets
            ' lowercase escapes such as "%2f" match as well.
            For i = &H20 To &HFF
                sTemp = Replace(sTemp, "%" & Hex(i), Chr(i), , , CompareMethod.Text)
            Next
            ValidatePath = sTemp
        Catch ex As Exception
            ValidatePath = ""
            Engine32.onLog("RNT : Validate Path", ex.Message)
        End Try
    End Function

    Private Sub tmIE_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmIE.Tick

        Try
            Dim iAR() As String
            Dim intCounter As Int16

            ' tmIE2 and tmIE3 are held off during the first scan, because Application.DoEvents
            ' could otherwise let them fire in the middle of it.
            tmIE2.Enabled = False
            tmIE3.Enabled = False

            ' Only explorer windows contribute; iexplore windows are ignored.
            For Each ie In shellWindows
                ' Windows whose host is iexplore are skipped; only explorer windows with a usable
                ' path are added.
                filename = System.IO.Path.GetFileNameWithoutExtension(ie.FullName).ToLower
                If filename.Equals("iexplore") Then
                ElseIf filename.Equals("explorer") Then
                    If ValidatePath(ie.LocationURL) <> "" Then
                        ' Each path is prefixed with "|", so two windows give "|C:\A|D:\B", which
                        ' Split turns into {"", "C:\A", "D:\B"}; this is why the loops start at
                        ' index 1.
                        LastIEPath = LastIEPath & "|" & ValidatePath(ie.LocationURL)
                    End If
                End If
            Next

            ' Stopping tmIE makes this initial scan run only once.
            tmIE.Stop()
            tmIE.Enabled = False
            If LastIEPath <> "" Then
                iAR = Split(LastIEPath, "|", , CompareMethod.Text)
                Application.DoEvents()

                For intCounter = 1 To UBound(iAR)

                    ' The comparison with the system directory is an exact, case-sensitive string
                    ' match.
                    If iAR(intCounter) <> Environment.SystemDirectory Then
                        SearchFile.DoCmdSearchFolder(iAR(intCounter))
                    End If
                Next
            End If
            ' Handing over to polling: tmIE2 snapshots the open folders and tmIE3 compares them
            ' with LastIEPath.
            tmIE2.Enabled = True
            tmIE3.Enabled = True

        Catch ex As Exception
            Engine32.onLog("RNT : tmIE Tick", ex.Message)


        End Try
    End Sub

    Private Sub tmIE2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmIE2.Tick

        Try

            ' Reset on every poll so the string reflects only the windows open now, unlike
            ' LastIEPath, which tmIE3 overwrites.
            NowIEPath = ""
            For Each ie In shellWindows
                filename = System.IO.Path.GetFileNameWithoutExtension(ie.FullName).ToLower
                If filename.Equals("iexplore") Then
                ElseIf filename.Equals("explorer") Then
                    If ValidatePath(ie.LocationURL) <> "" Then
                        NowIEPath = NowIEPath & "|" & ValidatePath(ie.LocationURL)
                    End If
                End If
            Next

            tmIE3.Enabled = True

        Catch ex As Exception
            Engine32.onLog("RNT : tmIE2 Tick", ex.Message)


        End Try


    End Sub

    Private Sub tmIE3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmIE3.Tick

        Try

            Dim iAR() As String
            Dim intCounter As Int16

            ' Any difference in the joined string, including the windows appearing in another
            ' order, rescans every current folder and not only the new ones.
            If LastIEPath <> NowIEPath Then
                ' Clearing UserClose keeps a stop from an earlier round from aborting this one;
                ' the loop exits as soon as it becomes True.
                UserClose = False
                LastIEPath = NowIEPath

                If LastIEPath <> "" Then
                    iAR = Split(LastIEPath, "|", , CompareMethod.Text)
                    Application.DoEvents()

                    For intCounter = 1 To UBound(iAR)
                        NCount = 0
                        If iAR(intCounter) <> Environment.SystemDirectory Then

                            If UserClose = True Then Exit For
                            ' A path containing lowercase "system32" ends the whole loop, so the
                            ' folders after it in the list are not scanned this round.
                            If iAR(intCounter).Contains("system32") Then Exit For
                            SearchFile.DoCmdSearchFolder(iAR(intCounter))
                        End If
                    Next
                End If
            Else
                ' With nothing changed, tmIE2 is re-enabled so polling continues.
                tmIE2.Enabled = True
            End If
        Catch ex As Exception
            Engine32.onLog("RNT : tmIE3 Tick", ex.Message)
        End Try

    End Sub


    Private Sub tmIE4_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmIE4.Tick
        Try

            ' When no shell windows are open and a scan has happened, stop_Scan is raised and the
            ' alert is hidden; once any window is open the flag is cleared.
            If UserClose = False Then

                If shellWindows.Count = 0 Then
                    AlertWindow.Hide()
                    If nowScanne = True Then stop_Scan = True
                End If

                If shellWindows.Count > 0 Then
                    stop_Scan = False
                End If

            End If

            ' Called on every tick so the form stays hidden.
            Me.Hide()
        Catch ex As Exception
            Engine32.onLog("RNT : tmIE4 Tick", ex.Message)

        End Try




    End Sub

    Private Sub tsMnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsMnuExit.Click
        Me.Close()
    End Sub

    Friend WithEvents Engine32 As TEngine.cEngine32
    Private Sub Engine32_onVirusFound(ByRef nFileName As String, ByVal nFileInfo As TEngine.cFileInfo) Handles Engine32.onVirusFound
        Try


            ' The whole of tblHistory is loaded so that the dataset has the table's schema;
            ' OleDbCommandBuilder then derives the INSERT command from this SELECT.
            uSQL = "SELECT * From tblHistory;"
            ucmd.CommandText = uSQL
            ucmd.Connection = Engine32.CuConn
            uadp.SelectCommand = ucmd
            udts.Clear()
            uadp.Fill(udts)
            With nFileInfo
                ' infound2 counts detections across the run and is the number shown in the alert.
                infound2 += 1
                AlertWindow.Display(infound2, .FilePath, "yes")
                Dim cb As New OleDb.OleDbCommandBuilder(uadp)
                Dim dr As DataRow

                dr = udts.Tables(0).NewRow
                dr("Filename") = .FileName
                dr("FilePath") = .FilePath
                dr("VirusID") = nFileInfo.VirusID
                dr("VirusAlias") = nFileInfo.VirusAlias
                dr("VirusType") = .VirusType
                dr("VirusAction") = .VirusAction
                dr("VirusClean") = .VirusClean
                ' Date and time are stored as separate strings in the current culture's short-date
                ' and long-time formats.
                dr("tDate") = Date.Now.ToShortDateString
                dr("tTime") = Date.Now.ToLongTimeString
                dr("VirusPakin") = .VirusPakin
                dr("FileBackup") = .BackUpZip
                dr("isZipFile") = .FileZipFile
                udts.Tables(0).Rows.Add(dr)
                ' GetChanges passes only the newly added row to Update, and AcceptChanges then
                ' marks it as saved in the local dataset.
                uadp.Update(udts.GetChanges)
                udts.AcceptChanges()

            End With
            udts.Dispose()
            uadp.Dispose()
            ucmd.Dispose()
            System.Threading.Thread.Sleep(10)
        Catch ex As Exception
            Engine32.onLog("RNT : Engine32 onVirusFound", ex.Message)
        End Try
    End Sub

    Public WithEvents TWatchClass As TWatch.TWatcher
    Private Sub TWatchClass_File_Changed(ByVal srtPath As String, ByVal strName As String, ByVal strType As String) Handles TWatchClass.File_Changed
        Try
            ' The change flag is tested, but no action follows for changed files.
            If Engine32.SBehChange = True Then
            End If
        Catch ex As Exception
            Engine32.onLog("RNT : Engine32 onVirusFound", ex.Message)
        End Try
    End Sub

    Private Sub TWatchClass_File_Created(ByVal srtPath As String, ByVal strName As String, ByVal strType As String) Handles TWatchClass.File_Created
        Try
            If Engine32.SBehCreate = True Then
                ' A created file triggers a rescan of its whole folder srtPath, not just the file
                ' in strName; the delete and rename handlers below do the same.
                SearchFile.DoCmdSearchFolder(srtPath)
            End If
        Catch ex As Exception
            Engine32.onLog("RNT : TWatchClass File Created", ex.Message)
        End Try
    End Sub

    Private Sub TWatchClass_File_Deleted(ByVal srtPath As String, ByVal strName As String, ByVal strType As String) Handles TWatchClass.File_Deleted
        Try
            If Engine32.SBehDelete = True Then
                SearchFile.DoCmdSearchFolder(srtPath)
            End If
        Catch ex As Exception
            Engine32.onLog("RNT : TWatchClass File Deleted", ex.Message)
        End Try
    End Sub

    Private Sub TWatchClass_File_Renamed(ByVal srtPath As String, ByVal strName As String, ByVal strType As String) Handles TWatchClass.File_Renamed
        Try

            If Engine32.SBehRename = True Then
                SearchFile.DoCmdSearchFolder(srtPath)
            End If
        Catch ex As Exception
            Engine32.onLog("RNT : TWatchClass File Renamed", ex.Message)
        End Try
    End Sub

End Class
