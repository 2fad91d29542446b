Namespace My

    ''' <summary>The WindowsForms startup: frmUrl is the main form, hidden as it is written.</summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.TAVUS.frmUrl
        End Sub
    End Class

End Namespace
