' Shared helpers: a string normaliser, a public TrimUrl value, and two routines that change a
' directory's access rules through the .NET access-control classes.
Imports System.Management
Imports System.Security.AccessControl
Public Module mMain

    Public Function NotNull(ByVal objStr As String) As String
        ' For strings, = Nothing is also true for "", so both Nothing and an empty string give "",
        ' and any other text comes back unchanged.
        If objStr = Nothing Then
            NotNull = ""
        Else
            NotNull = objStr
        End If
    End Function
    Public TrimUrl As String


    Public Sub AddDirectorySecurity(ByVal FileName As String, ByVal Account As String, ByVal Rights As FileSystemRights, ByVal ControlType As AccessControlType)
        Dim info As New System.IO.DirectoryInfo(FileName)
        Dim dSecurity As DirectorySecurity = info.GetAccessControl()
        ' The ACL is read, changed in memory, and takes effect only when SetAccessControl writes
        ' it back.
        dSecurity.AddAccessRule(New FileSystemAccessRule(Account, Rights, ControlType))
        info.SetAccessControl(dSecurity)
    End Sub

    Public Sub RemoveDirectorySecurity(ByVal FileName As String, ByVal Account As String, ByVal Rights As FileSystemRights, ByVal ControlType As AccessControlType)
        Dim info As New System.IO.DirectoryInfo(FileName)
        Dim dSecurity As DirectorySecurity = info.GetAccessControl()
        ' Removes the rule matching this account, rights and allow/deny type.
        dSecurity.RemoveAccessRule(New FileSystemAccessRule(Account, Rights, ControlType))
        info.SetAccessControl(dSecurity)
    End Sub
End Module
