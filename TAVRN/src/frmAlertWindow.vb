' A small topmost alert form sits just above the bottom-right corner of the screen's working area
' and reports scan progress or a detection. Display shows it, then picks a background bitmap and
' label text from a state string. Clicking the form hides it, and the close button also hides it
' and sets mMain.UserClose. Each handler catches exceptions and passes them to Engine32.onLog with
' a tag naming that handler.
Option Strict Off
Option Explicit On

Imports TEngine
Imports TScanner
Friend Class frmAlertWindow
	Inherits System.Windows.Forms.Form
	
	Private Const SPI_GETWORKAREA As Integer = 48

	Private Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" (ByVal uAction As Integer, ByVal uParam As Integer, ByRef lpvParam As Integer, ByVal fuWinIni As Integer) As Integer
	Private Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cX As Integer, ByVal cY As Integer, ByVal wFlags As Integer) As Integer
	
	Private m_lChangeSpeed As Integer
	Private m_lCounter As Integer
	Private m_lScrnBottom As Integer
	Private m_bOnTop As Boolean
	
	Private m_lWindowCount As Integer
	Private m_bManualClose As Boolean
	Private m_bCodeClose As Boolean
	Private m_bFade As Boolean

    ''' <summary>
    ''' These bitmaps are loaded from the skin folder when the form is constructed, outside any Try,
    ''' so a missing file stops construction. Display copies them with New Bitmap, so each
    ''' BackgroundImage is a separate instance.
    ''' </summary>
    Dim picNo As New Bitmap(My.Application.Info.DirectoryPath + "/skin/Rnt2.png")
    Dim picYes As New Bitmap(My.Application.Info.DirectoryPath + "/skin/Rnt1.png")
    Dim DisplaySeconds As Integer = 5

    Dim bFade As Boolean = True
	
    Private Sub frmAlertWindow_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try

            ' Engine32 is assigned first so the Catch blocks in this and later handlers have a
            ' logger to call.
            Engine32 = New cEngine32
            ' The close button is built in code at x = 295 and is 16 pixels wide, which puts it
            ' inside the right edge of the 320-pixel-wide form.
            exit1 = New JalbeRel.Aqua.Controls.TopControls
            Me.Controls.Add(exit1)
            With exit1
                .Location = New Point(295, 5)
                .Name = "Exit1"
                .Size = New System.Drawing.Size(16, 16)
                .TabIndex = 7
                .Cursor = Cursors.Hand
                .Image = New Bitmap(Application.StartupPath & "/Skin/Delete.png")
            End With

            m_lScrnBottom = My.Computer.Screen.WorkingArea.Bottom - 5
            ' The left edge is Right - 325, which leaves a 5-pixel margin beside the 320-pixel
            ' width. With a right edge of 1920, Left is 1595.
            Me.SetBounds(My.Computer.Screen.WorkingArea.Right - 325, m_lScrnBottom, 320, 29)
            m_lWindowCount = 1
            Me.TopMost = True

            ' Top is set again from the working-area height. With a height of 1040 and a form
            ' height of 29, Top = 1040 - 34 = 1006, so the form sits 5 pixels above the bottom.
            Me.Top = My.Computer.Screen.WorkingArea.Height - (Me.Height + 5)

        Catch ex As Exception
            Engine32.onLog("RNT : frmAlertWindow Load", ex.Message)
        End Try


    End Sub

    Private Sub frmAlertWindow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Click
        Try

            Me.Hide()
        Catch ex As Exception
            Engine32.onLog("RNT : frmAlertWindow Click", ex.Message)
        End Try

    End Sub


    Private Sub lblMessage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try

            ' The counter is reset only when m_bCodeClose is not set.
            If Not m_bCodeClose Then
                m_lCounter = 0
            End If
        Catch ex As Exception
            Engine32.onLog("RNT : lblMessage Click", ex.Message)
        End Try


    End Sub


    Private Sub frmAlertWindow_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try


            ' After closing, the form is disposed, so the click handlers use Hide to keep it
            ' reusable.
            Me.Dispose()

        Catch ex As Exception
            Engine32.onLog("RNT : frmAlertWindow FormClosed", ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' The getter returns the default False. Setting True resets m_lCounter to 0, and setting False
    ''' changes nothing.
    ''' </summary>
    Public Property CloseActivate() As Boolean
        Get

        End Get
        Set(ByVal value As Boolean)

            If value = True Then m_lCounter = 0

        End Set
    End Property

    Public Sub Display(ByVal sCount As Integer, ByVal nPath As String, ByVal state As String)
        Try
            Me.Show()

            ' The match is case-sensitive. Any state other than "no" or "yes" leaves the form
            ' shown with its previous image and text.
            Select Case state
                Case "no"
                    Me.BackgroundImage = New Bitmap(picNo)
                    lblScan.Text = "Scan [" & sCount & "]"
                    lblScan.Refresh()
                    lblURL.Text = nPath
                    lblURL.Refresh()
                    Return
                Case "yes"
                    Me.BackgroundImage = New Bitmap(picYes)
                    lblScan.Text = "Found [" & sCount & "]"
                    lblScan.Refresh()
                    lblURL.Text = nPath
                    lblURL.Refresh()
                    Return
            End Select

        Catch ex As Exception
            Engine32.onLog("RNT : Display", ex.Message)
        End Try

    End Sub


    Private Sub exit1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles exit1.Click
        Try
            If Not m_bCodeClose Then
                m_lCounter = 0
            End If
            Me.Hide()

            ' The flag is set after hiding, to record that the user dismissed the alert.
            mMain.UserClose = True
        Catch ex As Exception
            Engine32.onLog("RNT : exit1 Click", ex.Message)
        End Try

    End Sub

End Class
