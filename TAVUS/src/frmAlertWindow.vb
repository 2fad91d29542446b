' Shows a small alert at the bottom right of the screen's working area when a URL is reported as
' "Not Allow", then fades or slides it in, holds it, and removes it on Timer1 ticks. Load claims
' the lowest free stacking slot in the shared m_iActiveAlertWindows bitmask, and FormClosed
' releases it, so open alerts stack upward without overlapping. Display must run after Load: it
' sets the countdown and the motion speed, shows the form and starts the timer. Every close path
' sets CurrentUrl.OffWebScann unless the user has switched scanning off.
Imports System.Threading
Imports Microsoft.Win32
Imports TEngine
Imports TScanner

Friend Class frmAlertWindow
    Private Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" (ByVal uAction As Integer, ByVal uParam As Integer, ByRef lpvParam As Integer, ByVal fuWinIni As Integer) As Integer
    Private Const SPI_GETWORKAREA = 48
    Private Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cX As Integer, ByVal cY As Integer, ByVal wFlags As Integer) As Integer
    Friend WithEvents Engine32 As TEngine.cEngine32
    Friend WithEvents exit1 As JalbeRel.Aqua.Controls.TopControls
    Dim UrlInfo As TEngine.cUrlInfo
    Friend WithEvents SearchFile As TScanner.cFileSearch
    ''' <summary>
    ''' In fade mode this counts the entry and exit phases down from 100 in steps of 2. In slide
    ''' mode it is the number of pixels Top moves per tick.
    ''' </summary>
    Private m_lChangeSpeed As Integer
    ''' <summary>
    ''' Ticks left before the exit phase begins. Zero starts the fade-out or slide-down.
    ''' </summary>
    Private m_lCounter As Integer
    Private m_lScrnBottom As Integer
    Private m_bOnTop As Boolean
    ''' <summary>
    ''' Stacking slot, 1 to 8. The window's target Top is m_lScrnBottom minus Height times this
    ''' value.
    ''' </summary>
    Private m_lWindowCount As Integer
    ''' <summary>
    ''' When set, the counter is never decremented, so only an explicit close ends the alert.
    ''' </summary>
    Private m_bManualClose As Boolean
    ''' <summary>
    ''' When set, clicking the form does not start the close.
    ''' </summary>
    Private m_bCodeClose As Boolean
    Private m_bFade As Boolean
    Dim iFX As New Bitmap(Application.StartupPath & "/Skin/FireFox.png") 'Your Mozilla Firefox 8-Bit Icon of your choise
    Dim iIE As New Bitmap(Application.StartupPath & "/Skin/IE.png") 'Your Internet Explorer 8-Bit Icon of your choise
    Dim iGoogle As New Bitmap(Application.StartupPath & "/Skin/Chrome.png") 'Your Google Chrome 8-Bit Icon of your choise
    Dim DisplaySeconds As Integer = 2 'How long the alert pops up before automaticly closes it
    Dim bFade As Boolean = True 'Do I want it to fade when it pops up?
    Private Sub frmAlertWindow_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Engine32 = New cEngine32
        SearchFile = New cFileSearch
        exit1 = New JalbeRel.Aqua.Controls.TopControls
        Controls.Add(exit1)
        exit1.Location = New System.Drawing.Point(272, 2)
        exit1.Name = "Exit1"
        exit1.Size = New System.Drawing.Size(16, 16)
        exit1.TabIndex = 7
        exit1.Cursor = Cursors.Hand
        exit1.Image = New Bitmap(Application.StartupPath & "/Skin/Delete.png")
        Dim lLeft As Integer
        m_lScrnBottom = My.Computer.Screen.WorkingArea.Bottom - 5
        lLeft = My.Computer.Screen.WorkingArea.Right - 305
        Me.SetBounds(lLeft, m_lScrnBottom, 300, 80)
        ' Claims the slot before Display reads m_lWindowCount to place the window.
        GetDisplayPosition(True)

        Me.TopMost = True
        Top = My.Computer.Screen.WorkingArea.Height - (Height + 5)
    End Sub
    Private Sub frmAlertWindow_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Click
        ' A click both suspends web scanning and, unless clicks are disabled, zeroes the counter
        ' so the next tick starts the exit.
        If Not CurrentUrl.UserOff Then
            CurrentUrl.OffWebScann = True
        End If
        If Not m_bCodeClose Then
            m_lCounter = 0
        End If
    End Sub
    Private Sub lblMessage_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        If Not m_bCodeClose Then
            m_lCounter = 0
        End If
    End Sub
    ''' <summary>
    ''' Fade entry runs while m_lChangeSpeed drops from 100 to 0 (50 ticks), and only the first of
    ''' those ticks runs the visible fade-in. The hold then lasts m_lCounter ticks. The exit runs
    ''' while the value climbs back past 100 (51 ticks) before Close. The Sleep loops run inside the
    ''' tick, so each fade takes about 0.9 s during which the form handles no other events.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        Dim lOpacity As Integer
        If m_bFade Then
            If m_lCounter > 0 Then
                If m_lChangeSpeed > 0 Then
                    m_lChangeSpeed = m_lChangeSpeed - 2
                    Top = m_lScrnBottom - Me.Height * m_lWindowCount
                    If Me.Opacity <> 0.99 Then
                        For lOpacity = 1 To 9
                            Me.Opacity = lOpacity / 10
                            System.Threading.Thread.Sleep(100)
                        Next lOpacity
                    End If
                    Opacity = 0.99
                    TopMost = True
                Else
                    If Not m_bManualClose Then
                        m_lCounter = m_lCounter - 1
                    End If
                End If
            Else
                If m_lChangeSpeed <= 100 Then
                    m_lChangeSpeed = m_lChangeSpeed + 2
                    ' After the fade-out sets Opacity to 0, later exit ticks skip this loop and
                    ' only advance the speed value.
                    If Me.Opacity = 0.99 Then
                        For lOpacity = 9 To 1 Step -1
                            Me.Opacity = lOpacity / 10
                            System.Threading.Thread.Sleep(100)
                        Next lOpacity
                        Me.Opacity = 0
                    End If
                Else
                    If Not CurrentUrl.UserOff Then
                        CurrentUrl.OffWebScann = True
                    End If
                    Me.Close()
                End If
            End If
        Else
            If m_lCounter > 0 Then
                ' Slides up until the window reaches its slot target or the top of the screen. For
                ' example, with the bottom at 1040, Height 80 and slot 2, the target Top is 1035 -
                ' 160 = 875.
                If (Me.Top > 0 And Me.Top > m_lScrnBottom - Me.Height * m_lWindowCount) Then
                    Me.Top = Me.Top - m_lChangeSpeed
                    Me.TopMost = True
                Else
                    ' Snaps to the exact target once, because the last step may overshoot by up to
                    ' m_lChangeSpeed pixels.
                    If Not m_bOnTop Then
                        Top = m_lScrnBottom - Me.Height * m_lWindowCount
                        If Me.Top < 0 Then
                            Me.Top = 0
                        End If
                        m_bOnTop = True
                        Me.TopMost = True
                    End If
                    If Not m_bManualClose Then
                        m_lCounter = m_lCounter - 1
                    End If
                End If
            Else
                ' Slides down until the window passes the primary screen's height, then closes it.
                If Me.Top <= Screen.PrimaryScreen.Bounds.Height Then
                    If m_bOnTop Then
                        m_bOnTop = False
                        Me.TopMost = False
                    End If
                    Me.Top = Me.Top + m_lChangeSpeed
                Else
                    If Not CurrentUrl.UserOff Then
                        CurrentUrl.OffWebScann = True
                    End If
                    Me.Close()
                End If
            End If
        End If
    End Sub
    Private Sub frmAlertWindow_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not CurrentUrl.UserOff Then
            CurrentUrl.OffWebScann = True
        End If
        ' Frees this window's slot so the next alert can reuse it.
        GetDisplayPosition(False)
        Me.Dispose()
    End Sub
    Private Sub SetOnTop(Optional ByVal bSetOnTop As Boolean = True)
        Me.TopMost = bSetOnTop

    End Sub
    Private Sub GetDisplayPosition(ByVal SetPosition As Boolean)
        If SetPosition Then
            ' Takes the first clear bit from Window1 to Window7. When all seven are taken, every
            ' further alert shares slot 8 and the same screen position.
            If (m_iActiveAlertWindows And eAlertWindowPos.enum_Window1) = 0 Then
                m_lWindowCount = 1
                m_iActiveAlertWindows = m_iActiveAlertWindows Or eAlertWindowPos.enum_Window1
            ElseIf (m_iActiveAlertWindows And eAlertWindowPos.enum_Window2) = 0 Then
                m_lWindowCount = 2
                m_iActiveAlertWindows = m_iActiveAlertWindows Or eAlertWindowPos.enum_Window2
            ElseIf (m_iActiveAlertWindows And eAlertWindowPos.enum_Window3) = 0 Then
                m_lWindowCount = 3
                m_iActiveAlertWindows = m_iActiveAlertWindows Or eAlertWindowPos.enum_Window3
            ElseIf (m_iActiveAlertWindows And eAlertWindowPos.enum_Window4) = 0 Then
                m_lWindowCount = 4
                m_iActiveAlertWindows = m_iActiveAlertWindows Or eAlertWindowPos.enum_Window4
            ElseIf (m_iActiveAlertWindows And eAlertWindowPos.enum_Window5) = 0 Then
                m_lWindowCount = 5
                m_iActiveAlertWindows = m_iActiveAlertWindows Or eAlertWindowPos.enum_Window5
            ElseIf (m_iActiveAlertWindows And eAlertWindowPos.enum_Window6) = 0 Then
                m_lWindowCount = 6
                m_iActiveAlertWindows = m_iActiveAlertWindows Or eAlertWindowPos.enum_Window6
            ElseIf (m_iActiveAlertWindows And eAlertWindowPos.enum_Window7) = 0 Then
                m_lWindowCount = 7
                m_iActiveAlertWindows = m_iActiveAlertWindows Or eAlertWindowPos.enum_Window7
            Else
                m_lWindowCount = 8
                m_iActiveAlertWindows = m_iActiveAlertWindows Or eAlertWindowPos.enum_Window8
            End If
        Else
            ' Xor clears the bit that this window's claim set; it runs once per window, from
            ' FormClosed. Slot 8 can be shared, so its bit is cleared with And Not, which a second
            ' release leaves clear.
            Select Case m_lWindowCount
                Case 1
                    m_iActiveAlertWindows = m_iActiveAlertWindows Xor eAlertWindowPos.enum_Window1
                Case 2
                    m_iActiveAlertWindows = m_iActiveAlertWindows Xor eAlertWindowPos.enum_Window2
                Case 3
                    m_iActiveAlertWindows = m_iActiveAlertWindows Xor eAlertWindowPos.enum_Window3
                Case 4
                    m_iActiveAlertWindows = m_iActiveAlertWindows Xor eAlertWindowPos.enum_Window4
                Case 5
                    m_iActiveAlertWindows = m_iActiveAlertWindows Xor eAlertWindowPos.enum_Window5
                Case 6
                    m_iActiveAlertWindows = m_iActiveAlertWindows Xor eAlertWindowPos.enum_Window6
                Case 7
                    m_iActiveAlertWindows = m_iActiveAlertWindows Xor eAlertWindowPos.enum_Window7
                Case Else
                    m_iActiveAlertWindows = m_iActiveAlertWindows And Not eAlertWindowPos.enum_Window8
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Setting this to True zeroes the counter, so the next tick begins the exit. The getter always
    ''' returns False.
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
    Public Sub Display(ByVal nUrlInfo As cUrlInfo)
        ' An unrecognised browser name leaves PictureBox1 unchanged. Each match assigns a new
        ' Bitmap built from the shared icon field, not the field itself.
        Select Case nUrlInfo.BorwserName
            Case "Internet Explorer"
                PictureBox1.Image = New Bitmap(iIE)
            Case "Mozilla Firefox"
                PictureBox1.Image = New Bitmap(iFX)
            Case "Google Chrome"
                PictureBox1.Image = New Bitmap(iGoogle)
        End Select
        ' Only "Not Allow" shows the form and starts the timer. Any other value returns with the
        ' alert hidden.
        Select Case nUrlInfo.UrlAccess
            Case "Not Allow"
                lblURL.Text = nUrlInfo.UrlString
                lblReson.Text = nUrlInfo.UrlError
                lblAction.Text = "this site " & nUrlInfo.UrlAccess & " for users"
                ' A value below 1 freezes the counter at 1. A value of 0 still lets a click close
                ' the alert. A negative value also sets m_bCodeClose, which leaves only exit1 or
                ' CloseActivate. Otherwise, for example, 2 seconds gives 200 ticks of holding.
                If DisplaySeconds < 1 Then
                    m_bManualClose = True
                    m_lCounter = 1
                    If DisplaySeconds = 0 Then
                        'DO NOT CLOSE ALERT
                    Else
                        m_bCodeClose = True
                    End If
                Else
                    m_lCounter = DisplaySeconds * 100
                End If
                m_bFade = bFade

                If m_bFade Then
                    ' Starts nearly transparent and already at the slot position, so the fade-in
                    ' needs no movement.
                    Opacity = 0.1
                    m_lChangeSpeed = 100
                    Top = m_lScrnBottom - Me.Height * m_lWindowCount
                    If Me.Top < 0 Then
                        Me.Top = 0
                    End If
                    SetOnTop(True)
                Else
                    ' Stacked alerts travel farther, so they slide at 100 pixels per tick instead
                    ' of 50.
                    If m_lWindowCount > 1 Then
                        m_lChangeSpeed = 100
                    Else
                        m_lChangeSpeed = 50
                    End If
                End If


                Me.Show()
                Timer1.Enabled = True

            Case "Allow"
                'Do not display an allert cause the site is allow (Or dont display any allert at all at all)
                Exit Sub
            Case "Block"
                'Do not display an allert cause the site is already blocked
        End Select

    End Sub
    Private Sub exit1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles exit1.Click
        Me.Close()
    End Sub
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Engine32.ViewHelp()
    End Sub
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.CheckState = CheckState.Checked Then
            ' Checking the box writes "1" to "OffURLBrowsers" under the key named by
            ' Engine32.HKEYCU and reloads the engine's registry settings. Unchecking only clears
            ' the two in-memory flags and writes nothing to the registry.
            My.Computer.Registry.SetValue(Engine32.HKEYCU, "OffURLBrowsers", "1", RegistryValueKind.String)
            Engine32.ReadRegistrys()
            CurrentUrl.UserOff = True
            CurrentUrl.OffWebScann = True
        Else
            CurrentUrl.UserOff = False
            CurrentUrl.OffWebScann = False
        End If
    End Sub
End Class
