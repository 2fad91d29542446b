' Builds a page of eight skinned DetailsButton tiles in a three-column, three-row grid, each of
' which starts an external scan process. Load creates and places the tiles, then calls
' RefreshTabbut so their pressed look matches SelctPage. Each click handler stores its tile number
' in SelctPage and redraws the tiles so only that one shows pressed. It then passes a scan key to
' OpenTool, which maps the key to a command-line switch and launches mTAV.Engine32.myt through
' Shell. The wide sixth tile also accepts files dragged onto it and starts one custom-scan process
' per dropped path.
Imports System.IO
Imports System.StringSplitOptions


Public Class Page02
    ''' <summary>
    ''' Number of the tile last clicked, 1 to 8. It stays 0 until the first click, and RefreshTabbut
    ''' matches 0 to no case.
    ''' </summary>
    Private SelctPage As Integer
    ''' <summary>
    ''' Win32 GetSystemTimes fills the three Int64 values with system idle, kernel and user times in
    ''' 100-nanosecond units and returns False on failure. Auto picks the character set, which has
    ''' no effect here because no strings are passed.
    ''' </summary>
    Public Declare Auto Function GetSystemTimes _
        Lib "kernel32.dll" ( _
            ByRef idleTime As Int64, _
            ByRef kernelTime As Int64, _
            ByRef userTime As Int64) As Boolean

    ''' <summary>
    ''' Runs when the page loads. RefreshTabbut at the end depends on all eight tiles having been
    ''' assigned above it.
    ''' </summary>
    Private Sub Page02_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Layout grid. Lf and tp are the top-left of the first tile, wi and he are the tile size,
        ' spy is the vertical gap between rows and spx is the horizontal gap between columns. For
        ' example, row 3 sits at y = 60 + 110*2 + 5*2 = 290 and column 2 at x = 12 + 270 + 0 =
        ' 282.
        Dim Lf = 12
        Dim tp = 60
        Dim wi = 270
        Dim he = 110
        Dim spy = 5
        Dim spx = 0
        '
        'But1
        Me.dbut1 = New JalbeRel.Aqua.Controls.DetailsButton
        Me.Controls.Add(dbut1)
        Me.dbut1.BackColor = System.Drawing.Color.LightGray
        ' First column, first row: the top-left is exactly (Lf, tp) = (12, 60).
        Me.dbut1.Location = New System.Drawing.Point(Lf, tp)
        Me.dbut1.Name = "but1"
        Me.dbut1.Size = New System.Drawing.Size(wi, he)
        Me.dbut1.TabIndex = 1
        Me.dbut1.Text = "Full Scan"
        Me.dbut1.DetailsText = "This will scan all drives on your computer."
        Me.dbut1.StatusText = "[CLICK ON HERE]"
        Me.dbut1.StatusTextColor = System.Drawing.Color.Black
        Me.dbut1.DetailsTextColor = System.Drawing.Color.Black
        Me.dbut1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.dbut1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14)
        ' Each image is read from the Skin folder beside the executable. New Bitmap throws if a
        ' file is missing, which ends Load there, so the tiles after that point are not built.
        Me.dbut1.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/Full.png")
        Me.dbut1.nImage = New Bitmap(Application.StartupPath & "/Skin/Sbut.png")
        Me.dbut1.hImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_h.png")
        Me.dbut1.dImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_d.png")
        Me.dbut1.AllArrangement = "Top"
        'But2
        Me.dbut2 = New JalbeRel.Aqua.Controls.DetailsButton
        Me.Controls.Add(dbut2)
        Me.dbut2.BackColor = System.Drawing.Color.LightGray
        ' Second row of column 1: y = 60 + 110 + 5 = 175. This leaves a 5-pixel gap below the
        ' first tile, which ends at 170.
        Me.dbut2.Location = New System.Drawing.Point(Lf, tp + he * 1 + spy)
        Me.dbut2.Name = "but2"
        Me.dbut2.Size = New System.Drawing.Size(wi, he)
        Me.dbut2.TabIndex = 2
        Me.dbut2.Text = "USB Scan"
        Me.dbut2.DetailsText = "This will scan all USB drives on your computer."
        Me.dbut2.StatusText = "[CLICK ON HERE]"
        Me.dbut2.StatusTextColor = System.Drawing.Color.Black
        Me.dbut2.DetailsTextColor = System.Drawing.Color.Black
        Me.dbut2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14)
        Me.dbut2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.dbut2.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/USB.png")
        Me.dbut2.nImage = New Bitmap(Application.StartupPath & "/Skin/Sbut.png")
        Me.dbut2.hImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_h.png")
        Me.dbut2.dImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_d.png")
        Me.dbut2.AllArrangement = "Top"
        '
        'But3
        Me.dbut3 = New JalbeRel.Aqua.Controls.DetailsButton
        Me.Controls.Add(dbut3)
        Me.dbut3.BackColor = System.Drawing.Color.LightGray
        Me.dbut3.Location = New System.Drawing.Point(Lf, tp + he * 2 + spy * 2)
        Me.dbut3.Name = "but3"
        Me.dbut3.Size = New System.Drawing.Size(wi, he)
        Me.dbut3.TabIndex = 3
        Me.dbut3.Text = "Custom Scan"
        Me.dbut3.DetailsText = "This will scan selected Drive or Directory on your computer."
        Me.dbut3.StatusText = "[CLICK ON HERE]"
        Me.dbut3.StatusTextColor = System.Drawing.Color.Black
        Me.dbut3.DetailsTextColor = System.Drawing.Color.Black
        Me.dbut3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14)
        Me.dbut3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.dbut3.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/Custom.png")
        Me.dbut3.nImage = New Bitmap(Application.StartupPath & "/Skin/Sbut.png")
        Me.dbut3.hImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_h.png")
        Me.dbut3.dImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_d.png")
        Me.dbut3.AllArrangement = "Top"
        '
        'But4
        Me.dbut4 = New JalbeRel.Aqua.Controls.DetailsButton
        Me.Controls.Add(dbut4)
        Me.dbut4.BackColor = System.Drawing.Color.LightGray
        ' Column 2 starts right after column 1 because spx is 0: x = 12 + 270 = 282, so the tiles
        ' touch horizontally.
        Me.dbut4.Location = New System.Drawing.Point(Lf + wi + spx, tp)
        Me.dbut4.Name = "but4"
        Me.dbut4.Size = New System.Drawing.Size(wi, he)
        Me.dbut4.TabIndex = 4
        Me.dbut4.Text = "Process Scan"
        Me.dbut4.DetailsText = "This will scan current processing application and processing modules. "
        Me.dbut4.StatusText = "[CLICK ON HERE]"
        Me.dbut4.StatusTextColor = System.Drawing.Color.Black
        Me.dbut4.DetailsTextColor = System.Drawing.Color.Black
        Me.dbut4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14)
        Me.dbut4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.dbut4.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/Process.png")
        Me.dbut4.nImage = New Bitmap(Application.StartupPath & "/Skin/Sbut.png")
        Me.dbut4.hImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_h.png")
        Me.dbut4.dImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_d.png")
        Me.dbut4.AllArrangement = "Top"
        '
        'But5
        Me.dbut5 = New JalbeRel.Aqua.Controls.DetailsButton
        Me.Controls.Add(dbut5)
        Me.dbut5.BackColor = System.Drawing.Color.LightGray
        Me.dbut5.Location = New System.Drawing.Point(Lf + wi + spx, tp + he * 1 + spy)
        Me.dbut5.Name = "but5"
        Me.dbut5.Size = New System.Drawing.Size(wi, he)
        Me.dbut5.TabIndex = 5
        Me.dbut5.Text = "RootKit Scan"
        Me.dbut5.DetailsText = "This will scan selected Roots on your computer. "
        Me.dbut5.StatusText = "[CLICK ON HERE]"
        Me.dbut5.StatusTextColor = System.Drawing.Color.Black
        Me.dbut5.DetailsTextColor = System.Drawing.Color.Black
        Me.dbut5.Font = New System.Drawing.Font("Microsoft Sans Serif", 14)
        Me.dbut5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.dbut5.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/Root.png")
        Me.dbut5.nImage = New Bitmap(Application.StartupPath & "/Skin/Sbut.png")
        Me.dbut5.hImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_h.png")
        Me.dbut5.dImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_d.png")
        Me.dbut5.AllArrangement = "Top"
        '
        'But6
        Me.dbut6 = New JalbeRel.Aqua.Controls.DetailsButton
        Me.Controls.Add(dbut6)
        ' This is the only tile with AllowDrop set, which is what lets its DragEnter and DragDrop
        ' handlers below fire at all.
        Me.dbut6.AllowDrop = True
        Me.dbut6.BackColor = System.Drawing.Color.LightGray
        Me.dbut6.Location = New System.Drawing.Point(Lf + wi + spx, tp + he * 2 + spy * 2)
        Me.dbut6.Name = "but6"
        ' Double width, 540 pixels. Starting at x = 282, it ends at 822, the right edge of column
        ' 3. It covers the third-row cell of column 3, which dbut7 and dbut8 leave empty because
        ' they fill only its first two rows.
        Me.dbut6.Size = New System.Drawing.Size(wi * 2, he)
        Me.dbut6.TabIndex = 6
        Me.dbut6.Text = "Dropup Scan"
        Me.dbut6.DetailsText = "Fro a custom scan of an object drag it here"
        Me.dbut6.StatusText = "[DROP ON HERE]"
        Me.dbut6.StatusTextColor = System.Drawing.Color.Black
        Me.dbut6.DetailsTextColor = System.Drawing.Color.Black
        Me.dbut6.Font = New System.Drawing.Font("Microsoft Sans Serif", 14)
        Me.dbut6.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/Drop.png")
        ' This tile uses its own image set (Sbut1, Sbut_h1, Sbut_d1), while all seven other tiles
        ' share Sbut, Sbut_h and Sbut_d.
        Me.dbut6.nImage = New Bitmap(Application.StartupPath & "/Skin/Sbut1.png")
        Me.dbut6.hImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_h1.png")
        Me.dbut6.dImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_d1.png")
        Me.dbut6.AllArrangement = "Top"
        '
        'But7
        Me.dbut7 = New JalbeRel.Aqua.Controls.DetailsButton
        Me.Controls.Add(dbut7)
        Me.dbut7.BackColor = System.Drawing.Color.LightGray
        ' Column 3: x = 12 + 270 + 270 + 0 = 552. The spx term is added once here as in column 2,
        ' so a nonzero spx would shift columns 2 and 3 together and keep them touching each other.
        Me.dbut7.Location = New System.Drawing.Point(Lf + wi + wi + spx, tp)
        Me.dbut7.Name = "dbut7"
        Me.dbut7.Size = New System.Drawing.Size(wi, he)
        Me.dbut7.TabIndex = 7
        Me.dbut7.Text = "Registry Scan"
        Me.dbut7.DetailsText = "This will scan registry on your computer. "
        Me.dbut7.StatusText = "[CLICK ON HERE]"
        Me.dbut7.DetailsTextColor = System.Drawing.Color.Black
        Me.dbut7.StatusTextColor = System.Drawing.Color.Black
        Me.dbut7.Font = New System.Drawing.Font("Microsoft Sans Serif", 14)
        Me.dbut7.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/Registry.png")
        Me.dbut7.nImage = New Bitmap(Application.StartupPath & "/Skin/Sbut.png")
        Me.dbut7.hImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_h.png")
        Me.dbut7.dImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_d.png")
        Me.dbut7.AllArrangement = "Top"
        '
        'But8
        Me.dbut8 = New JalbeRel.Aqua.Controls.DetailsButton
        Me.Controls.Add(dbut8)
        Me.dbut8.BackColor = System.Drawing.Color.LightGray
        Me.dbut8.Location = New System.Drawing.Point(Lf + wi + wi + spx, tp + he * 1 + spy)
        Me.dbut8.Name = "dbut8"
        Me.dbut8.Size = New System.Drawing.Size(wi, he)
        Me.dbut8.TabIndex = 8
        Me.dbut8.Text = "Quick Scan"
        Me.dbut8.DetailsText = "This will scan importent system location on your computer."
        Me.dbut8.StatusText = "[CLICK ON HERE]"
        Me.dbut8.StatusTextColor = System.Drawing.Color.Black
        Me.dbut8.DetailsTextColor = System.Drawing.Color.Black
        Me.dbut8.Font = New System.Drawing.Font("Microsoft Sans Serif", 14)
        Me.dbut8.BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/quick.png")
        Me.dbut8.nImage = New Bitmap(Application.StartupPath & "/Skin/Sbut.png")
        Me.dbut8.hImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_h.png")
        Me.dbut8.dImage = New Bitmap(Application.StartupPath & "/Skin/Sbut_d.png")
        Me.dbut8.AllArrangement = "Top"
        ' Applies the current SelctPage to the new tiles. On first load SelctPage is 0, so no
        ' Press flag is set and the tiles are only repainted.
        RefreshTabbut()

    End Sub

    ''' <summary>
    ''' Gives the pressed look to the tile numbered by SelctPage and clears it on the other seven.
    ''' For example, with SelctPage = 4 only dbut4.Press becomes True. A value outside 1 to 8
    ''' matches no case and leaves every Press flag as it was.
    ''' </summary>
    Public Sub RefreshTabbut()

        Select Case SelctPage
            Case 1 : dbut1.Press = True : dbut2.Press = False : dbut3.Press = False : dbut4.Press = False : dbut5.Press = False : dbut6.Press = False : dbut7.Press = False : dbut8.Press = False
            Case 2 : dbut1.Press = False : dbut2.Press = True : dbut3.Press = False : dbut4.Press = False : dbut5.Press = False : dbut6.Press = False : dbut7.Press = False : dbut8.Press = False
            Case 3 : dbut1.Press = False : dbut2.Press = False : dbut3.Press = True : dbut4.Press = False : dbut5.Press = False : dbut6.Press = False : dbut7.Press = False : dbut8.Press = False
            Case 4 : dbut1.Press = False : dbut2.Press = False : dbut3.Press = False : dbut4.Press = True : dbut5.Press = False : dbut6.Press = False : dbut7.Press = False : dbut8.Press = False
            Case 5 : dbut1.Press = False : dbut2.Press = False : dbut3.Press = False : dbut4.Press = False : dbut5.Press = True : dbut6.Press = False : dbut7.Press = False : dbut8.Press = False
            Case 6 : dbut1.Press = False : dbut2.Press = False : dbut3.Press = False : dbut4.Press = False : dbut5.Press = False : dbut6.Press = True : dbut7.Press = False : dbut8.Press = False
            Case 7 : dbut1.Press = False : dbut2.Press = False : dbut3.Press = False : dbut4.Press = False : dbut5.Press = False : dbut6.Press = False : dbut7.Press = True : dbut8.Press = False
            Case 8 : dbut1.Press = False : dbut2.Press = False : dbut3.Press = False : dbut4.Press = False : dbut5.Press = False : dbut6.Press = False : dbut7.Press = False : dbut8.Press = True
        End Select
        ' Refresh invalidates and redraws each tile at once, so the new Press state is painted
        ' before the click handler goes on to launch the scan.
        dbut1.Refresh()
        dbut2.Refresh()
        dbut3.Refresh()
        dbut4.Refresh()
        dbut5.Refresh()
        dbut6.Refresh()
        dbut7.Refresh()
        dbut8.Refresh()

    End Sub

    ''' <summary>
    ''' Every click handler keeps this order: record the tile number, repaint, then launch.
    ''' Repainting before setting SelctPage would show the previous selection.
    ''' </summary>
    Private Sub dbut1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbut1.Click
        SelctPage = 1
        RefreshTabbut()
        OpenTool("FullScan")

    End Sub

    Private Sub dbut2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbut2.Click
        SelctPage = 2
        RefreshTabbut()
        OpenTool("USBScan")
    End Sub
    ''' <summary>
    ''' The key CustomeScan must match the Case label in OpenTool character for character. Otherwise
    ''' no case runs and nothing is launched.
    ''' </summary>
    Private Sub dbut3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbut3.Click
        SelctPage = 3
        RefreshTabbut()
        OpenTool("CustomeScan")
    End Sub


    Private Sub dbut4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbut4.Click
        SelctPage = 4
        RefreshTabbut()
        OpenTool("ProcessScan")
    End Sub

    Private Sub dbut5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbut5.Click
        SelctPage = 5
        RefreshTabbut()
        OpenTool("RootkitScan")
    End Sub

    ''' <summary>
    ''' Clicking the drop tile only marks it pressed and passes its key on. Dropped items are sent
    ''' for scanning by dbut6_DragDrop.
    ''' </summary>
    Private Sub dbut6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbut6.Click
        SelctPage = 6
        RefreshTabbut()
        OpenTool("DropupScan")

    End Sub

    ''' <summary>
    ''' Maps a scan key to a command-line switch and starts mTAV.Engine32.myt with it through Shell.
    ''' Shell returns as soon as the process has started, without waiting for it to finish, so the
    ''' page stays usable. An unrecognised key matches no case and starts nothing. For example,
    ''' "ProcessScan" produces myt followed by " /prosc". Shell raises an exception if the program
    ''' cannot be started, and nothing here catches it.
    ''' </summary>
    Sub OpenTool(ByVal sc As String)
        Select Case sc
            Case "FullScan"
                Shell(mTAV.Engine32.myt & " /fulsc", AppWinStyle.NormalFocus)
            Case "USBScan"
                ' The USB and custom switches end with a bar and nothing after it. The drop
                ' handler uses the same /cussc| form with a path placed after the bar.
                Shell(mTAV.Engine32.myt & " /usbsc" & "|", AppWinStyle.NormalFocus)
            Case "CustomeScan"
                Shell(mTAV.Engine32.myt & " /cussc" & "|", AppWinStyle.NormalFocus)
            Case "ProcessScan"
                Shell(mTAV.Engine32.myt & " /prosc", AppWinStyle.NormalFocus)
            Case "RootkitScan"
                Shell(mTAV.Engine32.myt & " /rkit", AppWinStyle.NormalFocus)
            Case "RegistryScan"
                Shell(mTAV.Engine32.myt & " /regsc", AppWinStyle.NormalFocus)
            Case "QuickScan"
                Shell(mTAV.Engine32.myt & " /quksc", AppWinStyle.NormalFocus)
            Case "DropupScan"
        End Select
    End Sub

    Private Sub dbut6_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dbut6.DragDrop
        ' Holds the full paths of every dropped file or folder. DragEnter allows the drop only for
        ' FileDrop data, so the cast to a String array matches what arrives.
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        Dim strFile As String
        ' Starts one separate scan process per path, all running at once because Shell does not
        ' wait. For example, dropping three files launches three processes, each with its own path
        ' after /cussc|.
        For Each strFile In files
            Shell(mTAV.Engine32.myt & " /cussc" & "|" & strFile, AppWinStyle.NormalFocus)
        Next
    End Sub

    ''' <summary>
    ''' Runs as a drag enters the tile. Copy shows the copy cursor and allows the drop for files,
    ''' while None refuses any other data, so DragDrop is not raised for it.
    ''' </summary>
    Private Sub dbut6_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dbut6.DragEnter
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) = True Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Registry scan tile, top of column 3, following the same record, repaint and launch order as
    ''' the other tiles.
    ''' </summary>
    Private Sub dbut7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbut7.Click
        SelctPage = 7
        RefreshTabbut()
        OpenTool("RegistryScan")
    End Sub

    ''' <summary>
    ''' Quick scan tile, second row of column 3. Its key QuickScan must match OpenTool exactly, as
    ''' with the others.
    ''' </summary>
    Private Sub dbut8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbut8.Click
        SelctPage = 8
        RefreshTabbut()
        OpenTool("QuickScan")
    End Sub
End Class
