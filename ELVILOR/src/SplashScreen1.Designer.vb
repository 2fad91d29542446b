<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashScreen1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
  Friend WithEvents ApplicationTitle As System.Windows.Forms.Label
  Friend WithEvents Version As System.Windows.Forms.Label
  Friend WithEvents Copyright As System.Windows.Forms.Label

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.Version = New System.Windows.Forms.Label
    Me.Copyright = New System.Windows.Forms.Label
    Me.ApplicationTitle = New System.Windows.Forms.Label
    Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
    Me.SuspendLayout()
    '
    'Version
    '
    Me.Version.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.Version.AutoSize = True
    Me.Version.BackColor = System.Drawing.Color.Transparent
    Me.Version.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Version.ForeColor = System.Drawing.Color.White
    Me.Version.Location = New System.Drawing.Point(13, 143)
    Me.Version.Name = "Version"
    Me.Version.Size = New System.Drawing.Size(140, 14)
    Me.Version.TabIndex = 1
    Me.Version.Text = "Version {0}.{1:0}.{2:0}.{3:0}"
    '
    'Copyright
    '
    Me.Copyright.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.Copyright.BackColor = System.Drawing.Color.Transparent
    Me.Copyright.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Copyright.ForeColor = System.Drawing.Color.Yellow
    Me.Copyright.Location = New System.Drawing.Point(169, 63)
    Me.Copyright.Name = "Copyright"
    Me.Copyright.Size = New System.Drawing.Size(195, 16)
    Me.Copyright.TabIndex = 2
    Me.Copyright.Text = "Copyright"
    '
    'ApplicationTitle
    '
    Me.ApplicationTitle.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.ApplicationTitle.BackColor = System.Drawing.Color.Transparent
    Me.ApplicationTitle.Font = New System.Drawing.Font("Arial Black", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ApplicationTitle.ForeColor = System.Drawing.Color.White
    Me.ApplicationTitle.Location = New System.Drawing.Point(12, 115)
    Me.ApplicationTitle.Name = "ApplicationTitle"
    Me.ApplicationTitle.Size = New System.Drawing.Size(361, 28)
    Me.ApplicationTitle.TabIndex = 0
    Me.ApplicationTitle.Text = "ApplicationTitle"
    Me.ApplicationTitle.TextAlign = System.Drawing.ContentAlignment.BottomLeft
    '
    'LinkLabel2
    '
    Me.LinkLabel2.ActiveLinkColor = System.Drawing.Color.Yellow
    Me.LinkLabel2.AutoSize = True
    Me.LinkLabel2.BackColor = System.Drawing.Color.Transparent
    Me.LinkLabel2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.LinkLabel2.LinkColor = System.Drawing.Color.White
    Me.LinkLabel2.Location = New System.Drawing.Point(169, 47)
    Me.LinkLabel2.Name = "LinkLabel2"
    Me.LinkLabel2.Size = New System.Drawing.Size(195, 14)
    Me.LinkLabel2.TabIndex = 50
    Me.LinkLabel2.TabStop = True
    Me.LinkLabel2.Text = "www.vendor-home.example"
    '
    'SplashScreen1
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.Gray
    Me.BackgroundImage = Global.ELVILOR.My.Resources.Resources.Splash
    Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
    Me.ClientSize = New System.Drawing.Size(400, 200)
    Me.ControlBox = False
    Me.Controls.Add(Me.LinkLabel2)
    Me.Controls.Add(Me.Copyright)
    Me.Controls.Add(Me.Version)
    Me.Controls.Add(Me.ApplicationTitle)
    Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "SplashScreen1"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel

End Class
