Namespace My
    ''' <summary>The program starts with frmAmain, whose Load reads the command line.</summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.TAVST.frmAmain
        End Sub
    End Class
End Namespace
