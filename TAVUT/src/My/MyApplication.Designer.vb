Namespace My

    ''' <summary>The WindowsForms startup: frmUDrive is the main form, hidden as it is written.</summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.TAVUT.frmUDrive
        End Sub
    End Class

End Namespace
