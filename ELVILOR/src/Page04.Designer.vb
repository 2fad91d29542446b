<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Page04
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Page04))
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Rename", 1)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Delete", 2)
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Create", 0)
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Change", 3)
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ch8 = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ch9 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ch6 = New System.Windows.Forms.CheckBox()
        Me.ch5 = New System.Windows.Forms.CheckBox()
        Me.ch7 = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ListView3 = New System.Windows.Forms.ListView()
        Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
        Me.ch10 = New System.Windows.Forms.CheckBox()
        Me.ch4 = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ch3 = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ch2 = New System.Windows.Forms.CheckBox()
        Me.ch1 = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel3.Controls.Add(Me.ListView1)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.ch8)
        Me.Panel3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel3.Location = New System.Drawing.Point(14, 321)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(377, 89)
        Me.Panel3.TabIndex = 37
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.Color.Black
        Me.ListView1.LargeImageList = Me.ImageList1
        Me.ListView1.Location = New System.Drawing.Point(23, 45)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(333, 40)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 42
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "IE.png")
        Me.ImageList1.Images.SetKeyName(1, "Mozilla Firefox.png")
        Me.ImageList1.Images.SetKeyName(2, "Icon_10.ico")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.Label3.Location = New System.Drawing.Point(16, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(122, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "URL Scanner Setting"
        '
        'ch8
        '
        Me.ch8.AutoSize = True
        Me.ch8.BackColor = System.Drawing.Color.Transparent
        Me.ch8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ch8.ForeColor = System.Drawing.Color.Black
        Me.ch8.Location = New System.Drawing.Point(23, 22)
        Me.ch8.Name = "ch8"
        Me.ch8.Size = New System.Drawing.Size(186, 18)
        Me.ch8.TabIndex = 9
        Me.ch8.Text = "Enable Live Internet Scan Engine."
        Me.ch8.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel1.Controls.Add(Me.ch9)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.ch6)
        Me.Panel1.Controls.Add(Me.ch5)
        Me.Panel1.Controls.Add(Me.ch7)
        Me.Panel1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(14, 214)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(377, 101)
        Me.Panel1.TabIndex = 38
        '
        'ch9
        '
        Me.ch9.AutoSize = True
        Me.ch9.BackColor = System.Drawing.Color.Transparent
        Me.ch9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ch9.ForeColor = System.Drawing.Color.Black
        Me.ch9.Location = New System.Drawing.Point(23, 22)
        Me.ch9.Name = "ch9"
        Me.ch9.Size = New System.Drawing.Size(126, 18)
        Me.ch9.TabIndex = 6
        Me.ch9.Text = "Enable USB Scanner"
        Me.ch9.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.Label1.Location = New System.Drawing.Point(16, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(122, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "USB Scanner Setting"
        '
        'ch6
        '
        Me.ch6.AutoSize = True
        Me.ch6.BackColor = System.Drawing.Color.Transparent
        Me.ch6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ch6.ForeColor = System.Drawing.Color.Black
        Me.ch6.Location = New System.Drawing.Point(23, 58)
        Me.ch6.Name = "ch6"
        Me.ch6.Size = New System.Drawing.Size(275, 18)
        Me.ch6.TabIndex = 2
        Me.ch6.Text = "Automatically Remove Autorun Files on USB Drives."
        Me.ch6.UseVisualStyleBackColor = False
        '
        'ch5
        '
        Me.ch5.AutoSize = True
        Me.ch5.BackColor = System.Drawing.Color.Transparent
        Me.ch5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ch5.ForeColor = System.Drawing.Color.Black
        Me.ch5.Location = New System.Drawing.Point(23, 40)
        Me.ch5.Name = "ch5"
        Me.ch5.Size = New System.Drawing.Size(203, 18)
        Me.ch5.TabIndex = 1
        Me.ch5.Text = "Automatically USB Scan with Plug in."
        Me.ch5.UseVisualStyleBackColor = False
        '
        'ch7
        '
        Me.ch7.AutoSize = True
        Me.ch7.BackColor = System.Drawing.Color.Transparent
        Me.ch7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ch7.ForeColor = System.Drawing.Color.Black
        Me.ch7.Location = New System.Drawing.Point(23, 75)
        Me.ch7.Name = "ch7"
        Me.ch7.Size = New System.Drawing.Size(142, 18)
        Me.ch7.TabIndex = 3
        Me.ch7.Text = "Explore Disk after Scan."
        Me.ch7.UseVisualStyleBackColor = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel2.Controls.Add(Me.ListView3)
        Me.Panel2.Controls.Add(Me.ch10)
        Me.Panel2.Controls.Add(Me.ch4)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.Location = New System.Drawing.Point(397, 214)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(383, 101)
        Me.Panel2.TabIndex = 39
        '
        'ListView3
        '
        Me.ListView3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ListView3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListView3.CheckBoxes = True
        Me.ListView3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView3.ForeColor = System.Drawing.Color.Black
        ListViewItem1.StateImageIndex = 0
        ListViewItem2.StateImageIndex = 0
        ListViewItem3.StateImageIndex = 0
        ListViewItem4.StateImageIndex = 0
        Me.ListView3.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4})
        Me.ListView3.LargeImageList = Me.ImageList3
        Me.ListView3.Location = New System.Drawing.Point(38, 58)
        Me.ListView3.MultiSelect = False
        Me.ListView3.Name = "ListView3"
        Me.ListView3.Size = New System.Drawing.Size(304, 40)
        Me.ListView3.SmallImageList = Me.ImageList3
        Me.ListView3.TabIndex = 43
        Me.ListView3.UseCompatibleStateImageBehavior = False
        Me.ListView3.Visible = False
        '
        'ImageList3
        '
        Me.ImageList3.ImageStream = CType(resources.GetObject("ImageList3.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList3.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList3.Images.SetKeyName(0, "New_16x16.png")
        Me.ImageList3.Images.SetKeyName(1, "Rename_16x16.png")
        Me.ImageList3.Images.SetKeyName(2, "Delete_16x16.png")
        Me.ImageList3.Images.SetKeyName(3, "Synchronize_16x16.png")
        '
        'ch10
        '
        Me.ch10.AutoSize = True
        Me.ch10.BackColor = System.Drawing.Color.Transparent
        Me.ch10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ch10.ForeColor = System.Drawing.Color.Black
        Me.ch10.Location = New System.Drawing.Point(23, 40)
        Me.ch10.Name = "ch10"
        Me.ch10.Size = New System.Drawing.Size(135, 18)
        Me.ch10.TabIndex = 6
        Me.ch10.Text = "Scan System behavior"
        Me.ch10.UseVisualStyleBackColor = False
        '
        'ch4
        '
        Me.ch4.AutoSize = True
        Me.ch4.BackColor = System.Drawing.Color.Transparent
        Me.ch4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ch4.ForeColor = System.Drawing.Color.Black
        Me.ch4.Location = New System.Drawing.Point(23, 22)
        Me.ch4.Name = "ch4"
        Me.ch4.Size = New System.Drawing.Size(157, 18)
        Me.ch4.TabIndex = 5
        Me.ch4.Text = "Enable Live Search Engine."
        Me.ch4.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.Label2.Location = New System.Drawing.Point(16, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(148, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Runtime Scanner Setting"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel4.Controls.Add(Me.ListView2)
        Me.Panel4.Controls.Add(Me.ch3)
        Me.Panel4.Controls.Add(Me.Label4)
        Me.Panel4.Controls.Add(Me.ch2)
        Me.Panel4.Controls.Add(Me.ch1)
        Me.Panel4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel4.Location = New System.Drawing.Point(14, 60)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(765, 146)
        Me.Panel4.TabIndex = 40
        '
        'ListView2
        '
        Me.ListView2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ListView2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListView2.CheckBoxes = True
        Me.ListView2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView2.ForeColor = System.Drawing.Color.Black
        Me.ListView2.HideSelection = False
        Me.ListView2.LabelWrap = False
        Me.ListView2.LargeImageList = Me.ImageList2
        Me.ListView2.Location = New System.Drawing.Point(23, 42)
        Me.ListView2.Margin = New System.Windows.Forms.Padding(10)
        Me.ListView2.MultiSelect = False
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(365, 94)
        Me.ListView2.SmallImageList = Me.ImageList2
        Me.ListView2.TabIndex = 43
        Me.ListView2.TileSize = New System.Drawing.Size(16, 16)
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.SmallIcon
        Me.ListView2.VirtualListSize = 15
        Me.ListView2.Visible = False
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "Archive_256x256.png")
        Me.ImageList2.Images.SetKeyName(1, "2.ico")
        Me.ImageList2.Images.SetKeyName(2, "FM.ico")
        Me.ImageList2.Images.SetKeyName(3, "setup.ico")
        Me.ImageList2.Images.SetKeyName(4, "cab.ico")
        Me.ImageList2.Images.SetKeyName(5, "install.ico")
        Me.ImageList2.Images.SetKeyName(6, "setup.ico")
        '
        'ch3
        '
        Me.ch3.AutoSize = True
        Me.ch3.BackColor = System.Drawing.Color.Transparent
        Me.ch3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ch3.ForeColor = System.Drawing.Color.Black
        Me.ch3.Location = New System.Drawing.Point(23, 24)
        Me.ch3.Name = "ch3"
        Me.ch3.Size = New System.Drawing.Size(148, 18)
        Me.ch3.TabIndex = 13
        Me.ch3.Text = "Enable Unpack Scanning "
        Me.ch3.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.Label4.Location = New System.Drawing.Point(16, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(162, 14)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Talisman Scanner Setting"
        '
        'ch2
        '
        Me.ch2.AutoSize = True
        Me.ch2.BackColor = System.Drawing.Color.Transparent
        Me.ch2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ch2.ForeColor = System.Drawing.Color.Black
        Me.ch2.Location = New System.Drawing.Point(401, 43)
        Me.ch2.Name = "ch2"
        Me.ch2.Size = New System.Drawing.Size(118, 18)
        Me.ch2.TabIndex = 12
        Me.ch2.Text = "Enable Sound Alert"
        Me.ch2.UseVisualStyleBackColor = False
        '
        'ch1
        '
        Me.ch1.AutoSize = True
        Me.ch1.BackColor = System.Drawing.Color.Transparent
        Me.ch1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ch1.ForeColor = System.Drawing.Color.Black
        Me.ch1.Location = New System.Drawing.Point(401, 24)
        Me.ch1.Name = "ch1"
        Me.ch1.Size = New System.Drawing.Size(192, 18)
        Me.ch1.TabIndex = 11
        Me.ch1.Text = "Automatically Start With Windows."
        Me.ch1.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.Label10.Location = New System.Drawing.Point(10, 9)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 19)
        Me.Label10.TabIndex = 40
        Me.Label10.Text = "Settings"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.Label9.Location = New System.Drawing.Point(11, 28)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(154, 16)
        Me.Label9.TabIndex = 41
        Me.Label9.Text = "manage your preferences"
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel5.Controls.Add(Me.Label5)
        Me.Panel5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel5.Location = New System.Drawing.Point(397, 321)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(383, 89)
        Me.Panel5.TabIndex = 42
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.Label5.Location = New System.Drawing.Point(16, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(210, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Get Latest anti virus system update"
        '
        'Page04
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel4)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "Page04"
        Me.Size = New System.Drawing.Size(780, 419)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ch8 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ch6 As System.Windows.Forms.CheckBox
    Friend WithEvents ch5 As System.Windows.Forms.CheckBox
    Friend WithEvents ch7 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ch4 As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents ch3 As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ch2 As System.Windows.Forms.CheckBox
    Friend WithEvents ch1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ch9 As System.Windows.Forms.CheckBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ch10 As System.Windows.Forms.CheckBox
    Friend WithEvents ListView3 As System.Windows.Forms.ListView
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList

End Class
