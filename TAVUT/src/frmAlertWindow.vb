' Shows a small always-on-top alert in the lower right of the screen when a drive is reported,
' offering to scan it or skip it. Load builds the buttons in code, starts the form off-screen and
' reserves a stacking slot through GetDisplayPosition. Display then parses the "drive|text"
' argument, fills the labels, sets the hold counter and movement speed, shows the form and starts
' Timer1. Each Timer1 tick either slides the window up, holds and slides it down, or fades it in,
' holds and fades it out, and then closes it. FormClosed gives the slot back so that later alerts
' can reuse it.
Imports System.IO
Imports Microsoft.Win32
Friend Class frmAlertWindow
	
	Private Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cX As Integer, ByVal cY As Integer, ByVal wFlags As Integer) As Integer
	Private Const SPI_GETWORKAREA As Integer = 48
	Private Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" (ByVal uAction As Integer, ByVal uParam As Integer, ByRef lpvParam As Integer, ByVal fuWinIni As Integer) As Integer
	
	''' <summary>
	''' In slide mode, the pixels moved per tick. In fade mode, a step counter: it starts at 100,
	''' falls by 2 per tick while fading in, and rises by 2 per tick while fading out.
	''' </summary>
	Private m_lChangeSpeed As Integer
	''' <summary>
	''' Hold ticks left; once it reaches 0 the window starts leaving. Display sets it to
	''' DisplaySeconds * 100, for example 5 * 100 = 500.
	''' </summary>
	Private m_lCounter As Integer
	''' <summary>
	''' Slot tops are computed as this value minus Height * slot number.
	''' </summary>
	Private m_lScrnBottom As Integer
	''' <summary>
	''' Set once the window has snapped to its slot and been made topmost; cleared when it starts
	''' sliding down.
	''' </summary>
	Private m_bOnTop As Boolean
	''' <summary>
	''' Stacking slot from 1 to 8. With a height of 80, slot 2 sits at m_lScrnBottom - 160.
	''' </summary>
	Private m_lWindowCount As Integer
	
	''' <summary>
	''' When True, the hold counter never counts down, so the window stays until something zeroes
	''' it.
	''' </summary>
	Private m_bManualClose As Boolean
	''' <summary>
	''' When True, the click handlers do not zero the counter.
	''' </summary>
	Private m_bCodeClose As Boolean
	
	Private m_bFade As Boolean

    ''' <summary>
    ''' Above 0 it gives a timed hold, 0 keeps the window until a click, and a negative value also
    ''' sets m_bCodeClose.
    ''' </summary>
    Dim DisplaySeconds As Integer = 5
    ''' <summary>
    ''' Copied into m_bFade by Display; False selects sliding instead of fading.
    ''' </summary>
    Dim bFade As Boolean = False
    Private Sub frmAlertWindow_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Created here because the help link and the Scan button both use it, so Load must run
        ' before they can work.
        Engine32 = New TEngine.cEngine32
        ' Starts off-screen so the window is not seen before it is positioned.
        Me.Location = New Point(-100, -100)

        exit1 = New JalbeRel.Aqua.Controls.TopControls
        With exit1
            Me.Controls.Add(Me.exit1)
            .Location = New Point(272, 2)
            .Name = "Exit1"
            .Size = New Size(16, 16)
            .TabIndex = 7
            .Cursor = Cursors.Hand
            .Image = New Bitmap(Application.StartupPath & "/Skin/Delete.png")
        End With

        cmdOK = New JalbeRel.Aqua.Controls.Button
        With cmdOK
            Me.Controls.Add(Me.cmdOK)
            .Press = True
            .BackColor = Color.LightGray
            .Location = New System.Drawing.Point(236, 28)
            .Name = "cmdOK"
            .Size = New System.Drawing.Size(60, 22)
            .TabIndex = 6
            .Text = "Scan"
            .Font = New Font("Microsoft Sans Serif", 9)
            .Cursor = Cursors.Hand
            .BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/scan.png")
        End With


        cmdCancel = New JalbeRel.Aqua.Controls.Button
        With cmdCancel
            Me.Controls.Add(Me.cmdCancel)
            .Press = True
            .BackColor = Color.LightGray
            .Location = New System.Drawing.Point(236, 52)
            .Name = "cmdCancel"
            .Size = New System.Drawing.Size(60, 22)
            .TabIndex = 7
            .Text = "Skip"
            .Font = New Font("Microsoft Sans Serif", 9)
            .Cursor = Cursors.Hand
            .BackgroundImage = New Bitmap(Application.StartupPath & "/Skin/skip.png")
        End With

        Dim iXLoc As Integer


        ' The window is first placed 10 pixels above the working-area bottom, 310 pixels in from
        ' its right edge.
        m_lScrnBottom = My.Computer.Screen.WorkingArea.Bottom - 10
        iXLoc = My.Computer.Screen.WorkingArea.Right - 310

        Call Me.SetBounds(iXLoc, m_lScrnBottom, 300, 80)
        ' Reserves a slot in the m_iActiveAlertWindows bitmask; FormClosed releases it.
        Call GetDisplayPosition(True)


        TopMost = True

        With Me
            ' For a working-area height of 1040 and a Height of 80, Top becomes 950.
            .Top = My.Computer.Screen.WorkingArea.Height - (Height + 10)
        End With


    End Sub
    Dim CurrentDisk As String

    Private Sub frmAlertWindow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Click
    End Sub
	
	''' <summary>
	''' Zeroing the counter ends the hold, so the next tick starts the exit.
	''' </summary>
	Private Sub lblMessage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		If Not m_bCodeClose Then
			m_lCounter = 0
		End If
	End Sub
	
	Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim lCtr As Integer
		
		' Fade branch: fade in at the window's slot, hold, fade out, then close.
		If m_bFade Then
			If m_lCounter > 0 Then
                ' From 100 in steps of 2, this phase lasts 50 ticks. Only the first tick, where
                ' Opacity is still 0.1, runs the loop; each loop sleeps nine times for 100 ms, so
                ' that tick takes about 0.9 seconds.
                If m_lChangeSpeed > 0 Then
                    m_lChangeSpeed = m_lChangeSpeed - 2
                    Top = m_lScrnBottom - (Me.Height * m_lWindowCount)
                    If Opacity <> 0.99 Then
                        For lCtr = 1 To 9
                            Opacity = lCtr / 10
                            System.Threading.Thread.Sleep(100)
                        Next 
                    End If
                    Opacity = 0.99
                    TopMost = True
                Else
                    ' After the fade-in phase, the hold counts down unless closing is manual.
                    If Not m_bManualClose Then
                        m_lCounter = m_lCounter - 1
                    End If
                End If
			Else
                ' Starting from 0, it takes 51 ticks to pass 100, and the following tick closes
                ' the window.
                If m_lChangeSpeed <= 100 Then
                    m_lChangeSpeed = m_lChangeSpeed + 2
                    If Opacity = 0.99 Then
                        For lCtr = 9 To 1 Step -1
                            Opacity = lCtr / 10
                            System.Threading.Thread.Sleep(100)
                        Next 
                        Opacity = 0
                    End If
                Else
                    Close()
                End If
			End If
		Else
			' Slide branch: rise to the slot, hold there, then sink off-screen.
			If m_lCounter > 0 Then
                ' Example: with m_lScrnBottom at 1030, slot 2 targets 870. From 950 at speed 100
                ' the window moves to 850, then the next tick snaps it to 870. The Top > 0 test
                ' stops the rise at the top of the screen.
                If (Top > 0) And ((Top > (m_lScrnBottom - (Me.Height * m_lWindowCount)))) Then
                    Top = Top - m_lChangeSpeed
                    TopMost = True
                Else
                    If Not m_bOnTop Then
                        Top = m_lScrnBottom - (Me.Height * m_lWindowCount)
                        If Top < 0 Then
                            Top = 0
                        End If
                        m_bOnTop = True
                        TopMost = True
                    End If
                    If Not m_bManualClose Then
                        m_lCounter = m_lCounter - 1
                    End If
                End If
			Else
                ' Sinks until the top passes the primary screen height, then closes.
                If Top <= Screen.PrimaryScreen.Bounds.Height Then
                    If m_bOnTop Then
                        m_bOnTop = False
                        TopMost = False
                    End If
                    Top = Top + m_lChangeSpeed
                Else
                    Close()
                End If
			End If
		End If
    End Sub
	
	''' <summary>
	''' Releasing the slot here is what lets the next alert take the lowest free position.
	''' </summary>
	Private Sub frmAlertWindow_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Call GetDisplayPosition(False)
		Me.Dispose()
	End Sub
	
	Private Sub SetOnTop(Optional ByVal bSetOnTop As Boolean = True)
		TopMost = bSetOnTop
	End Sub

	Private Sub GetDisplayPosition(ByVal SetPosition As Boolean)
        If SetPosition Then
            ' Takes the lowest clear bit of the first seven. For example, a mask of 5 (slots 1 and
            ' 3 in use) gives slot 2 and a new mask of 7. Once all seven are taken, every further
            ' window shares slot 8.
            If (m_iActiveAlertWindows And 1) = 0 Then
                m_lWindowCount = 1
                m_iActiveAlertWindows = m_iActiveAlertWindows Or 1
            ElseIf (m_iActiveAlertWindows And 2) = 0 Then
                m_lWindowCount = 2
                m_iActiveAlertWindows = m_iActiveAlertWindows Or 2
            ElseIf (m_iActiveAlertWindows And 4) = 0 Then
                m_lWindowCount = 3
                m_iActiveAlertWindows = m_iActiveAlertWindows Or 4
            ElseIf (m_iActiveAlertWindows And 8) = 0 Then
                m_lWindowCount = 4
                m_iActiveAlertWindows = m_iActiveAlertWindows Or 8
            ElseIf (m_iActiveAlertWindows And 16) = 0 Then
                m_lWindowCount = 5
                m_iActiveAlertWindows = m_iActiveAlertWindows Or 16
            ElseIf (m_iActiveAlertWindows And 32) = 0 Then
                m_lWindowCount = 6
                m_iActiveAlertWindows = m_iActiveAlertWindows Or 32
            ElseIf (m_iActiveAlertWindows And 64) = 0 Then
                m_lWindowCount = 7
                m_iActiveAlertWindows = m_iActiveAlertWindows Or 64
            Else
                m_lWindowCount = 8
                m_iActiveAlertWindows = m_iActiveAlertWindows Or 128
            End If
        Else
            ' Xor toggles the bit taken at setup, so this must run once per window; slot 8, which
            ' several windows can share, is cleared with And Not.
            Select Case m_lWindowCount
                Case 1 : m_iActiveAlertWindows = m_iActiveAlertWindows Xor 1
                Case 2 : m_iActiveAlertWindows = m_iActiveAlertWindows Xor 2
                Case 3 : m_iActiveAlertWindows = m_iActiveAlertWindows Xor 4
                Case 4 : m_iActiveAlertWindows = m_iActiveAlertWindows Xor 8
                Case 5 : m_iActiveAlertWindows = m_iActiveAlertWindows Xor 16
                Case 6 : m_iActiveAlertWindows = m_iActiveAlertWindows Xor 32
                Case 7 : m_iActiveAlertWindows = m_iActiveAlertWindows Xor 64
                Case Else : m_iActiveAlertWindows = m_iActiveAlertWindows And Not 128
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Get returns nothing, so reading it gives False. Setting True ends the hold.
    ''' </summary>
    Public Property CloseActivate() As Boolean
        Get
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                m_lCounter = 0
            End If
        End Set
    End Property

    Public Sub Display(ByVal DriveAndName As String)
        Dim strTemp() As String
        ' Appending "" turns Nothing into an empty string. The argument needs at least one "|", or
        ' strTemp(1) throws. For example, "E:\|New device" gives the drive "E:\" and the text "New
        ' device".
        strTemp = Split(DriveAndName & "", "|", , CompareMethod.Text)
        CurrentDisk = strTemp(0)
        lblURL.Text = strTemp(1)
        ' DriveInfo throws on an invalid drive name. A drive that is not ready (no media yet) has
        ' no label to read, so it shows as "USB Disk".
        Dim tDrive As New DriveInfo(strTemp(0))
        If tDrive.IsReady AndAlso tDrive.VolumeLabel <> "" Then
            lblReson.Text = tDrive.VolumeLabel & " [ " & strTemp(0) & " ]"
        Else
            lblReson.Text = "USB Disk" & " [ " & strTemp(0) & " ]"
        End If

        ' For 0 or a negative value the counter sits at 1 and never counts down, so only a click
        ' zeroes it.
        If DisplaySeconds < 1 Then
            m_bManualClose = True
            m_lCounter = 1
            If DisplaySeconds = 0 Then
            Else
                m_bCodeClose = True
            End If
        Else
            ' With the default of 5 this gives 500 ticks.
            m_lCounter = DisplaySeconds * 100
        End If

        m_bFade = bFade

        ' Fade mode places the window straight at its slot, nearly transparent, and the first tick
        ' fades it in.
        If m_bFade Then
            Opacity = 0.1
            m_lChangeSpeed = 100
            Top = m_lScrnBottom - (Me.Height * m_lWindowCount)
            If Top < 0 Then
                Top = 0
            End If
            Call SetOnTop(True)
        Else
            ' Stacked windows travel farther, so they move 100 pixels per tick instead of 50.
            If m_lWindowCount > 1 Then
                m_lChangeSpeed = 100
            Else
                m_lChangeSpeed = 50
            End If
        End If
        Me.Show()

        ' All movement and closing from here on is driven by Timer1.
        Timer1.Enabled = True


    End Sub

    ''' <summary>
    ''' Zeroing the counter first keeps the hold from continuing while the form closes.
    ''' </summary>
    Private Sub exit1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles exit1.Click
        If Not m_bCodeClose Then
            m_lCounter = 0
        End If
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Engine32.ViewHelp()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Launches the program path in Engine32.myt with "/usbsc|" and the drive, and does not
        ' wait for it to finish.
        Shell(Engine32.myt + " /usbsc|" + CurrentDisk, AppWinStyle.NormalFocus, False, -1)
        If Not m_bCodeClose Then
            m_lCounter = 0
        End If
        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        If Not m_bCodeClose Then
            m_lCounter = 0
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Created in Load and used by the help link and the Scan button.
    ''' </summary>
    Friend WithEvents Engine32 As TEngine.cEngine32
End Class
