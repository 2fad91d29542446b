Namespace JalbeRel.Aqua.Controls

    Partial Class Button
        Inherits System.Windows.Forms.Button

        Private Sub InitializeComponent()
        End Sub

    End Class

End Namespace
