''' <summary>
''' One registry value that the registry scan checked: where it is, and what was done to it.
''' </summary>
Public Class cRegInfo
    Public Property UserRootKey As String
    Public Property SubKey As String
    Public Property FixState As String
    Public Property ExpandValue As String
End Class
