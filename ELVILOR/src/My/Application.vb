Namespace My
    ''' <summary>
    ''' The start: the splash screen, then the main window. Windows keeps the processor's name in the
    ''' registry, which Page01 reads; where Mono's registry lacks it, the start puts it there from the
    ''' machine's /proc/cpuinfo.
    ''' </summary>
    Partial Friend Class MyApplication
        Private Const ProcessorKey As String = "HKEY_LOCAL_MACHINE\HARDWARE\DESCRIPTION\SYSTEM\CentralProcessor\0"

        Protected Overrides Sub OnCreateSplashScreen()
            SplashScreen = Global.ELVILOR.SplashScreen1
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            MainForm = Global.ELVILOR.frmMain
        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            If Computer.Registry.GetValue(ProcessorKey, "ProcessorNameString", Nothing) Is Nothing AndAlso IO.File.Exists("/proc/cpuinfo") Then
                Dim modelName As String = IO.File.ReadAllLines("/proc/cpuinfo").FirstOrDefault(Function(line) line.StartsWith("model name"))
                If modelName IsNot Nothing Then Computer.Registry.SetValue(ProcessorKey, "ProcessorNameString", modelName.Split(":"c)(1).Trim())
            End If
        End Sub
    End Class
End Namespace
