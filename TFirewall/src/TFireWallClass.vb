' Kills running processes whose names appear in a block list read from the engine's database, and
' fills WinForms controls with process and connection listings. Firewale_Block loads the names
' from the firewall_virus table into a ListBox, which Cheak_Block then reads as its block list,
' reporting its cumulative kill count through the onBlock event. The constructor makes sure
' net.log exists so that listrmproc, which parses that file's TCP rows into a ListView, can open
' it for input. The remaining methods list the current processes into a ListView or a ComboBox.
Imports System.Diagnostics
Imports OleDb
Imports System.Windows.Forms
Imports TEngine
Public Class TFireWallClass
    Dim dlllpw As String
    Dim dlllok As Boolean
    Dim colTipeFile As New Collection
    ''' <summary>
    ''' Total number of matches Cheak_Block has killed over this object's lifetime; it is never
    ''' reset, so each onBlock event reports the running total.
    ''' </summary>
    Dim blockcount As Integer
    Friend WithEvents Engine32 As New cEngine32
    Event onBlock(ByRef nEventName As String, ByRef nCounr As Integer)
    Sub New()
        Dim netLog As String = My.Application.Info.DirectoryPath + "\net.log"
        If IO.File.Exists(netLog) = False Then
            ' Dispose closes the stream that Create returns, so the empty file is not left open
            ' when listrmproc later opens it.
            IO.File.Create(netLog).Dispose()
        End If

    End Sub
    Public Sub Firewale_Block(ByVal ls As Windows.Forms.ListBox)
        ' Any failure jumps to label 100, where it is logged through Engine32.onLog instead of
        ' being raised to the caller.
        On Error GoTo 100
        Engine32.LoadDataBase(Engine32.pw)
        Dim dbcmd As New OleDbCommand()
        Dim dbadp As New OleDbDataAdapter
        Dim dbds As New DataSet
        Dim dbQry As String
        Dim i, c As Integer
        ls.Items.Clear()
        dbQry = "SELECT * From firewall_virus;"


        dbcmd.CommandText = dbQry
        dbcmd.Connection = Engine32.dbConn
        dbadp.SelectCommand = dbcmd
        dbds.Clear()
        dbadp.Fill(dbds)
        If dbds.Tables(0).Rows.Count > 0 Then
            c = dbds.Tables(0).Rows.Count - 1
            With dbds

                For i = 0 To c

                    With .Tables(0)
                        ls.Items.Add(.Rows(i).Item("VirusName"))
                        ' Unlike the ListBox, colTipeFile is not cleared first, so each call
                        ' appends every name again.
                        colTipeFile.Add(.Rows(i).Item("VirusName"))
                    End With
                Next
            End With
        Else

        End If
        dbds.Dispose()
        dbadp.Dispose()
        dbcmd.Dispose()
