Namespace My
    ''' <summary>
    ''' The program starts with frmAmain, whose Load reads the command line. Windows always holds the Image
    ''' File Execution Options key, which the registry scan opens; where Mono's registry lacks it, the start
    ''' creates it empty.
    ''' </summary>
    Partial Friend Class MyApplication
        Private Const OptionsKey As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Image File Execution Options"

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.TAVST.frmAmain
        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            If Computer.Registry.LocalMachine.OpenSubKey(OptionsKey) Is Nothing Then Computer.Registry.LocalMachine.CreateSubKey(OptionsKey).Close()
        End Sub
    End Class
End Namespace
