' Stand-in for the Windows shell's COM library (Shell32), for the one thing the suite asks of it: the
' target and arguments of a shortcut. They are read from the .lnk file itself (the shell-link binary
' format). Only the members the suite calls.
Imports System.Text

Namespace Shell32

    Public Class Shell
        Public Function [NameSpace](ByVal folder As Object) As Folder
            Return New Folder(CStr(folder))
        End Function
    End Class

    Public Class Folder
        Private ReadOnly path As String

        Friend Sub New(ByVal path As String)
            Me.path = path
        End Sub

        Public Function ParseName(ByVal name As String) As FolderItem
            Return New FolderItem(IO.Path.Combine(path.Replace("\", "/"), name))
        End Function
    End Class

    Public Class FolderItem
        Private ReadOnly path As String

        Friend Sub New(ByVal path As String)
            Me.path = path
        End Sub

        Public ReadOnly Property GetLink As ShellLinkObject
            Get
                Return New ShellLinkObject(IO.File.ReadAllBytes(path))
            End Get
        End Property
    End Class

    Public Class ShellLinkObject
        Public ReadOnly Path As String = ""
        Public ReadOnly Arguments As String = ""

        ' Header (76 bytes, flags at 20), then the ID list, the link info (local base path and
        ' common path suffix), and the strings: name, relative path, working folder, arguments.
        Friend Sub New(ByVal data() As Byte)
            If data.Length < 76 OrElse BitConverter.ToInt32(data, 0) <> &H4C Then Throw New IO.InvalidDataException("Not a shell link.")
            Dim flags As Integer = BitConverter.ToInt32(data, 20)
            Dim pos As Integer = 76
            If (flags And &H1) <> 0 Then pos += 2 + BitConverter.ToUInt16(data, pos)
            If (flags And &H2) <> 0 Then
                Dim infoSize As Integer = BitConverter.ToInt32(data, pos)
                If (BitConverter.ToInt32(data, pos + 8) And &H1) <> 0 Then
                    Path = AnsiZ(data, pos + BitConverter.ToInt32(data, pos + 16)) & AnsiZ(data, pos + BitConverter.ToInt32(data, pos + 24))
                End If
                pos += infoSize
            End If
            Dim unicode As Boolean = (flags And &H80) <> 0
            Dim relativePath As String = ""
            For Each bit As Integer In New Integer() {&H4, &H8, &H10, &H20}
                If (flags And bit) = 0 Then Continue For
                Dim count As Integer = BitConverter.ToUInt16(data, pos)
                Dim length As Integer = If(unicode, count * 2, count)
                Dim text As String = If(unicode, Encoding.Unicode, Encoding.Default).GetString(data, pos + 2, length)
                pos += 2 + length
                If bit = &H8 Then relativePath = text
                If bit = &H20 Then Arguments = text
            Next
            If Path = "" Then Path = relativePath
        End Sub

        Private Shared Function AnsiZ(ByVal data() As Byte, ByVal start As Integer) As String
            Dim finish As Integer = Array.IndexOf(data, CByte(0), start)
            Return Encoding.Default.GetString(data, start, finish - start)
        End Function
    End Class

End Namespace
