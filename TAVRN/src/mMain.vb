Imports System.IO.Directory
Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Security.AccessControl
''' <summary>
''' State shared between the form's timers and scan handlers.
''' </summary>
Module mMain
    ''' <summary>
    ''' tmIE3 resets this to False before each rescan and stops its folder loop when it turns True.
    ''' </summary>
    Public UserClose As Boolean = False
    Public inCounter, infound2 As Long
    Public Engine As TEngine.cEngine32

    ''' <summary>
    ''' VB string equality treats Nothing and "" as equal, so both give "" and any other value is
    ''' returned unchanged.
    ''' </summary>
    Public Function NotNull(ByVal objStr As String) As String
        If objStr = (vbNullString) Then
            Return ""
        Else
            Return objStr
        End If
    End Function

    ' Adds an ACL entry on the specified directory for the specified account.
    Public Sub AddDirectorySecurity(ByVal FileName As String, ByVal Account As String, ByVal Rights As FileSystemRights, ByVal ControlType As AccessControlType)
        ' Create a new DirectoryInfo object.
        Dim dInfo As New DirectoryInfo(FileName)

        ' Get a DirectorySecurity object that represents the 
        ' current security settings.
        Dim dSecurity As DirectorySecurity = dInfo.GetAccessControl()

        ' Add the FileSystemAccessRule to the security settings. 
        dSecurity.AddAccessRule(New FileSystemAccessRule(Account, Rights, ControlType))

        ' Set the new access settings.
        dInfo.SetAccessControl(dSecurity)

    End Sub

    ''' <summary>
    ''' Removes only a rule that matches the account, rights and control type given.
    ''' </summary>
    Public Sub RemoveDirectorySecurity(ByVal FileName As String, ByVal Account As String, ByVal Rights As FileSystemRights, ByVal ControlType As AccessControlType)

        ' Create a new DirectoryInfo object.
        Dim dInfo As New DirectoryInfo(FileName)

        ' Get a DirectorySecurity object that represents the 
        ' current security settings.
        Dim dSecurity As DirectorySecurity = dInfo.GetAccessControl()

        ' Remove the FileSystemAccessRule from the security settings. 
        dSecurity.RemoveAccessRule(New FileSystemAccessRule(Account, Rights, ControlType))

        ' Set the new access settings.
        dInfo.SetAccessControl(dSecurity)
    End Sub

    Private StartMillisecond As Long
    Private StartSecond As Long
    Private a2 As Long
    Private f1 As Long
    Private f2 As Long
    Private a4 As Long


    ''' <summary>
    ''' True if any line of regbase.txt contains SearchText, ignoring case. For example, "abc.exe"
    ''' matches a line "X ABC.EXE". A missing or unreadable file shows a message box and returns
    ''' False.
    ''' </summary>
    Public Function yes_vir_registry(ByVal SearchText As String) As Boolean
        Dim RegEntry As Boolean
        Try
            RegEntry = False
            StartMillisecond = 0
            StartMillisecond = DateTime.Now.Millisecond
            StartSecond = 0
            StartSecond = DateTime.Now.Second
            Using Reader As New StreamReader(Application.StartupPath + "\regbase.txt")
                Dim TextLine As String
                Dim FoundAt As Integer
                Do
                    TextLine = Reader.ReadLine()
                    ' The match is checked before the end-of-file test, and at end of file the
                    ' line is Nothing, which gives 0 here, so the loop ends without a match.
                    FoundAt = InStr(1, UCase(TextLine), UCase(SearchText))
                    If FoundAt <> 0 Then
                        Dim lvi As New ListViewItem(SearchText, 0)
                        lvi.SubItems.Add("HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Image File Execution Options")
                        lvi.SubItems.Add("Delete")
                        lvi.SubItems.Add("Registry")
                        RegEntry = True
                        Reader.Close()
                        Exit Do
                    End If
                    If TextLine Is Nothing Then
                        Reader.Close()
                        Exit Do
                    End If
                Loop
            End Using
        Catch ex As Exception
            MsgBox("Unknow problem with bases registry entries")
        End Try
        Return RegEntry
    End Function


End Module
