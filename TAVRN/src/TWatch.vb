Imports System.IO

Namespace TWatch

    ''' <summary>
    ''' Watches a path and everything under it, and raises on the form's own thread the folder in which a
    ''' file was changed, created, deleted or renamed, with the file's name and the kind of change.
    ''' </summary>
    Public Class TWatcher
        Public Event File_Changed(ByVal srtPath As String, ByVal strName As String, ByVal strType As String)
        Public Event File_Created(ByVal srtPath As String, ByVal strName As String, ByVal strType As String)
        Public Event File_Deleted(ByVal srtPath As String, ByVal strName As String, ByVal strType As String)
        Public Event File_Renamed(ByVal srtPath As String, ByVal strName As String, ByVal strType As String)
        Private WithEvents Watcher As FileSystemWatcher

        Public Sub StartWatch(ByVal form As Form, ByVal path As String)
            Watcher = New FileSystemWatcher(path) With {.IncludeSubdirectories = True, .SynchronizingObject = form}
            Watcher.EnableRaisingEvents = True
        End Sub

        Private Sub Watcher_Changed(ByVal sender As Object, ByVal e As FileSystemEventArgs) Handles Watcher.Changed
            RaiseEvent File_Changed(IO.Path.GetDirectoryName(e.FullPath), e.Name, e.ChangeType.ToString)
        End Sub

        Private Sub Watcher_Created(ByVal sender As Object, ByVal e As FileSystemEventArgs) Handles Watcher.Created
            RaiseEvent File_Created(IO.Path.GetDirectoryName(e.FullPath), e.Name, e.ChangeType.ToString)
        End Sub

        Private Sub Watcher_Deleted(ByVal sender As Object, ByVal e As FileSystemEventArgs) Handles Watcher.Deleted
            RaiseEvent File_Deleted(IO.Path.GetDirectoryName(e.FullPath), e.Name, e.ChangeType.ToString)
        End Sub

        Private Sub Watcher_Renamed(ByVal sender As Object, ByVal e As RenamedEventArgs) Handles Watcher.Renamed
            RaiseEvent File_Renamed(IO.Path.GetDirectoryName(e.FullPath), e.Name, e.ChangeType.ToString)
        End Sub
    End Class

End Namespace
