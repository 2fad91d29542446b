Option Strict Off
Option Explicit On
Friend Class frmAlertWindow
	Inherits System.Windows.Forms.Form

    Private Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" (ByVal uAction As Integer, ByVal uParam As Integer, ByRef lpvParam As Integer, ByVal fuWinIni As Integer) As Integer
    Private Declare Function SetWindowPos Lib "user32" Alias "SetWindowPos" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cX As Integer, ByVal cY As Integer, ByVal wFlags As Integer) As Integer
    Const SPI_GETWORKAREA As Integer = 48

    'Fade variables
    Private m_lChangeSpeed As Integer 'Distance to move per interval
    'Others
    Private m_lCounter As Integer 'The number of ticks to display
    Private m_lScrnBottom As Integer 'The bottom coord on the current screen
    Private m_bOnTop As Boolean 'Indicates if the window is on top
    Private m_lWindowCount As Integer 'Display window position number
    Private m_bManualClose As Boolean
    Private m_bCodeClose As Boolean
    Private m_bFade As Boolean


    Private DisplaySeconds As Integer = 5
    Private bFade As Boolean = True
    Private CurrentDisk As String

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim baseParams As System.Windows.Forms.CreateParams = MyBase.CreateParams
            ' Adds the Win32 CS_DROPSHADOW class style (&H20000), so the borderless window still
            ' draws a shadow. The style is read when the window class is created, so it must be
            ' set here and not after the handle exists.
            baseParams.ClassStyle = baseParams.ClassStyle Or &H20000
            Return baseParams
        End Get
    End Property
    Private Sub frmAlertWindow_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        exit1 = New ELVILOR.JalbeRel.Aqua.Controls.TopControls
        Controls.Add(exit1)
        With exit1
            .Location = New System.Drawing.Point(272, 2)
            .Name = "Exit1"
            .Size = New System.Drawing.Size(16, 16)
            .TabIndex = 7
            .Cursor = System.Windows.Forms.Cursors.Hand
            ' The image file is read from the Skin folder beside the executable. Loading fails if
            ' that file is missing.
            .Image = New Bitmap(Application.StartupPath & "/Skin/Delete.png")
        End With
        Dim iLeft As Integer
        'get the bottom right of the current screen,taking the tray window into account
        m_lScrnBottom = My.Computer.Screen.WorkingArea.Bottom - 10
        ' 310 is the 300 px width plus a 10 px margin from the right edge.
        iLeft = My.Computer.Screen.WorkingArea.Right - 310

        Me.SetBounds(iLeft, m_lScrnBottom, 300, 80)

        'get the window position on the screen
        GetDisplayPosition(True)

        Me.TopMost = True

        ' This uses the working area height, not its bottom, and replaces the Top value set above.
        Top = My.Computer.Screen.WorkingArea.Height - (Height + 10)
    End Sub

    Private Sub frmAlertWindow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Click

    End Sub

    Private Sub lblMessage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' m_bCodeClose blocks this click from closing the window.
        If Not m_bCodeClose Then
            'Triggers the form to close next iteration
            m_lCounter = 0
        End If
    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        If m_bFade Then
            'Fade up from bottom, we need to fade in/out
            If m_lCounter > 0 Then

                ' The fade-in phase starts at 100 and loses 2 per tick, so it lasts 50 ticks
                ' before the display countdown begins.
                If m_lChangeSpeed > 0 Then

                    'Bubble the form up
                    m_lChangeSpeed = m_lChangeSpeed - 2
                    ' Each slot sits one window height above the previous one. Example: a working
                    ' area bottom of 1040 makes m_lScrnBottom 1030, so slot 2 with height 80 puts
                    ' Top at 870.
                    Me.Top = m_lScrnBottom - (Height * m_lWindowCount)

                    If Opacity <> 1 * 0.99 Then
                        Dim i As Integer

                        ' Sleep runs on the UI thread, so the window neither repaints nor responds
                        ' for about 0.9 s while this loop runs.
                        For i = 1 To 9
                            Opacity = i / 10
                            System.Threading.Thread.Sleep(100)
                        Next
                    End If
                    Opacity = 1 * 0.99
                    TopMost = True

                Else
                    'No longer fading in
                    If Not m_bManualClose Then
                        'If the user forced a close during the fade-in process, don't alter the counter
                        m_lCounter = m_lCounter - 1
                    End If

                End If

            Else

                'Fade complete, so close
                If m_lChangeSpeed <= 100 Then

                    'Fade out
                    m_lChangeSpeed = m_lChangeSpeed + 2

                    ' The fade-out phase counts up from about 0 past 100 in steps of 2 before
                    ' Close is called. The opacity loop runs only while Opacity still holds 0.99.
                    If Opacity = 1 * 0.99 Then
                        Dim i As Integer

                        For i = 9 To 1 Step -1
                            Opacity = i / 10
                            System.Threading.Thread.Sleep(100)
                        Next

                        Opacity = 0 'Make the form totally invisible
                    End If

                Else
                    Close()
                End If
            End If
        Else
            'Traditional MSN-style slide-up
            If m_lCounter > 0 Then
                'Counter not expired; form on screen but not yet in final position
                If Me.Top > 0 And Me.Top > m_lScrnBottom - (Me.Height * m_lWindowCount) Then

                    ' Slot 1 climbs 50 px per tick and higher slots climb 100 px per tick.
                    Me.Top = Me.Top - m_lChangeSpeed
                    TopMost = True

                Else
                    'counter not expired, form on screen, and form on right bottom
                    If Not m_bOnTop Then
                        ' Snaps to the exact slot position, because the last step can overshoot
                        ' it.
                        Me.Top = m_lScrnBottom - (Me.Height * m_lWindowCount)

                        ' Clamping keeps high slots on small screens from going above the top
                        ' edge.
                        If Me.Top < 0 Then
                            Me.Top = 0
                        End If
                        m_bOnTop = True
                        TopMost = True
                    End If

                    'If the user has forced a close during this state, don't alter the counter
                    If Not m_bManualClose Then
                        m_lCounter = m_lCounter - 1
                    End If
                End If
            Else
                'Counter expired; initiate down slide until form is off-screen, or user closes
                'form manually - note this will loop contiguously if m_bManualClose = True
                If Me.Top <= Screen.PrimaryScreen.Bounds.Height Then
                    'We're still on screen
                    If m_bOnTop Then
                        'The user probably forced an early close, so we need to reset variables
                        m_bOnTop = False
                        TopMost = False
                    End If

                    ' Moves down by the same step that was used to rise.
                    Me.Top = Me.Top + m_lChangeSpeed
                Else
                    'Down slide complete, so close
                    Me.Close()
                End If
            End If
        End If
    End Sub

    Private Sub frmAlertWindow_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Frees this window's slot so the next alert can stack into it.
        GetDisplayPosition(False)
        Me.Dispose()
    End Sub

    Private Sub SetOnTop(Optional ByVal bSetOnTop As Boolean = True)
        'Keep the window above or let it go below other windows
        Me.TopMost = bSetOnTop

    End Sub
    Private Sub GetDisplayPosition(ByVal SetPosition As Boolean)

        If SetPosition Then
            ' Each of the eight stack slots owns one bit (slot n is bit 2^(n-1)), and the lowest
            ' clear bit wins. Example: a mask of 5 (slots 1 and 3 taken) gives slot 2 and leaves
            ' the mask at 7. When all eight bits are set, slot 8 is handed out again.
            If (mTAV.m_iActiveAlertWindows And 1) = 0 Then
                m_lWindowCount = 1
                mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows Or 1
            ElseIf (mTAV.m_iActiveAlertWindows And 2) = 0 Then
                m_lWindowCount = 2
                mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows Or 2
            ElseIf (mTAV.m_iActiveAlertWindows And 4) = 0 Then
                m_lWindowCount = 3
                mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows Or 4
            ElseIf (mTAV.m_iActiveAlertWindows And 8) = 0 Then
                m_lWindowCount = 4
                mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows Or 8
            ElseIf (mTAV.m_iActiveAlertWindows And 16) = 0 Then
                m_lWindowCount = 5
                mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows Or 16
            ElseIf (mTAV.m_iActiveAlertWindows And 32) = 0 Then
                m_lWindowCount = 6
                mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows Or 32
            ElseIf (mTAV.m_iActiveAlertWindows And 64) = 0 Then
                m_lWindowCount = 7
                mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows Or 64
            Else
                'Default to 8
                m_lWindowCount = 8
                mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows Or 128
            End If
        Else
            'Developers Note: If you want more than 8 alert windows to be visible, please modify this code
            'to encompass the 9th window +
            Select Case m_lWindowCount

                ' Xor toggles the slot's bit rather than clearing it. This branch must therefore
                ' run exactly once for each slot taken by GetDisplayPosition(True); slot 8, which
                ' several windows can share, is cleared with And Not.
                Case 1
                    mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows Xor 1
                Case 2
                    mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows Xor 2
                Case 3
                    mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows Xor 4
                Case 4
                    mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows Xor 8
                Case 5
                    mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows Xor 16
                Case 6
                    mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows Xor 32
                Case 7
                    mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows Xor 64
                Case Else
                    'Default
                    mTAV.m_iActiveAlertWindows = mTAV.m_iActiveAlertWindows And Not 128
            End Select
        End If
    End Sub
    Public Property CloseActivate() As Boolean
        Get

        End Get
        Set(ByVal Value As Boolean)

            ' Setting False changes nothing, and reading the property always returns False.
            If Value Then
                'Close the window
                m_lCounter = 0
            End If

        End Set
    End Property
    Public Sub Display(ByVal nMsg As String, ByVal nTitle As String, ByVal nAction As String)
        lblURL.Text = nTitle
        lblReson.Text = nMsg
        lblAction.Text = nAction
        If DisplaySeconds < 1 Then
            ' With fewer than 1 second, the counter is held at 1 and never decremented. The window
            ' then stays until exit1 or CloseActivate closes it.
            m_bManualClose = True
            m_lCounter = 1
            If DisplaySeconds = 0 Then
                'Do not use fade method here
            Else
                ' A negative value also sets m_bCodeClose, which stops clicks from zeroing the
                ' counter.
                m_bCodeClose = True
            End If
        Else
            ' The countdown is measured in timer ticks, not seconds. For example, 5 seconds gives
            ' 500 ticks.
            m_lCounter = DisplaySeconds * 100
        End If

        m_bFade = bFade

        If m_bFade Then
            Opacity = 0.1
            m_lChangeSpeed = 100
            ' In fade mode the window appears directly in its slot instead of sliding up.
            Me.Top = m_lScrnBottom - (Me.Height * m_lWindowCount)
            If Me.Top < 0 Then
                Me.Top = 0
            End If

            'Set form on top
            SetOnTop(True)
        Else
            If m_lWindowCount > 1 Then
                m_lChangeSpeed = 100
            Else
                m_lChangeSpeed = 50
            End If
        End If

        Me.Show()
        Timer1.Enabled = True
    End Sub

    Private Sub exit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exit1.Click
        If Not m_bCodeClose Then
            'Triggers the form to close next iteration
            m_lCounter = 0
        End If
        ' Closes at once, skipping the fade-out or slide-down.
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        mTAV.Engine32.HelpSupp()

    End Sub

    Private Sub lblURL_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblURL.LinkClicked
        'Go to Update Page
        mTAV.Engine32.UpdateNow()

    End Sub
End Class
