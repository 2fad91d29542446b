Namespace Dorrator.Windows.CPUPanel

    Partial Class CPUGraph

        Private Sub InitializeComponent()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'CPUGraph
            '
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
