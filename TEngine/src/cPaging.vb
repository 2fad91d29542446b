' Maps a whole file into memory through the Win32 file-mapping calls and hands that memory to
' FindFromPTR2 from AVIGptr.dll to look for a text pattern. OpenPageFile, SearchOneIn and
' ClosePageFile share the handle, length and address fields, so the order is open, then search,
' then close, with only one file mapped at a time. SearchInOneFile runs that sequence for one file
' and returns 1 for found, 0 for not found or any failure, and -1 when the search itself errors.
' isMeAvailabe uses it as a self-test on a file it writes itself.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Friend Class cPaging

    Private Declare Function FindFromPTR2 Lib "AVIGptr.dll" (ByVal PARAM1 As Integer, ByVal PARAM2 As Integer, ByVal PARAM3 As String, ByVal PARAM4 As Integer) As Integer
    Private Declare Sub ZeroMemory Lib "kernel32.dll" Alias "RtlZeroMemory" (ByRef Destination As Integer, ByVal Length As Integer)
    Private Declare Sub FillMemory Lib "kernel32.dll" Alias "RtlFillMemory" (ByVal Destination As Integer, ByVal Length As Integer, ByVal Fill As Byte)
    Private Declare Function GetFileSize Lib "kernel32" (ByVal hFile As Integer, ByRef lpFileSizeHigh As Integer) As Integer

    Private Declare Function CreateFile Lib "kernel32" Alias "CreateFileA" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByRef lpSecurityAttributes As Integer, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As Integer
    Private Declare Function CreateFileMapping Lib "kernel32" Alias "CreateFileMappingA" (ByVal hFile As Integer, ByRef lpFileMappigAttributes As Integer, ByVal flProtect As Integer, ByVal dwMaximumSizeHigh As Integer, ByVal dwMaximumSizeLow As Integer, ByVal lpName As String) As Integer
    Private Declare Function OpenFileMapping Lib "kernel32" Alias "OpenFileMappingA" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal lpName As String) As Integer
    Private Declare Function MapViewOfFileEx Lib "kernel32" (ByVal hFileMappingObject As Integer, ByVal dwDesiredAccess As Integer, ByVal dwFileOffsetHigh As Integer, ByVal dwFileOffsetLow As Integer, ByVal dwNumberOfBytesToMap As Integer, ByRef lpBaseMemPointer As Integer) As Integer
    Private Declare Function MapViewOfFile Lib "kernel32" (ByVal hFileMappingObject As Integer, ByVal dwDesiredAccess As Integer, ByVal dwFileOffsetHigh As Integer, ByVal dwFileOffsetLow As Integer, ByVal dwNumberOfBytesToMap As Integer) As Integer
    Private Declare Function UnmapViewOfFile Lib "kernel32" (ByVal lpBaseMemPointer As Integer) As Integer
    Private Declare Function FlushViewOfFile Lib "kernel32" (ByVal lpBaseAddress As Integer, ByVal dwNumberOfBytesToFlush As Integer) As Integer

    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer

    Private Const MOVEFILE_REPLACE_EXISTING As Short = 1

    Private Const FILE_ATTRIBUTE_TEMPORARY As Short = &H100S
    Private Const FILE_ATTRIBUTE_READONLY As Short = 1
    Private Const FILE_ATTRIBUTE_NORMAL As Short = &H80S

    Private Const FILE_BEGIN As Short = &H0


    Private Const FILE_SHARE_READ As Short = &H1
    Private Const FILE_SHARE_WRITE As Short = &H2
    Private Const FILE_SHARE_NONE As Short = 0
    Private Const FILE_SHARE_READWRITE As Short = &H1 Or &H2

    Private Const CREATE_NEW As Short = 1
    Private Const CREATE_ALWAYS As Short = 2
    Private Const OPEN_EXISTING As Short = 3
    Private Const OPEN_ALWAYS As Short = 4
    Private Const APPEND_EXISTING As Short = 5


    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const GENERIC_READWRITE As Integer = &H80000000 Or &H40000000
    Private Const GENERIC_ALL As Integer = &H10000000

    Private Const PageNoAccess As Short = 1
    Private Const PageReadOnly As Short = 2
    Private Const PageReadWrite As Short = 4
    Private Const PageWrite As Short = 8
    Private Const PageExecute As Short = 16
    Private Const PageExecuteRead As Short = 32
    Private Const PageExecuteReadWrite As Short = 64
    Private Const PageExecuteWrite As Short = 128
    Private Const PageGuard As Short = 256
    Private Const PageNoCache As Short = 512

    Private Const FileMapCopy As Short = &H1
    Private Const FileMapQuery As Short = &H1
    Private Const FileMapWrite As Short = &H2
    Private Const FileMapRead As Short = &H4
    Private Const FileMapReadWrite As Short = 2 Or &H4
    Private Const FileMapExtendedReadWrite As Short = 4 Or &H2 Or &H1
    Private Const FileMapAll As Integer = &HF0000 Or &H1 Or &H2 Or &H4 Or &H8 Or &H10


    ''' <summary>
    ''' Together with the fields below, this is state shared between OpenPageFile and ClosePageFile;
    ''' addresses and handles are kept in 32-bit Integer fields.
    ''' </summary>
    Private PFileName As String
    Private FileObjectName As String
    Private FileLength As Integer
    Private FileHandle As Integer
    Private MapFileHandle As Integer
    Private AccessMemory As Integer


    'END of VB6 stuff
    Private Function OpenPageFile(ByVal FileName As String, Optional ByRef size As Integer = 0, Optional ByRef Value As Byte = 0) As Boolean
        Dim OldLength As Integer
        On Error GoTo ErrorHandler
        ' Any earlier mapping is released first, because the fields can hold only one open file.
        ClosePageFile()
        ' OPEN_ALWAYS creates the file when it is missing.
        ' Sharing read and write lets other processes keep the file open meanwhile.
        FileHandle = CreateFile(FileName, GENERIC_READWRITE, FILE_SHARE_READWRITE, 0, OPEN_ALWAYS, FILE_ATTRIBUTE_NORMAL, 0)
        ' The mapping object is named after the handle number; Str adds a leading space for
        ' positive values, so handle 1234 gives " 1234".
        FileObjectName = Str(FileHandle)

        FileLength = GetFileSize(FileHandle, 0)
        OldLength = FileLength
        ' A non-zero size makes the mapping larger than the file, which grows the file on disk;
        ' for example, a 100-byte file with size 20 gives a 120-byte mapping.
        FileLength += size
        MapFileHandle = CreateFileMapping(FileHandle, 0, PageReadWrite, 0, FileLength, FileObjectName)
        ' A length of 0 maps the whole mapping object, so the view covers FileLength bytes.
        AccessMemory = MapViewOfFile(MapFileHandle, FileMapRead Or FileMapWrite, 0, 0, 0)
        If size Then
            ' Fills only the added tail: in the 100 + 20 example, bytes 100 to 119 are set to
            ' Value.
            FillMemory(AccessMemory + OldLength, size, Value)
        End If
        PFileName = FileName
        ' The Win32 calls report failure through their return values rather than by raising
        ' errors, so True here does not prove the mapping succeeded. SearchInOneFile therefore
        ' also checks AccessMemory.
        Return True
