Imports System.Reflection

Public NotInheritable Class SplashScreen1


  Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
    Get
      ' Starts from the base parameters so existing class styles are kept and the flag is OR-ed
      ' in.
      Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
      ' --- add a drop shadow to the window ---
      cp.ClassStyle = cp.ClassStyle Or 131072
      Return cp
    End Get
  End Property

  ''' <summary>
  ''' Version.Text comes from the designer as a format template, so it is formatted once per load; a
  ''' second pass would find no placeholders left.
  ''' </summary>
  Private Sub SplashScreen1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    ' Set up the dialog text at runtime according to the application's assembly information.  

    'Application title
    If My.Application.Info.Title <> "" Then
      ApplicationTitle.Text = My.Application.Info.Title
    Else
      'If the application title is missing, use the application name, without the extension
      ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
    End If

    'Format product version
    Version.Text = System.String.Format(Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)

    'Copyright info
    Copyright.Text = My.Application.Info.Copyright


  End Sub

  Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
    Engine32.VisiteNow()
  End Sub
End Class
