<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAlertWindow
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAlertWindow))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblScan = New System.Windows.Forms.Label()
        Me.lblURL = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1
        '
        'lblScan
        '
        Me.lblScan.BackColor = System.Drawing.Color.Transparent
        Me.lblScan.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScan.ForeColor = System.Drawing.Color.Yellow
        Me.lblScan.Location = New System.Drawing.Point(4, 7)
        Me.lblScan.Name = "lblScan"
        Me.lblScan.Size = New System.Drawing.Size(68, 14)
        Me.lblScan.TabIndex = 18
        Me.lblScan.Text = "T-Antivirus"
        '
        'lblURL
        '
        Me.lblURL.BackColor = System.Drawing.Color.Transparent
        Me.lblURL.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblURL.Location = New System.Drawing.Point(72, 7)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(194, 14)
        Me.lblURL.TabIndex = 20
        Me.lblURL.Text = "Runtime Scanner ON"
        '
        'frmAlertWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(320, 29)
        Me.Controls.Add(Me.lblURL)
        Me.Controls.Add(Me.lblScan)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmAlertWindow"
        Me.ShowInTaskbar = False
        Me.Text = "frmAlertWindow"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblScan As System.Windows.Forms.Label
    Friend WithEvents lblURL As System.Windows.Forms.Label
    Friend WithEvents exit1 As JalbeRel.Aqua.Controls.TopControls
    Friend WithEvents cmdOK As JalbeRel.Aqua.Controls.Button
    Friend WithEvents cmdCancel As JalbeRel.Aqua.Controls.Button
    Friend WithEvents Engine32 As TEngine.cEngine32
End Class
