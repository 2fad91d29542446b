''' <summary>
''' One process found by the hidden-process search: its id and the path of its program.
''' </summary>
Public Class processInfos
    Public Property Pid As Integer
    Public Property Path As String
End Class

''' <summary>
''' Finds the processes that hide from the process list.
''' </summary>
Public Class cProcess
    ''' <summary>The highest process id that is asked for.</summary>
    Private Const MaxPid As Integer = 65535

    ''' <summary>
    ''' Asks for every process id in turn and keeps those that answer but are missing from the
    ''' process list, keyed by their id.
    ''' </summary>
    Public Function getHiddenPidList_bruteforce_method() As Dictionary(Of String, processInfos)
        Dim listed As New HashSet(Of Integer)(Process.GetProcesses().Select(Function(p) p.Id))
        Dim hidden As New Dictionary(Of String, processInfos)
        For pid As Integer = 0 To MaxPid
            If listed.Contains(pid) Then Continue For
            Dim p As Process
            Dim status As String = "/proc/" & pid & "/status"
            Try
                p = Process.GetProcessById(pid)
                ' On Linux /proc/<id> answers for a thread too; its status names another process as group leader.
                If IO.File.Exists(status) AndAlso Not IO.File.ReadAllText(status).Contains("Tgid:" & vbTab & pid & vbLf) Then Continue For
            Catch ex As Exception
                Continue For
            End Try
            Dim path As String = ""
            Try
                path = p.MainModule.FileName
            Catch ex As Exception
            End Try
            hidden(pid.ToString()) = New processInfos With {.Pid = pid, .Path = path}
        Next
        Return hidden
    End Function
End Class
