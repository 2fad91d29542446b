' Stand-in for the list of open shell and browser windows that Windows keeps: one plain text file,
' named by the environment variable TAV_WINDOWS, one window a line: "<program path>|<address>".
' No variable or no file means no windows. Compiled into the SHDocVw and NDde stand-ins.
Friend Module WindowList

    Private Function ListFile() As String
        Return Environment.GetEnvironmentVariable("TAV_WINDOWS")
    End Function

    ' Each window as {program path, address}.
    Friend Function Windows() As List(Of String())
        Dim list As New List(Of String())
        Dim file As String = ListFile()
        If String.IsNullOrEmpty(file) OrElse Not IO.File.Exists(file) Then Return list
        For Each line As String In IO.File.ReadAllLines(file)
            Dim parts() As String = line.Split(New Char() {"|"c}, 2)
            If parts.Length = 2 Then list.Add(parts)
        Next
        Return list
    End Function

    ' Rewrites the address of the index-th window, so that a redirect can be read back.
    Friend Sub Navigate(ByVal index As Integer, ByVal address As String)
        Dim list As List(Of String()) = Windows()
        If index >= list.Count Then Return
        list(index)(1) = address
        IO.File.WriteAllLines(ListFile(), list.Select(Function(w) w(0) & "|" & w(1)).ToArray())
    End Sub

    ' The index of the first window whose program file name is the given name, or -1.
    Friend Function Find(ByVal program As String) As Integer
        Dim list As List(Of String()) = Windows()
        For i As Integer = 0 To list.Count - 1
            Dim name As String = list(i)(0).Replace("\", "/")
            name = IO.Path.GetFileNameWithoutExtension(name)
            If name.Equals(program, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

End Module
