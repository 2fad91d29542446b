''' <summary>
''' The console's main window: one button for each page above a panel that holds the five pages. Each
''' page is made once and shown by its Visible; the engine is loaded before any page uses it, and the
''' guards that its settings enable are started.
''' </summary>
Public Class frmMain
    Inherits Form

    Private ReadOnly PagePanel As New Panel With {.Location = New Point(0, 30), .AutoSize = True}

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        mTAV.DBLOAD()
        StartGuard(mTAV.Engine32.EnableRNTScan, "TAVRN", mTAV.Engine32.mytRNT)
        StartGuard(mTAV.Engine32.EnableUSBScan, "TAVUT", mTAV.Engine32.mytUSB)
        StartGuard(mTAV.Engine32.EnableURLScan, "TAVUS", mTAV.Engine32.myturl)
        Text = My.Application.Info.Title
        AutoSize = True
        Controls.Add(PagePanel)
        AddPage("Security Status", New Page01)
        AddPage("System Scan", New Page02)
        AddPage("Threat Box", New Page03)
        AddPage("Settings", New Page04)
        AddPage("Updates", New Page06)
        ShowPage(PagePanel.Controls(0))
    End Sub

    ''' <summary>Starts a guard with the engine's command, as Page04 does, when it is enabled and not running.</summary>
    Private Sub StartGuard(ByVal enabled As Boolean, ByVal name As String, ByVal command As String)
        If enabled AndAlso mTAV.Engine32.GetBrowser(name) Is Nothing Then Shell(command, AppWinStyle.NormalFocus)
    End Sub

    Private Sub AddPage(ByVal title As String, ByVal page As Control)
        Dim pageButton As New System.Windows.Forms.Button With {.Text = title, .Location = New Point(PagePanel.Controls.Count * 156, 0), .Size = New Size(156, 30)}
        AddHandler pageButton.Click, Sub() ShowPage(page)
        Controls.Add(pageButton)
        PagePanel.Controls.Add(page)
    End Sub

    ''' <summary>Hides the other pages and shows this one, which refreshes itself when shown.</summary>
    Private Sub ShowPage(ByVal page As Control)
        For Each other As Control In PagePanel.Controls
            other.Visible = False
        Next
        page.Visible = True
    End Sub
End Class
