Imports System.Security.Principal
''' <summary>
''' Whether this process runs with the administrator's rights (on Mono under Linux: as root).
''' </summary>
Public Class AdminRight
    Public Shared Function IsRunningAsAdmin() As Boolean
        Dim principal As New WindowsPrincipal(WindowsIdentity.GetCurrent())
        Return principal.IsInRole(WindowsBuiltInRole.Administrator)
    End Function
End Class
