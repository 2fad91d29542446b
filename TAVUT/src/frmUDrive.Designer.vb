<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUDrive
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUDrive))
        Me.tmCountDisk = New System.Windows.Forms.Timer(Me.components)
        Me.cMnuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsMnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmCountDisk
        '
        Me.tmCountDisk.Enabled = True
        Me.tmCountDisk.Interval = 5000
        '
        'cMnuStrip
        '
        Me.cMnuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsMnuExit})
        Me.cMnuStrip.Name = "cMnuStrip"
        Me.cMnuStrip.Size = New System.Drawing.Size(173, 26)
        '
        'tsMnuExit
        '
        Me.tsMnuExit.Name = "tsMnuExit"
        Me.tsMnuExit.Size = New System.Drawing.Size(172, 22)
        Me.tsMnuExit.Text = "Close USB Scanner"
        '
        'frmUDrive
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(200, 41)
        Me.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "frmUDrive"
        Me.ShowInTaskbar = False
        Me.Text = "USB Scan"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.cMnuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmCountDisk As System.Windows.Forms.Timer
    Friend WithEvents cMnuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsMnuExit As System.Windows.Forms.ToolStripMenuItem
End Class
