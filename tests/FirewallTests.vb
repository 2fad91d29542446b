Imports System.IO

''' <summary>
''' The firewall library (TFirewall), called as README's example calls it: a TFireWallClass, its block
''' list from firewall_virus, the running processes and the connections in net.log.
''' </summary>
Public Class FirewallTests

    <Fact>
    Public Sub BlockListHoldsTheNamesOfFirewallVirus()
        Dim firewall As New TFirewall.TFireWallClass()
        OpenBehindCheck(firewall.Engine32)
        Exec(firewall.Engine32.dbConn, "INSERT INTO firewall_virus (VirusName) VALUES (?)", "badproc")
        Exec(firewall.Engine32.dbConn, "INSERT INTO firewall_virus (VirusName) VALUES (?)", "worm32")
        Dim list As New ListBox
        firewall.Firewale_Block(list)
        Assert.Equal({"badproc", "worm32"}, list.Items.Cast(Of String)())
        Exec(firewall.Engine32.dbConn, "DELETE FROM firewall_virus")
        firewall.Engine32.dbConn.Close()
        firewall.Engine32.CuConn.Close()
    End Sub

    <Fact>
    Public Sub CheckBlockKillsTheListedProcessesAndRaisesTheCount()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "tavfw" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(folder)
        File.Copy("/bin/sleep", Path.Combine(folder, "tavfwblocked"))
        Process.Start("chmod", "+x " & Path.Combine(folder, "tavfwblocked")).WaitForExit()
        Dim blocked As Process = Process.Start(Path.Combine(folder, "tavfwblocked"), "60")
        Try
            Dim firewall As New TFirewall.TFireWallClass()
            Dim counts As New List(Of Integer)
            AddHandler firewall.onBlock, Sub(ByRef name As String, ByRef count As Integer) counts.Add(count)
            Dim list As New ListBox
            firewall.Cheak_Block(list) ' an empty list: the count as it stands
            list.Items.Add("tavfwblocked")
            firewall.Cheak_Block(list)
            Assert.Equal({0, 1}, counts)
            Assert.True(blocked.WaitForExit(5000))
        Finally
            If Not blocked.HasExited Then blocked.Kill()
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub ProcessListsHoldTheRunningProcesses()
        ' A process of one thread, whose count cannot change while the list is read.
        Using listed As Process = Process.Start("/bin/sleep", "60")
            Try
                Dim firewall As New TFirewall.TFireWallClass()
                Dim view As New ListView
                firewall.enumproc(view)
                Dim row As ListViewItem = view.Items.Cast(Of ListViewItem)().Single(Function(r) r.SubItems(1).Text = CStr(listed.Id))
                Assert.Equal(listed.ProcessName, row.Text)
                Assert.Equal("1", row.SubItems(2).Text)
                Assert.Equal(listed.MainModule.FileName, row.SubItems(3).Text)
                Dim combo As New ComboBox
                firewall.GetprocCMB(combo)
                Assert.Contains(listed.ProcessName, combo.Items.Cast(Of String)())
            Finally
                listed.Kill()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' net.log in the application folder, in netstat's layout (four header lines): one row a TCP
    ''' connection, with its owning process; reading ends at the first line that is not TCP. The empty file
    ''' that New() makes lists none.
    ''' </summary>
    <Fact>
    Public Sub ConnectionsInNetLogAreListedWithTheirProcess()
        Dim self As Process = Process.GetCurrentProcess()
        File.Delete(Path.Combine(App, "net.log"))
        Dim firewall As New TFirewall.TFireWallClass()
        Dim view As New ListView
        firewall.listrmproc(view) ' the empty net.log that New() made
        Assert.Empty(view.Items)
        Dim line As String = "  {0,-7}{1,-23}{2,-23}{3,-16}{4}"
        File.WriteAllLines(Path.Combine(App, "net.log"), {"", "Active Connections", "",
            String.Format(line, "Proto", "Local Address", "Foreign Address", "State", "PID"),
            String.Format(line, "TCP", "127.0.0.1:5000", "127.0.0.1:51000", "ESTABLISHED", self.Id),
            String.Format(line, "TCP", "0.0.0.0:135", "0.0.0.0:0", "LISTENING", self.Id),
            String.Format(line, "UDP", "0.0.0.0:500", "*:*", "", self.Id),
            String.Format(line, "TCP", "0.0.0.0:445", "0.0.0.0:0", "LISTENING", self.Id)})
        Try
            firewall.listrmproc(view)
            Assert.Equal(2, view.Items.Count)
            Assert.Equal({CStr(self.Id), "TCP", "127.0.0.1:5000", "127.0.0.1:51000", "ESTABLISHED", self.ProcessName},
                         view.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))
            Assert.Equal("0.0.0.0:135", view.Items(1).SubItems(2).Text)
        Finally
            File.Delete(Path.Combine(App, "net.log"))
        End Try
    End Sub

End Class
