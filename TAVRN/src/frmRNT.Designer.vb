<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRNT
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRNT))
        Me.tmIE = New System.Windows.Forms.Timer(Me.components)
        Me.tmIE2 = New System.Windows.Forms.Timer(Me.components)
        Me.tmIE3 = New System.Windows.Forms.Timer(Me.components)
        Me.tmIE4 = New System.Windows.Forms.Timer(Me.components)
        Me.cMnuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsMnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmIE
        '
        Me.tmIE.Enabled = True
        '
        'tmIE2
        '
        Me.tmIE2.Interval = 500
        '
        'tmIE4
        '
        Me.tmIE4.Enabled = True
        '
        'cMnuStrip
        '
        Me.cMnuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsMnuExit})
        Me.cMnuStrip.Name = "cMnuStrip"
        Me.cMnuStrip.Size = New System.Drawing.Size(169, 26)
        '
        'tsMnuExit
        '
        Me.tsMnuExit.Name = "tsMnuExit"
        Me.tsMnuExit.Size = New System.Drawing.Size(168, 22)
        Me.tsMnuExit.Text = "Close RNT  Scanner"
        '
        'frmRNT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(197, 26)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmRNT"
        Me.ShowInTaskbar = False
        Me.Text = "RNT"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.cMnuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmIE As System.Windows.Forms.Timer
    Friend WithEvents tmIE2 As System.Windows.Forms.Timer
    Friend WithEvents tmIE3 As System.Windows.Forms.Timer
    Friend WithEvents tmIE4 As System.Windows.Forms.Timer
    Friend WithEvents cMnuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsMnuExit As System.Windows.Forms.ToolStripMenuItem
End Class
