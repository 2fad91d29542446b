Imports System.IO
Imports System.Security.AccessControl
Imports TEngine

''' <summary>
''' The directory helpers read a folder's whole access list, change one rule and write it all back.
''' A rule built without inheritance flags covers only the folder itself. Removing an absent rule
''' changes nothing.
''' </summary>
Module mMain
   Private a1 As Long
   Private a3 As Long
   Private a2 As Long
   Private f1 As Long
   Private f2 As Long
   Private a4 As Long

   Public Engine As cEngine32

   Public m_iActiveAlertWindows As Integer

   ''' <summary>The alert windows' stacking slots, one bit each in m_iActiveAlertWindows.</summary>
   Public Enum eAlertWindowPos
      enum_Window1 = 1
      enum_Window2 = 2
      enum_Window3 = 4
      enum_Window4 = 8
      enum_Window5 = 16
      enum_Window6 = 32
      enum_Window7 = 64
      enum_Window8 = 128
   End Enum

   ' solves the looping through the 2 possible nulls into one function
   Public Function NotNull(ByVal objStr As String) As String
      ' VB string equality treats Nothing and "" alike, so both return "". Any other text is
      ' returned unchanged.
      If objStr = Nothing Then
         NotNull = ""
      Else
         NotNull = objStr
      End If
   End Function

   ' adds a security item into a folder based on the allowed arguments
   Public Sub AddDirectorySecurity(ByVal FileName As String, ByVal Account As String, ByVal Rights As FileSystemRights, ByVal ControlType As AccessControlType)
      ' Create a new DirectoryInfo object.
      Dim dInfo As New DirectoryInfo(FileName)

      ' Get a DirectorySecurity object that represents the 
      ' current security settings.
      Dim dSecurity As DirectorySecurity = dInfo.GetAccessControl

      ' Add the FileSystemAccessRule to the security settings. 
      dSecurity.AddAccessRule(New FileSystemAccessRule(Account, Rights, ControlType))

      ' Set the new access settings.
      dInfo.SetAccessControl(dSecurity)

   End Sub

    ' removes any access rules from a directory
   Public Sub RemoveDirectorySecurity(ByVal FileName As String, ByVal Account As String, ByVal Rights As FileSystemRights, ByVal ControlType As AccessControlType)
        ' Create a new DirectoryInfo object.
        Dim dInfo As New DirectoryInfo(FileName)

        ' Get a DirectorySecurity object that represents the 
        ' current security settings.
        Dim dSecurity As DirectorySecurity = dInfo.GetAccessControl

        ' Remove the FileSystemAccessRule from the security settings.
        dSecurity.RemoveAccessRule(New FileSystemAccessRule(Account, Rights, ControlType))

        ' Set the new access settings.
        dInfo.SetAccessControl(dSecurity)

    End Sub

    ' url handler (domain name retrieval)
   Public Function sURLDomain(ByVal sWork As String) As String
        ' Needs an absolute URI. Relative or malformed text throws UriFormatException. The host
        ' excludes scheme, port and path.
        Dim u As New Uri(sWork)
        MsgBox(u.Host)
        Return u.Host
    End Function
End Module
