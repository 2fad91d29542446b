' Stand-in for the shell's window list (SHDocVw, a COM library of Windows): the windows are the lines of
' the TAV_WINDOWS file (see WindowList.vb). Only the members the suite calls.
Namespace SHDocVw

    Public Class ShellWindows
        Implements IEnumerable

        Public ReadOnly Property Count As Integer
            Get
                Return WindowList.Windows().Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim list As New List(Of InternetExplorer)
            Dim windows As List(Of String()) = WindowList.Windows()
            For i As Integer = 0 To windows.Count - 1
                list.Add(New InternetExplorer(i, windows(i)(0), windows(i)(1)))
            Next
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class InternetExplorer
        Private ReadOnly index As Integer
        Public ReadOnly Property FullName As String
        Public Property LocationURL As String

        Friend Sub New(ByVal index As Integer, ByVal fullName As String, ByVal address As String)
            Me.index = index
            Me.FullName = fullName
            LocationURL = address
        End Sub

        Public Sub Navigate(ByVal url As String)
            WindowList.Navigate(index, url)
            LocationURL = url
        End Sub
    End Class

End Namespace
