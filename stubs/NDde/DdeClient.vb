' Stand-in for a DDE client (a Windows conversation between programs) talking to a browser: the
' browser windows are the lines of the TAV_WINDOWS file (see WindowList.vb), and the service names the
' browser's program ("Firefox" is firefox.exe). Only the members the suite calls.
Namespace NDde.Client

    Public Class DdeClient
        Private ReadOnly service As String
        Private ReadOnly topic As String
        Private window As Integer = -1

        Public Sub New(ByVal service As String, ByVal topic As String)
            Me.service = service
            Me.topic = topic
        End Sub

        Public Sub Connect()
            window = WindowList.Find(service)
            If window < 0 Then Throw New InvalidOperationException("The client failed to connect to """ & service & "|" & topic & """.")
        End Sub

        ' Item "URL" of topic WWW_GetWindowInfo answers as a browser does: "address","title","".
        Public Function Request(ByVal item As String, ByVal timeout As Integer) As String
            If window < 0 Then Throw New InvalidOperationException("The client is not connected.")
            If topic <> "WWW_GetWindowInfo" OrElse item <> "URL" Then Throw New InvalidOperationException("The client failed to request """ & item & """.")
            Return """" & WindowList.Windows()(window)(1) & ""","""","""""
        End Function

        ' The browser opens the address it is given in its window; 0 is success.
        Public Function TryExecute(ByVal command As String, ByVal timeout As Integer) As Integer
            If window < 0 Then Return 1
            WindowList.Navigate(window, command)
            Return 0
        End Function

        Public Sub Disconnect()
            window = -1
        End Sub
    End Class

End Namespace
