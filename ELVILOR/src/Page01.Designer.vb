<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Page01
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents OSPanel As System.Windows.Forms.Panel
    Friend WithEvents lblMemoryUsage As System.Windows.Forms.Label
    Friend WithEvents lblCpuUsage As System.Windows.Forms.Label
    Friend WithEvents lblInstalledUICulture As System.Windows.Forms.Label
    Friend WithEvents lblOSPlatform As System.Windows.Forms.Label
    Friend WithEvents lblOSVersion As System.Windows.Forms.Label
    Friend WithEvents lblFullName As System.Windows.Forms.Label
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents lblPC As System.Windows.Forms.Label
    Friend WithEvents lblCPU As System.Windows.Forms.Label
    Friend WithEvents tStates As System.Windows.Forms.Timer
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lbld6 As System.Windows.Forms.Label
    Friend WithEvents lbld5 As System.Windows.Forms.Label
    Friend WithEvents lbld4 As System.Windows.Forms.Label
    Friend WithEvents lbld3 As System.Windows.Forms.Label
    Friend WithEvents lbld2 As System.Windows.Forms.Label
    Friend WithEvents lbld1 As System.Windows.Forms.Label
    Friend WithEvents lbl6 As System.Windows.Forms.Label
    Friend WithEvents lbl5 As System.Windows.Forms.Label
    Friend WithEvents lbl4 As System.Windows.Forms.Label
    Friend WithEvents lbl3 As System.Windows.Forms.Label
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents bgUsage As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgMemory As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgSpeedPercent As System.ComponentModel.BackgroundWorker
    Friend WithEvents tmUsage As System.Windows.Forms.Timer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Page01))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bgUsage = New System.ComponentModel.BackgroundWorker()
        Me.bgMemory = New System.ComponentModel.BackgroundWorker()
        Me.bgSpeedPercent = New System.ComponentModel.BackgroundWorker()
        Me.tmUsage = New System.Windows.Forms.Timer(Me.components)
        Me.OSPanel = New System.Windows.Forms.Panel()
        Me.lblCpuUsage = New System.Windows.Forms.Label()
        Me.lblMemoryUsage = New System.Windows.Forms.Label()
        Me.lblCPU = New System.Windows.Forms.Label()
        Me.lblInstalledUICulture = New System.Windows.Forms.Label()
        Me.lblOSPlatform = New System.Windows.Forms.Label()
        Me.lblOSVersion = New System.Windows.Forms.Label()
        Me.lblFullName = New System.Windows.Forms.Label()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.lblPC = New System.Windows.Forms.Label()
        Me.tStates = New System.Windows.Forms.Timer(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbld6 = New System.Windows.Forms.Label()
        Me.lbld5 = New System.Windows.Forms.Label()
        Me.lbld4 = New System.Windows.Forms.Label()
        Me.lbld3 = New System.Windows.Forms.Label()
        Me.lbld2 = New System.Windows.Forms.Label()
        Me.lbld1 = New System.Windows.Forms.Label()
        Me.lbl6 = New System.Windows.Forms.Label()
        Me.lbl5 = New System.Windows.Forms.Label()
        Me.lbl4 = New System.Windows.Forms.Label()
        Me.lbl3 = New System.Windows.Forms.Label()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.OSPanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(11, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(157, 16)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "manage security modules"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(10, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(125, 19)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Security Status"
        '
        'bgUsage
        '
        Me.bgUsage.WorkerReportsProgress = True
        Me.bgUsage.WorkerSupportsCancellation = True
        '
        'bgMemory
        '
        Me.bgMemory.WorkerReportsProgress = True
        Me.bgMemory.WorkerSupportsCancellation = True
        '
        'bgSpeedPercent
        '
        Me.bgSpeedPercent.WorkerReportsProgress = True
        Me.bgSpeedPercent.WorkerSupportsCancellation = True
        '
        'tmUsage
        '
        Me.tmUsage.Enabled = True
        '
        'OSPanel
        '
        Me.OSPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.OSPanel.Controls.Add(Me.lblCpuUsage)
        Me.OSPanel.Controls.Add(Me.lblMemoryUsage)
        Me.OSPanel.Controls.Add(Me.lblCPU)
        Me.OSPanel.Location = New System.Drawing.Point(14, 59)
        Me.OSPanel.Name = "OSPanel"
        Me.OSPanel.Size = New System.Drawing.Size(560, 215)
        Me.OSPanel.TabIndex = 17
        '
        'lblCpuUsage
        '
        Me.lblCpuUsage.AutoSize = True
        Me.lblCpuUsage.BackColor = System.Drawing.Color.Transparent
        Me.lblCpuUsage.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCpuUsage.ForeColor = System.Drawing.Color.SeaGreen
        Me.lblCpuUsage.Location = New System.Drawing.Point(10, 8)
        Me.lblCpuUsage.Name = "lblCpuUsage"
        Me.lblCpuUsage.Size = New System.Drawing.Size(103, 14)
        Me.lblCpuUsage.TabIndex = 0
        Me.lblCpuUsage.Text = "CPU Total Usage: %"
        '
        'lblMemoryUsage
        '
        Me.lblMemoryUsage.AutoSize = True
        Me.lblMemoryUsage.BackColor = System.Drawing.Color.Transparent
        Me.lblMemoryUsage.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMemoryUsage.ForeColor = System.Drawing.Color.DodgerBlue
        Me.lblMemoryUsage.Location = New System.Drawing.Point(197, 8)
        Me.lblMemoryUsage.Name = "lblMemoryUsage"
        Me.lblMemoryUsage.Size = New System.Drawing.Size(95, 14)
        Me.lblMemoryUsage.TabIndex = 1
        Me.lblMemoryUsage.Text = "Memory Usage: %"
        '
        'lblCPU
        '
        Me.lblCPU.AutoSize = True
        Me.lblCPU.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCPU.ForeColor = System.Drawing.Color.Gray
        Me.lblCPU.Location = New System.Drawing.Point(197, 192)
        Me.lblCPU.Name = "lblCPU"
        Me.lblCPU.Size = New System.Drawing.Size(30, 14)
        Me.lblCPU.TabIndex = 20
        Me.lblCPU.Text = "CPU:"
        '
        'lblInstalledUICulture
        '
        Me.lblInstalledUICulture.AutoSize = True
        Me.lblInstalledUICulture.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstalledUICulture.Location = New System.Drawing.Point(17, 504)
        Me.lblInstalledUICulture.Name = "lblInstalledUICulture"
        Me.lblInstalledUICulture.Size = New System.Drawing.Size(41, 14)
        Me.lblInstalledUICulture.TabIndex = 26
        Me.lblInstalledUICulture.Text = "Culture"
        '
        'lblOSPlatform
        '
        Me.lblOSPlatform.AutoSize = True
        Me.lblOSPlatform.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOSPlatform.Location = New System.Drawing.Point(17, 472)
        Me.lblOSPlatform.Name = "lblOSPlatform"
        Me.lblOSPlatform.Size = New System.Drawing.Size(64, 14)
        Me.lblOSPlatform.TabIndex = 25
        Me.lblOSPlatform.Text = "OS Platform"
        '
        'lblOSVersion
        '
        Me.lblOSVersion.AutoSize = True
        Me.lblOSVersion.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOSVersion.Location = New System.Drawing.Point(17, 490)
        Me.lblOSVersion.Name = "lblOSVersion"
        Me.lblOSVersion.Size = New System.Drawing.Size(63, 14)
        Me.lblOSVersion.TabIndex = 24
        Me.lblOSVersion.Text = "OS Version"
        '
        'lblFullName
        '
        Me.lblFullName.AutoSize = True
        Me.lblFullName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFullName.Location = New System.Drawing.Point(17, 455)
        Me.lblFullName.Name = "lblFullName"
        Me.lblFullName.Size = New System.Drawing.Size(53, 14)
        Me.lblFullName.TabIndex = 23
        Me.lblFullName.Text = "Full Name"
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUser.Location = New System.Drawing.Point(17, 438)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(60, 14)
        Me.lblUser.TabIndex = 22
        Me.lblUser.Text = "User Name"
        '
        'lblPC
        '
        Me.lblPC.AutoSize = True
        Me.lblPC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPC.Location = New System.Drawing.Point(17, 422)
        Me.lblPC.Name = "lblPC"
        Me.lblPC.Size = New System.Drawing.Size(20, 14)
        Me.lblPC.TabIndex = 21
        Me.lblPC.Text = "PC"
        '
        'tStates
        '
        Me.tStates.Enabled = True
        Me.tStates.Interval = 2000
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Controls.Add(Me.lbld6)
        Me.Panel2.Controls.Add(Me.lbld5)
        Me.Panel2.Controls.Add(Me.lbld4)
        Me.Panel2.Controls.Add(Me.lbld3)
        Me.Panel2.Controls.Add(Me.lbld2)
        Me.Panel2.Controls.Add(Me.lbld1)
        Me.Panel2.Controls.Add(Me.lbl6)
        Me.Panel2.Controls.Add(Me.lbl5)
        Me.Panel2.Controls.Add(Me.lbl4)
        Me.Panel2.Controls.Add(Me.lbl3)
        Me.Panel2.Controls.Add(Me.lbl2)
        Me.Panel2.Controls.Add(Me.lbl1)
        Me.Panel2.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.Panel2.Location = New System.Drawing.Point(574, 59)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(202, 215)
        Me.Panel2.TabIndex = 27
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.SeaGreen
        Me.Label3.Location = New System.Drawing.Point(115, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 14)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "System Edition"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Panel1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 153)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(202, 62)
        Me.Panel1.TabIndex = 28
        '
        'lbld6
        '
        Me.lbld6.ForeColor = System.Drawing.Color.Gray
        Me.lbld6.Location = New System.Drawing.Point(114, 128)
        Me.lbld6.Name = "lbld6"
        Me.lbld6.Size = New System.Drawing.Size(78, 13)
        Me.lbld6.TabIndex = 11
        Me.lbld6.Text = "V. 0.1.0.0"
        Me.lbld6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbld5
        '
        Me.lbld5.ForeColor = System.Drawing.Color.Gray
        Me.lbld5.Location = New System.Drawing.Point(117, 110)
        Me.lbld5.Name = "lbld5"
        Me.lbld5.Size = New System.Drawing.Size(75, 13)
        Me.lbld5.TabIndex = 10
        Me.lbld5.Text = "V. 0.1.0.0"
        Me.lbld5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbld4
        '
        Me.lbld4.ForeColor = System.Drawing.Color.Gray
        Me.lbld4.Location = New System.Drawing.Point(120, 92)
        Me.lbld4.Name = "lbld4"
        Me.lbld4.Size = New System.Drawing.Size(72, 13)
        Me.lbld4.TabIndex = 9
        Me.lbld4.Text = "V. 0.1.0.0"
        Me.lbld4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbld3
        '
        Me.lbld3.ForeColor = System.Drawing.Color.Gray
        Me.lbld3.Location = New System.Drawing.Point(120, 73)
        Me.lbld3.Name = "lbld3"
        Me.lbld3.Size = New System.Drawing.Size(72, 13)
        Me.lbld3.TabIndex = 8
        Me.lbld3.Text = "V. 0.1.0.0"
        Me.lbld3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbld2
        '
        Me.lbld2.ForeColor = System.Drawing.Color.Gray
        Me.lbld2.Location = New System.Drawing.Point(117, 55)
        Me.lbld2.Name = "lbld2"
        Me.lbld2.Size = New System.Drawing.Size(75, 13)
        Me.lbld2.TabIndex = 7
        Me.lbld2.Text = "005"
        Me.lbld2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbld1
        '
        Me.lbld1.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lbld1.ForeColor = System.Drawing.Color.Gray
        Me.lbld1.Location = New System.Drawing.Point(117, 37)
        Me.lbld1.Name = "lbld1"
        Me.lbld1.Size = New System.Drawing.Size(75, 13)
        Me.lbld1.TabIndex = 6
        Me.lbld1.Text = "20/03/2013"
        Me.lbld1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl6
        '
        Me.lbl6.AutoSize = True
        Me.lbl6.ForeColor = System.Drawing.Color.Gray
        Me.lbl6.Location = New System.Drawing.Point(10, 127)
        Me.lbl6.Name = "lbl6"
        Me.lbl6.Size = New System.Drawing.Size(83, 14)
        Me.lbl6.TabIndex = 5
        Me.lbl6.Text = "Runtime Engine:"
        Me.lbl6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl5
        '
        Me.lbl5.AutoSize = True
        Me.lbl5.ForeColor = System.Drawing.Color.Gray
        Me.lbl5.Location = New System.Drawing.Point(10, 109)
        Me.lbl5.Name = "lbl5"
        Me.lbl5.Size = New System.Drawing.Size(65, 14)
        Me.lbl5.TabIndex = 4
        Me.lbl5.Text = "URL Engine:"
        Me.lbl5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl4
        '
        Me.lbl4.AutoSize = True
        Me.lbl4.ForeColor = System.Drawing.Color.Gray
        Me.lbl4.Location = New System.Drawing.Point(10, 91)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.Size = New System.Drawing.Size(80, 14)
        Me.lbl4.TabIndex = 3
        Me.lbl4.Text = "Search Engine:"
        Me.lbl4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl3
        '
        Me.lbl3.AutoSize = True
        Me.lbl3.ForeColor = System.Drawing.Color.DimGray
        Me.lbl3.Location = New System.Drawing.Point(9, 72)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(87, 14)
        Me.lbl3.TabIndex = 2
        Me.lbl3.Text = "System Version:"
        Me.lbl3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl2
        '
        Me.lbl2.AutoSize = True
        Me.lbl2.ForeColor = System.Drawing.Color.DimGray
        Me.lbl2.Location = New System.Drawing.Point(9, 54)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(89, 14)
        Me.lbl2.TabIndex = 1
        Me.lbl2.Text = "Total Definitions: "
        Me.lbl2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.ForeColor = System.Drawing.Color.DimGray
        Me.lbl1.Location = New System.Drawing.Point(10, 36)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(88, 14)
        Me.lbl1.TabIndex = 0
        Me.lbl1.Text = "Definitions Date: "
        Me.lbl1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Page01
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.lblInstalledUICulture)
        Me.Controls.Add(Me.lblOSPlatform)
        Me.Controls.Add(Me.lblOSVersion)
        Me.Controls.Add(Me.lblFullName)
        Me.Controls.Add(Me.lblUser)
        Me.Controls.Add(Me.lblPC)
        Me.Controls.Add(Me.OSPanel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "Page01"
        Me.Size = New System.Drawing.Size(780, 419)
        Me.OSPanel.ResumeLayout(False)
        Me.OSPanel.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CPUPanel1 As Global.ELVILOR.Dorrator.Windows.CPUPanel.CPU
    Friend WithEvents CPUPanelGraph1 As Global.ELVILOR.Dorrator.Windows.CPUPanel.CPUGraph
    Friend WithEvents dbut1 As Global.ELVILOR.JalbeRel.Aqua.Controls.DetailsButton
    Friend WithEvents dbut2 As Global.ELVILOR.JalbeRel.Aqua.Controls.DetailsButton
    Friend WithEvents dbut3 As Global.ELVILOR.JalbeRel.Aqua.Controls.DetailsButton
End Class
