Imports System.ComponentModel

Namespace JalbeRel.Aqua.Controls

    Partial Public Class TopControls

        Private Sub InitializeComponent()
            CType(Me, ISupportInitialize).BeginInit()
            SuspendLayout()
            CType(Me, ISupportInitialize).EndInit()
            ResumeLayout(False)
        End Sub 'InitializeComponent

    End Class
End Namespace
