Partial Class frmAmain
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

    Friend WithEvents cmdScanner As TAVST.JalbeRel.Aqua.Controls.Button
    Friend WithEvents exit1 As TAVST.JalbeRel.Aqua.Controls.TopControls
    Friend WithEvents exit2 As TAVST.JalbeRel.Aqua.Controls.TopControls
    Friend WithEvents exit3 As TAVST.JalbeRel.Aqua.Controls.TopControls
    Friend WithEvents exit4 As TAVST.JalbeRel.Aqua.Controls.TopControls
    Friend WithEvents tmrScan As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblArcCount As System.Windows.Forms.Label
    Friend WithEvents lblScanCount As System.Windows.Forms.Label
    Friend WithEvents lblInfeCount As System.Windows.Forms.Label
    Friend WithEvents lblEtime As System.Windows.Forms.Label
    Friend WithEvents lblSub As System.Windows.Forms.Label
    Friend WithEvents lblSTitle As System.Windows.Forms.Label
    Friend WithEvents pbScanning As System.Windows.Forms.ProgressBar
    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents lblfSize As System.Windows.Forms.Label
    Friend WithEvents lblDrive As System.Windows.Forms.Label
    Friend WithEvents lblExplore As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblLetter As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAmain))
        Me.tmrScan = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblArcCount = New System.Windows.Forms.Label()
        Me.lblScanCount = New System.Windows.Forms.Label()
        Me.lblInfeCount = New System.Windows.Forms.Label()
        Me.lblEtime = New System.Windows.Forms.Label()
        Me.lblSub = New System.Windows.Forms.Label()
        Me.lblSTitle = New System.Windows.Forms.Label()
        Me.pbScanning = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.lblLetter = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblFilename = New System.Windows.Forms.Label()
        Me.lblLocation = New System.Windows.Forms.Label()
        Me.lblfSize = New System.Windows.Forms.Label()
        Me.lblDrive = New System.Windows.Forms.Label()
        Me.lblExplore = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'tmrScan
        '
        '
        'lblArcCount
        '
        Me.lblArcCount.AutoSize = True
        Me.lblArcCount.BackColor = System.Drawing.Color.Transparent
        Me.lblArcCount.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArcCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblArcCount.Location = New System.Drawing.Point(105, 158)
        Me.lblArcCount.Name = "lblArcCount"
        Me.lblArcCount.Size = New System.Drawing.Size(22, 13)
        Me.lblArcCount.TabIndex = 2
        Me.lblArcCount.Text = "C:\"
        '
        'lblScanCount
        '
        Me.lblScanCount.AutoSize = True
        Me.lblScanCount.BackColor = System.Drawing.Color.Transparent
        Me.lblScanCount.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScanCount.Location = New System.Drawing.Point(105, 139)
        Me.lblScanCount.Name = "lblScanCount"
        Me.lblScanCount.Size = New System.Drawing.Size(22, 13)
        Me.lblScanCount.TabIndex = 3
        Me.lblScanCount.Text = "C:\"
        '
        'lblInfeCount
        '
        Me.lblInfeCount.AutoSize = True
        Me.lblInfeCount.BackColor = System.Drawing.Color.Transparent
        Me.lblInfeCount.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblInfeCount.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfeCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblInfeCount.Location = New System.Drawing.Point(354, 139)
        Me.lblInfeCount.Name = "lblInfeCount"
        Me.lblInfeCount.Size = New System.Drawing.Size(22, 13)
        Me.lblInfeCount.TabIndex = 4
        Me.lblInfeCount.Text = "C:\"
        '
        'lblEtime
        '
        Me.lblEtime.AutoSize = True
        Me.lblEtime.BackColor = System.Drawing.Color.Transparent
        Me.lblEtime.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtime.Location = New System.Drawing.Point(340, 158)
        Me.lblEtime.Name = "lblEtime"
        Me.lblEtime.Size = New System.Drawing.Size(22, 13)
        Me.lblEtime.TabIndex = 5
        Me.lblEtime.Text = "C:\"
        '
        'lblSub
        '
        Me.lblSub.AutoSize = True
        Me.lblSub.BackColor = System.Drawing.Color.Transparent
        Me.lblSub.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSub.Location = New System.Drawing.Point(24, 89)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.Size = New System.Drawing.Size(283, 13)
        Me.lblSub.TabIndex = 8
        Me.lblSub.Text = "This may take some time, depending on the scan selected"
        '
        'lblSTitle
        '
        Me.lblSTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblSTitle.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblSTitle.Location = New System.Drawing.Point(210, 213)
        Me.lblSTitle.Name = "lblSTitle"
        Me.lblSTitle.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblSTitle.Size = New System.Drawing.Size(282, 20)
        Me.lblSTitle.TabIndex = 9
        Me.lblSTitle.Text = "Full Scanning"
        Me.lblSTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pbScanning
        '
        Me.pbScanning.Location = New System.Drawing.Point(28, 107)
        Me.pbScanning.Name = "pbScanning"
        Me.pbScanning.Size = New System.Drawing.Size(353, 21)
        Me.pbScanning.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(25, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Scan Disk Name:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(25, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Scan Drive:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(24, 139)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(81, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Items scanned:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(25, 158)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Archives Items:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(23, 175)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(33, 13)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Item:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(271, 139)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Infection Items:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(271, 158)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(67, 13)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Elapse Time:"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'FolderBrowserDialog1
        '
        '
        'lblLetter
        '
        Me.lblLetter.BackColor = System.Drawing.Color.Transparent
        Me.lblLetter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLetter.Location = New System.Drawing.Point(88, 64)
        Me.lblLetter.Name = "lblLetter"
        Me.lblLetter.Size = New System.Drawing.Size(390, 14)
        Me.lblLetter.TabIndex = 24
        Me.lblLetter.Text = "C:\"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(271, 175)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(55, 13)
        Me.Label9.TabIndex = 28
        Me.Label9.Text = "Item Size:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(24, 193)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 13)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Location:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Enabled = False
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(24, 217)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(119, 13)
        Me.Label10.TabIndex = 29
        Me.Label10.Text = "© Example Vendor"
        '
        'lblFilename
        '
        Me.lblFilename.BackColor = System.Drawing.Color.Transparent
        Me.lblFilename.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilename.Location = New System.Drawing.Point(53, 175)
        Me.lblFilename.Name = "lblFilename"
        Me.lblFilename.Size = New System.Drawing.Size(212, 14)
        Me.lblFilename.TabIndex = 34
        Me.lblFilename.Text = "C:\"
        '
        'lblLocation
        '
        Me.lblLocation.BackColor = System.Drawing.Color.Transparent
        Me.lblLocation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocation.Location = New System.Drawing.Point(73, 194)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(374, 14)
        Me.lblLocation.TabIndex = 35
        Me.lblLocation.Text = "C:\"
        '
        'lblfSize
        '
        Me.lblfSize.BackColor = System.Drawing.Color.Transparent
        Me.lblfSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfSize.Location = New System.Drawing.Point(324, 175)
        Me.lblfSize.Name = "lblfSize"
        Me.lblfSize.Size = New System.Drawing.Size(123, 14)
        Me.lblfSize.TabIndex = 36
        Me.lblfSize.Text = "C:\"
        '
        'lblDrive
        '
        Me.lblDrive.BackColor = System.Drawing.Color.Transparent
        Me.lblDrive.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDrive.Location = New System.Drawing.Point(108, 46)
        Me.lblDrive.Name = "lblDrive"
        Me.lblDrive.Size = New System.Drawing.Size(387, 14)
        Me.lblDrive.TabIndex = 38
        Me.lblDrive.Text = "C:\"
        '
        'lblExplore
        '
        Me.lblExplore.AutoSize = True
        Me.lblExplore.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExplore.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblExplore.Location = New System.Drawing.Point(388, 78)
        Me.lblExplore.Name = "lblExplore"
        Me.lblExplore.Size = New System.Drawing.Size(72, 14)
        Me.lblExplore.TabIndex = 39
        Me.lblExplore.Text = "Explore Disk"
        Me.lblExplore.Visible = False
        '
        'frmAmain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(501, 248)
        Me.Controls.Add(Me.lblExplore)
        Me.Controls.Add(Me.lblDrive)
        Me.Controls.Add(Me.lblfSize)
        Me.Controls.Add(Me.lblLocation)
        Me.Controls.Add(Me.lblFilename)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.lblLetter)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pbScanning)
        Me.Controls.Add(Me.lblSTitle)
        Me.Controls.Add(Me.lblSub)
        Me.Controls.Add(Me.lblEtime)
        Me.Controls.Add(Me.lblInfeCount)
        Me.Controls.Add(Me.lblScanCount)
        Me.Controls.Add(Me.lblArcCount)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmAmain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "T-Antivirus Security 2014"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