100:
        ' Err.Number stays zero when the query runs through, so only a real error is logged.
        If Err.Number > 0 Then
            Engine32.onLog("TFirewall : Firewale Block", Err.Description)
        End If
    End Sub
    Public Sub Cheak_Block(ByVal ls As Windows.Forms.ListBox)
        ' With an empty list nothing is scanned, but the event still fires so listeners receive
        ' the current count.
        If ls.Items.Count = 0 Then
            System.Windows.Forms.Application.DoEvents()
            RaiseEvent onBlock("Enable Firewall", CStr(blockcount))
            Exit Sub
        End If

        Dim processName As String
        Dim p As Process()
        Dim i As Integer
        For i = 0 To ls.Items.Count - 1
            On Error Resume Next


            Dim TheRunningProcess As Diagnostics.Process
            Dim BlockName As String = ls.Items(i)
            ' A fresh snapshot is taken for every blocked name, and matching is exact equality
            ' against ProcessName, which has no file extension.
            p = Diagnostics.Process.GetProcesses

            For Each TheRunningProcess In p
                ' A process whose name cannot be read (one that has exited) must not keep the last name.
                processName = ""
                processName = TheRunningProcess.ProcessName
                If processName = BlockName Then
                    TheRunningProcess.CloseMainWindow()
                    TheRunningProcess.Kill()
                    ' Under Resume Next a Kill that throws still reaches this line, so the count
                    ' tallies matches rather than confirmed kills.
                    blockcount = blockcount + 1
                End If
            Next
        Next
        RaiseEvent onBlock("Enable Firewall", CStr(blockcount))
    End Sub

    Public Sub enumproc(ByVal liv As Windows.Forms.ListView)
        liv.Items.Clear()
        Dim p As Process() = Process.GetProcesses
        For Each s As Process In p
            On Error Resume Next
            Dim item As New ListViewItem(s.ProcessName, 0)
            item.SubItems.Add(s.Id)
            item.SubItems.Add(s.Threads.Count.ToString)
            ' If the main module cannot be read, Resume Next skips this column and the item is
            ' still added with only three columns.
            item.SubItems.Add(s.MainModule.FileName)
            liv.Items.AddRange(New ListViewItem() {item})
        Next
    End Sub
    Public Sub GetprocCMB(ByVal cmb As Windows.Forms.ComboBox)
        cmb.Items.Clear()
        Dim p As Process() = Process.GetProcesses
        For Each s As Process In p
            On Error Resume Next
            cmb.Items.Add(s.ProcessName)
        Next
    End Sub
    Public Sub listrmproc(ByVal liv As Windows.Forms.ListView)


        liv.Items.Clear()
        Dim lineString() As String
        Dim file As Integer, strText, protocol, localAddress, foreignAddress, state, processId As String
        file = FreeFile()
        ' The constructor guarantees this file exists; an empty file yields no rows and the
        ' ListView is left empty.
        FileOpen(file, My.Application.Info.DirectoryPath + "\net.log", OpenMode.Input)

        'OpenMode.Input okuyum, OpenMode.Output yazma


        'Line Input kullanmamýn nedeni çünkü verileri ayný satýra yapan ip adreslerini ayýrt etmemi saðlýyor.
        'Çünkü ayrý satýrlara göre sorgulama yapýyorum.
        If Not EOF(file) Then strText = LineInput(file)
        If Not EOF(file) Then strText = LineInput(file)
        If Not EOF(file) Then strText = LineInput(file)
        If Not EOF(file) Then strText = LineInput(file)

        ' The four lines read above (as many as the file has) are header lines and are skipped.
        Do Until EOF(file)
            strText = LineInput(file)
            If strText = "" Then Continue Do
            On Error Resume Next


            ' Splitting on a single space keeps one empty token for each extra space, so
            ' lineString(4) holds the local address only when exactly four spaces separate it from
            ' the protocol.
            lineString = Split(Trim(strText), " ")
            protocol = lineString(0) 'tcp'mi diye bakýyoruz yani istenmeyen veri olup olmadýðýna.
        
            ' The first non-TCP row ends the loop, so any TCP rows after, for example, a UDP row
            ' are never listed.
            If protocol = "TCP" Then
                localAddress = Trim(lineString(4))
                ' Columns are cut at fixed offsets from the line end: the process id is the last 5
                ' characters, the state the 15 characters ending 6 before the end, and the foreign
                ' address the 22 characters ending 24 before the end. Each line must keep that exact layout.
                state = Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(strText, 21), 15)
                foreignAddress = Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(strText, 46), 22)
                processId = Microsoft.VisualBasic.Right(strText, 5)


                Dim item As New ListViewItem(Trim(processId), 2)
                item.SubItems.Add(Trim(protocol))
                item.SubItems.Add(Trim(localAddress))
                item.SubItems.Add(Trim(foreignAddress))
                item.SubItems.Add(Trim(state))
                ' processId is converted from text; if it is not numeric or that process has
                ' exited, Resume Next skips this column but the item is still added.
                item.SubItems.Add(Diagnostics.Process.GetProcessById(processId).ProcessName)
                liv.Items.AddRange(New ListViewItem() {item})
            Else : Exit Do
            End If
        Loop

        FileClose(file)

    End Sub
  
End Class
