''' <summary>
''' What the URL guard's forms share about the browsers: the browser processes found, the switches
''' that stop the checking, and the address each browser shows ("" when it has no window).
''' </summary>
Module CurrentUrl
    Public proc, proc2, proc3 As Process
    Public UserOff, OffWebScann As Boolean

    ''' <summary>The running process of that name, found as the engine's GetBrowser finds it, or Nothing.</summary>
    Public Function GetBrowser(ByVal appName As String) As Process
        For Each p As Process In Process.GetProcessesByName(appName)
            If p.ProcessName = appName Then Return p
        Next
        Return Nothing
    End Function

    ''' <summary>The address of Internet Explorer's window in the shell's window list.</summary>
    Public Function GetIEUrl() As String
        For Each ie As SHDocVw.InternetExplorer In New SHDocVw.ShellWindows
            If IO.Path.GetFileNameWithoutExtension(ie.FullName).ToLower = "iexplore" Then Return ie.LocationURL
        Next
        Return ""
    End Function

    Public Function GetFirefoxUrl() As String
        Return GetDdeUrl("Firefox")
    End Function

    Public Function GetChromeUrl() As String
        Return GetDdeUrl("Chrome")
    End Function

    ''' <summary>
    ''' The first field of the browser's DDE answer ("address","title",""), the quote it starts with
    ''' left for the caller to strip.
    ''' </summary>
    Private Function GetDdeUrl(ByVal service As String) As String
        Try
            Dim dde As New NDde.Client.DdeClient(service, "WWW_GetWindowInfo")
            dde.Connect()
            Dim arr As String() = dde.Request("URL", Integer.MaxValue).Split(New String() {""","""}, StringSplitOptions.RemoveEmptyEntries)
            dde.Disconnect()
            Return arr(0)
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Module