' Reached only when an error is raised, because the success path has already returned.
ErrorHandler:
        Return False
    End Function

    Private Sub Class_Terminate_Renamed()
        ClosePageFile()
    End Sub


    ''' <summary>
    ''' Flushes and unmaps the view before closing the mapping handle and then the file handle. Errors are
    ''' ignored, so calling this with nothing open does not throw. All fields return to 0.
    ''' </summary>
    Public Function ClosePageFile()
        On Error Resume Next
        FlushViewOfFile(AccessMemory, FileLength)
        UnmapViewOfFile(AccessMemory)
        CloseHandle(MapFileHandle)
        CloseHandle(FileHandle)
        PFileName = ""
        FileObjectName = ""
        FileLength = 0
        FileHandle = 0
        MapFileHandle = 0
        AccessMemory = 0
    End Function


    Private Function SearchOneIn(ByVal Pattern As String) As Integer
        On Error GoTo ErrorHandler
        Dim UpperMem, Res As Integer

        ' UpperMem minus AccessMemory on the next line is simply FileLength, so the whole mapped
        ' view is searched.
        UpperMem = AccessMemory + FileLength

        Res = FindFromPTR2(AccessMemory, UpperMem - AccessMemory, Pattern, Len(Pattern))
        ' Only -1 from FindFromPTR2 counts as not found; any other result counts as a hit and
        ' returns 1.
        If Res = -1 Then
            SearchOneIn = 0
        Else
            SearchOneIn = 1
        End If

        Exit Function

ErrorHandler:
        SearchOneIn = -1
    End Function

    Public Function isMeAvailabe() As Boolean
        On Error Resume Next
        Dim result As Integer, fPath As String
        ' The probe file sits next to the executable and contains the word "community", so a
        ' working search must return 1 for it.
        fPath = My.Application.Info.DirectoryPath & "\check.ptr"
        ' File number 1 is fixed, so it must not already be open elsewhere when this runs.
        FileOpen(1, fPath, OpenMode.Output)
        PrintLine(1, "galsator community checked")
        FileClose(1)
        ' Under On Error Resume Next, any failed step lets execution fall through, and anything
        ' other than a result of 1 gives False.
        result = SearchInOneFile(fPath, "community")
        If result = 1 Then
            isMeAvailabe = True
        Else
            isMeAvailabe = False
        End If
        ' The probe file is removed whether or not the search succeeded.
        Kill(fPath)
    End Function

    Public Function SearchInOneFile(ByVal FileName As String, ByVal Pattern As String) As Integer
        On Error GoTo ErrorHandler
        If Len(FileName) = 0 Then
            ' An empty file name leaves the result at its default of 0.
            Exit Function
        End If

        ' This avoids mapping a file that is too short to hold the pattern, for example a
        ' 10-character pattern in a 4-byte file. FileLen throws for a missing file, which leads to
        ' the handler and a result of 0.
        If Len(Pattern) > FileLen(FileName) Then
            SearchInOneFile = 0
            Exit Function
        End If

        If Me.OpenPageFile(FileName) Then
            ' A zero address means the view could not be mapped even though OpenPageFile returned
            ' True.
            If AccessMemory = 0 Then
                SearchInOneFile = 0
                Exit Function
            End If
            SearchInOneFile = SearchOneIn(Pattern)
            ClosePageFile()
        End If
        Exit Function

ErrorHandler:
        ' Turns the handler off so that an error during the cleanup below is not routed back to
        ' this label.
        On Error GoTo 0
        SearchInOneFile = 0
        ClosePageFile()
    End Function

End Class
