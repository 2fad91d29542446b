Namespace My

    ''' <summary>The WindowsForms startup (an STA thread): frmRNT is the main form, hidden as it is written.</summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.TAVRN.frmRNT
        End Sub
    End Class

End Namespace
