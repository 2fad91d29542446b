Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices
Imports TAVUS.JalbeRel.Aqua.Controls

Public Class frmNotifi

    Private Declare Function SystemParametersInfo Lib "user32" Alias _
"SystemParametersInfoA" (ByVal uAction As Integer, ByVal uParam _
As Integer, ByRef lpvParam As Integer, ByVal fuWinIni As Integer) _
As Integer
    Private Declare Function SetWindowPos Lib "user32" _
        (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, _
        ByVal X As Integer, ByVal Y As Integer, ByVal cX As Integer, _
        ByVal cY As Integer, ByVal wFlags As Integer) As Integer
    Private Const SPI_GETWORKAREA As Integer = 48
    Private m_lChangeSpeed As Integer, m_lCounter As Integer
    Private m_lScrnBottom As Integer, m_bOnTop As Boolean
    Private m_lWindowCount As Integer, m_bManualClose As Boolean
    Private m_bCodeClose As Boolean, m_bFade As Boolean

    Friend WithEvents exit1 As JalbeRel.Aqua.Controls.TopControls

    Private Sub frmNotifi_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        exit1 = New JalbeRel.Aqua.Controls.TopControls()
        Controls.Add(exit1)
        exit1.Location = New System.Drawing.Point(295, 4)
        exit1.Name = "Exit1"
        exit1.Size = New System.Drawing.Size(16, 16)
        exit1.TabIndex = 7
        exit1.Cursor = System.Windows.Forms.Cursors.Hand
        ' Reads Skin\Delete.png next to the executable. The Bitmap constructor throws if the file
        ' is missing, and Load fails.
        exit1.Image = New Bitmap(Application.StartupPath & "/Skin/Delete.png")

        Dim lLeft As Integer

        'get the working area of the screen
        m_lScrnBottom = My.Computer.Screen.WorkingArea.Bottom - 10

        'get the 'right' position of the screen
        lLeft = My.Computer.Screen.WorkingArea.Right - 330
        'set the window position
        Me.SetBounds(lLeft, m_lScrnBottom, 320, _
        50)

        GetDisplayPosition(True)
        Me.TopMost = True
        Me.Top = My.Computer.Screen.WorkingArea.Height - (Me.Height + 10)
    End Sub
    Private Sub frmNotifi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Click
        'close the window because it has been clicked manually
        If m_bCodeClose = False Then
            ' Dropping the counter to 0 makes the next tick close the window, or start the
            ' fade-out when fading.
            m_lCounter = 0
        End If
    End Sub
    Public Sub DisplayMessage(ByVal SMessage As String, _
    Optional ByVal DisplaySeconds As Integer = 4, Optional ByVal _
    bFade As Boolean = False)
        ' With 0 or less, the counter stays at 1 and is never decremented, so the alert stays up
        ' until it is clicked or CloseActivate is set. 0 adds a click hint. A negative value sets
        ' m_bCodeClose, so clicking does nothing and only CloseActivate closes it.
        If DisplaySeconds < 1 Then
            m_bManualClose = True
            m_lCounter = 1
            If DisplaySeconds = 0 Then
                SMessage = "(click here to close)" _
                & vbNewLine & SMessage
            Else
                m_bCodeClose = True
            End If
        Else
            'else set its counter based on DisplaySeconds passed in _
            'to the function
            m_lCounter = DisplaySeconds * 100
        End If
        'set label caption as the message
        lblNT.Text = SMessage
        'see if they want it to fade
        m_bFade = bFade
        'if the window is to fade...
        If m_bFade Then
            'set the changespeed (only affects fade amount)
            m_lChangeSpeed = 100
            'set Opacity (only affects visibility if FadeWindows is _
            'set to True)
            Me.Opacity = 0.1
            'set Top position (only affects visibility if _
            'FadeWindows is set to False)
            Me.Top = m_lScrnBottom - (Me.Height * m_lWindowCount)
            ' Clamps to the screen top when many slots are stacked on a short screen.
            If Me.Top < 0 Then Me.Top = 0
            SetOnTop(True)
        Else
            'if more than one window on the screen then nothing to do _
            'as it will already be set to on-top
            If m_lWindowCount > 1 Then
                'ensure that ChageSpeed is high enough to stop the window _
                'moving too slowly on the screen
                m_lChangeSpeed = 100
            Else
                'ensure that ChageSpeed is normal so window is visible at _
                'start
                m_lChangeSpeed = 50
            End If
        End If
        'show the window
        Me.Show()
        'enable the timer
        Me.Timer1.Enabled = True
        Me.Refresh()
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim lFadeCount As Integer = 0, lFadeCount2 As Integer = 0
        If m_bFade = True Then
            'if counter has not ended then raise the Opacity for the _
            'window
            If m_lCounter > 0 Then
                ' m_lChangeSpeed starts at 100 and drops 2 per tick. That is 50 ticks of fade-in
                ' phase before the countdown starts.
                If m_lChangeSpeed > 0 Then
                    ' decrease speed by 2
                    m_lChangeSpeed = m_lChangeSpeed - 2

                    ' move the alert window
                    Me.Top = m_lScrnBottom - (Me.Height * m_lWindowCount)

                    ' increase Opacity - the highest value is 1 (i.e _
                    '10/10), but we can't reach that otherwise _
                    'the window will jump to the full value and be _
                    'displayed suddenly, not gracefully.
                    If Me.Opacity <> 0.99 Then
                        ' Sleeps 100 ms nine times on the UI thread, so the form handles no input
                        ' for about 0.9 s.
                        For lFadeCount = 1 To 9
                            Me.Opacity = lFadeCount / 10
                            System.Threading.Thread.Sleep(100)
                        Next
                    End If
                    ' 0.99 marks the fade-in as done, so the loop above runs only on the first
                    ' tick.
                    Me.Opacity = 0.99
                Else
                    'don't decrement counter if m_bManualClose is true
                    If m_bManualClose = False Then
                        m_lCounter = m_lCounter - 1
                    End If
                End If
            Else
                ' Counts from where the fade-in left off (0) back up past 100, about 51 ticks,
                ' before the window closes.
                If m_lChangeSpeed <= 100 Then
                    'increase speed by 2 so that the window is closed
                    m_lChangeSpeed = m_lChangeSpeed + 2
                    'decreases the Opacity (all other code in here not _
                    'used on the way out!)
                    If Me.Opacity = 0.99 Then
                        For lFadeCount2 = 9 To 1 Step -1
                            Me.Opacity = lFadeCount2 / 10
                            System.Threading.Thread.Sleep(100)
                        Next
                        ' Opacity 0 stops the fade-out loop from repeating on the remaining ticks.
                        Me.Opacity = 0
                    End If
                Else
                    'close the window
                    Me.Close()
                End If
            End If
        Else
            'if counter still active...
            If m_lCounter > 0 Then

                'unless the window is still below its display position, _
                'count down to close the window
                If Me.Top > 0 And Me.Top > m_lScrnBottom - (Me.Height _
                    * m_lWindowCount) Then
                Else
                    ' The countdown runs only once the window is at or above its slot's position.
                    If m_bManualClose = False Then
                        m_lCounter = m_lCounter - 1
                    End If
                End If
            Else
                Me.Close()
            End If
        End If
    End Sub
    Private Sub frmNotifi_FormClosed(ByVal eventSender As _
    System.Object, ByVal eventArgs As System.Windows.Forms. _
    FormClosedEventArgs) Handles MyBase.FormClosed
        ' Returns this window's stacking slot so the next alert can reuse it. This pairs with
        ' GetDisplayPosition(True) in Load.
        GetDisplayPosition(False)
        Me.Dispose()
    End Sub
    Private Sub SetOnTop(Optional ByVal bSetOnTop As Boolean = True)
        Me.TopMost = bSetOnTop
    End Sub
    ''' <summary>
    ''' Slot n (1 to 8) is bit n-1 of mMain.m_iActiveAlertWindows, and the lowest clear bit wins. If
    ''' slots 1 to 7 are all taken, slot 8 is used whether or not it is already set. Release uses
    ''' Xor, so it must run exactly once per window and only for the bit that window set; slot 8,
    ''' which several windows can share, is cleared with And Not instead.
    ''' </summary>
    Private Sub GetDisplayPosition(ByVal SetPosition As Boolean)

        If SetPosition = True Then
            If (mMain.m_iActiveAlertWindows And eAlertWindowPos.enum_Window1) = 0 Then
                m_lWindowCount = 1
                mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows Or eAlertWindowPos.enum_Window1)
            ElseIf (mMain.m_iActiveAlertWindows And eAlertWindowPos.enum_Window2) = 0 Then
                m_lWindowCount = 2
                mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows Or eAlertWindowPos.enum_Window2)
            ElseIf (mMain.m_iActiveAlertWindows And eAlertWindowPos.enum_Window3) = 0 Then
                m_lWindowCount = 3
                mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows Or eAlertWindowPos.enum_Window3)
            ElseIf (mMain.m_iActiveAlertWindows And eAlertWindowPos.enum_Window4) = 0 Then
                m_lWindowCount = 4
                mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows Or eAlertWindowPos.enum_Window4)
            ElseIf (mMain.m_iActiveAlertWindows And eAlertWindowPos.enum_Window5) = 0 Then
                m_lWindowCount = 5
                mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows Or eAlertWindowPos.enum_Window5)
            ElseIf (mMain.m_iActiveAlertWindows And eAlertWindowPos.enum_Window6) = 0 Then
                m_lWindowCount = 6
                mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows Or eAlertWindowPos.enum_Window6)
            ElseIf (mMain.m_iActiveAlertWindows And eAlertWindowPos.enum_Window7) = 0 Then
                m_lWindowCount = 7
                mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows Or eAlertWindowPos.enum_Window7)
            Else
                m_lWindowCount = 8
                mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows Or eAlertWindowPos.enum_Window8)
            End If
        Else
            Select Case m_lWindowCount
                Case 1
                    mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows Xor eAlertWindowPos.enum_Window1)
                Case 2
                    mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows Xor eAlertWindowPos.enum_Window2)
                Case 3
                    mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows Xor eAlertWindowPos.enum_Window3)
                Case 4
                    mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows Xor eAlertWindowPos.enum_Window4)
                Case 5
                    mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows Xor eAlertWindowPos.enum_Window5)
                Case 6
                    mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows Xor eAlertWindowPos.enum_Window6)
                Case 7
                    mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows Xor eAlertWindowPos.enum_Window7)
                Case Else
                    mMain.m_iActiveAlertWindows = (mMain.m_iActiveAlertWindows And Not eAlertWindowPos.enum_Window8)
            End Select
        End If
    End Sub
    Public Property CloseActivate() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                ' Same as a click, but m_bCodeClose does not block it. The getter always returns
                ' False.
                m_lCounter = 0
            End If
        End Set
    End Property

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.CheckState = CheckState.Checked Then
            ' Unchecking switches web scanning back on, so the flag always follows the box.
            CurrentUrl.OffWebScann = True
        Else
            CurrentUrl.OffWebScann = False
        End If
    End Sub
End Class
