' Paints a PictureBox-based meter that shows CPUUsage as two columns of horizontal bar segments
' over grey slots, with a shadowed caption across the top. Each paint rebuilds the pens from
' BarColor and BarThikness, then draws the bars and the caption. The mouse, focus, select and key
' overrides keep mousePressed and the saved mouse position in step with the latched Press flag,
' and they call StartPulsing or StopPulsing. A pulse timer moves the gamma of iaDefault between
' PulseGammaMin and PulseGammaMax and repaints on each tick. OnCreateControl loads the icon and
' builds the image attributes that the pulse and DrawButton use.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace Dorrator.Windows.CPUPanel

    Partial Public Class CPU
        Inherits PictureBox

#Region " My FieldS "

        Protected Timr As Timer
        Protected rcTopText, rcSubText, rcSubCPU, rcSubRAM As Rectangle
        Protected rcLeft, rcRight, rcIcon As Rectangle
        Protected Dtxt As String
        Protected iCPUUsage, iMemoryUsed As Double
        Protected iaDefault, iaNormal As ImageAttributes
        Protected cmDefault, cmNormal As ColorMatrix

        Protected usageBit2 As Bitmap = New Bitmap(330, 180)
        Protected usageBit3 As Bitmap = New Bitmap(330, 180)
        Protected gUsage2 As Graphics = Graphics.FromImage(usageBit2)
        Protected gUsage3 As Graphics = Graphics.FromImage(usageBit2)
        ''' <summary>
        ''' These pens are only placeholders until the first paint, which disposes them and makes
        ''' new ones from BarColor and BarThikness.
        ''' </summary>
        Protected barPen As Pen = New Pen(Color.Green, 8)
        Protected greyPen As Pen = New Pen(Color.LightGray, 8)


        ''' <summary>
        ''' BarY is the vertical step between bar segments; DrawButtonState resets it to 0 on its
        ''' last segment and then adds 10 after the loop.
        ''' </summary>
        Protected BarY As Integer = 0

        Protected iBarColor As Color = New Color()
        Protected iBarThik As Double = 8

#End Region

#Region " Public Properties "

#Region "Press"
        ''' <summary>
        ''' The latched pressed look, as the caller sets it through Press; StartPulsing clears it.
        ''' </summary>
        Protected Pressing As Boolean = False
        ''' <summary>
        ''' The Object value is converted to Boolean when it is assigned, so values such as True or
        ''' 1 set the flag, and a value that cannot be converted throws.
        ''' </summary>
        Public Property Press() As Object
            Get
                Return Pressing
            End Get
            Set(ByVal Value As Object)
                Pressing = Value
            End Set
        End Property
#End Region

#Region "DetailsText"
        Public Property DetailsText() As Object
            Get
                Return Dtxt
            End Get
            Set(ByVal value As Object)
                Dtxt = value
            End Set
        End Property
#End Region

#Region "BarColor"
        Public Property BarColor() As Color
            Get
                Return iBarColor
            End Get
            Set(ByVal Value As Color)
                iBarColor = Value
            End Set
        End Property
#End Region

#Region "BarThikness"
        Public Property BarThikness() As Double
            Get
                Return iBarThik
            End Get
            Set(ByVal Value As Double)
                iBarThik = Value
            End Set
        End Property
#End Region

#Region "CPUUsage"
        Public Property CPUUsage() As Double
            Get
                Return iCPUUsage
            End Get
            Set(ByVal Value As Double)
                iCPUUsage = Value
            End Set
        End Property
#End Region

#Region "Memory Property"
        Public Property MemoryUsed() As Double
            Get
                Return iMemoryUsed
            End Get
            Set(ByVal value As Double)
                iMemoryUsed = value
            End Set
        End Property
#End Region

#Region "Pulse"
        Protected pulsing As Boolean = False
        ''' <summary>
        ''' This flag only gates behaviour: OnGotFocus, OnLostFocus and StartPulsing read it, and
        ''' setting it does not start or stop the timer.
        ''' </summary>
        Public Property Pulse() As Object
            Get
                Return pulsing
            End Get
            Set(ByVal Value As Object)
                pulsing = Value
            End Set
        End Property
#End Region

#Region "SizeToLabel"
        Protected sizedToLabel As Boolean = False
        Public Property SizeToLabel() As Object
            Get
                Return sizedToLabel
            End Get
            Set(ByVal Value As Object)
                sizedToLabel = Value
                ' Raises TextChanged again so that handlers of that event run after the flag
                ' changes.
                OnTextChanged(EventArgs.Empty)
            End Set
        End Property
#End Region

#End Region

#Region " Globle variables "
        ''' <summary>
        ''' These values are shared by every instance; through DefaultSize, a new meter is 80 by 30
        ''' pixels.
        ''' </summary>
        Protected Shared ButtonDefaultWidth As Integer = 80
        Protected Shared ButtonHeight As Integer = 30
        Protected Shared ButtonShadowOffset As Integer = 5

        ''' <summary>
        ''' The pulse timer ticks every 70 ms and keeps gamma between 0.7 and 1.8. Each tick moves
        ''' gamma by 0.2, or by 0.1 when it is within 0.2 of either bound.
        ''' </summary>
        Protected Shared PulseInterval As Integer = 70
        Protected Shared PulseGammaMax As Single = 1.8F
        Protected Shared PulseGammaMin As Single = 0.7F
        Protected Shared PulseGammaShift As Single = 0.2F
        Protected Shared PulseGammaReductionThreshold As Single = 0.2F
        Protected Shared PulseGammaShiftReduction As Single = 0.5F
#End Region

#Region "CPO Constructor"
        Public Sub New()

            InitializeComponent()

            ' With UserMouse set, the control does its own mouse processing, and the overrides
            ' below drive the pressed state.
            Me.SetStyle(ControlStyles.UserMouse, True)
        End Sub
#End Region

#Region " Override Properties "

#Region "Default Size"
        Protected Overrides ReadOnly Property DefaultSize() As Size
            Get
                Return New Size(ButtonDefaultWidth, ButtonHeight)
            End Get
        End Property
#End Region

#Region "Width"
        ''' <summary>
        ''' Because this property uses Shadows, it applies only through a CPU reference; a call made
        ''' through a Control reference reaches the base Width directly.
        ''' </summary>
        Public Shadows Property Width() As Integer
            Get
                Return MyBase.Width
            End Get
            Set(ByVal Value As Integer)
                MyBase.Width = Value
            End Set
        End Property
#End Region

#Region "Button Height"
        Public ReadOnly Property ButtonsHeight() As Integer
            Get
                Return Me.Height
            End Get
        End Property
#End Region

#End Region

#Region " Override Methods "

#Region "On Create Control"
        ''' <summary>
        ''' Runs when the control is first created, so the icon and both ImageAttributes exist
        ''' before any pulse or draw step uses them.
        ''' </summary>
        Protected Overrides Sub OnCreateControl()
            LoadImages()
            InitializeGraphics()
        End Sub
#End Region

#Region "On Paint"
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Me.BackColor = Color.Transparent

            Dim iGraphic As Graphics = e.Graphics
            ' The pens of the last paint are disposed before this paint's are made.
            barPen.Dispose() : greyPen.Dispose()
            ' The pens are rebuilt on every paint, so a change to BarColor or BarThikness shows at
            ' the next repaint without any other notification.
            barPen = New Pen(iBarColor, iBarThik)
            greyPen = New Pen(Color.LightGray, iBarThik)
            Draw(iGraphic)
        End Sub
#End Region

#Region "Select"
        ''' <summary>
        ''' Selection by keyboard or code shows the meter as pressed and stops the pulse, just as a
        ''' left mouse press does.
        ''' </summary>
        Protected Overrides Sub [Select](ByVal directed As Boolean, ByVal forward As Boolean)
            MyBase.Select(directed, forward)
            mousePressed = True
            StopPulsing()
        End Sub
#End Region

#Region "Refresh"
        Public Overrides Sub Refresh()
            MyBase.Refresh()

            ' After the base repaint, mousePressed follows the latched Press value. When Press is
            ' off, StartPulsing also clears Pressing, which is already False on that branch.
            If Pressing = True Then
                mousePressed = True
                StopPulsing()
            Else
                mousePressed = False
                StartPulsing()
            End If
        End Sub
#End Region

#Region "On Got Focus"
        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)

            ' StartPulsing clears Pressing, so when Pulse is on, the check below always takes the
            ' not-pressed branch, and a latched Press is lost on focus.
            If pulsing = True Then
                StartPulsing()
            End If

            If Pressing = True Then
                mousePressed = True
                StopPulsing()
            Else
                mousePressed = False
                StartPulsing()
            End If
        End Sub
#End Region

#Region "On Lost Focus"
        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            ' The timer is stopped only when pulsing is enabled; otherwise focus loss leaves the
            ' state alone.
            If pulsing = True Then StopPulsing()
        End Sub
#End Region

#Region "On Mouse Down"
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)

            ' Only the left button latches the pressed state. The position it saves is the point
            ' DrawButton tests against the client area.
            If (e.Button = MouseButtons.Left) Then
                mousePressed = True
                ptMousePosition.X = e.X
                ptMousePosition.Y = e.Y
                StopPulsing()
            End If
        End Sub
#End Region

#Region "On Mouse Move"
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)

            If (mousePressed And ((e.Button & MouseButtons.Left) <> 0)) Then
                ptMousePosition.X = e.X
                ptMousePosition.Y = e.Y
            End If

            ' The position is saved on both branches. Unless Press is latched, each move clears
            ' mousePressed, even while the left button is held.
            If Pressing = True Then
                mousePressed = True
                ptMousePosition.X = e.X
                ptMousePosition.Y = e.Y
                StopPulsing()
            Else
                mousePressed = False
                ptMousePosition.X = e.X
                ptMousePosition.Y = e.Y
                StartPulsing()
            End If
        End Sub
#End Region

#Region "On Mouse Hover"
        Protected Overrides Sub OnMouseHover(ByVal e As EventArgs)
            MyBase.OnMouseHover(e)

            ' Hovering counts as pressed. Invalidate followed by Update forces the repaint to
            ' happen now rather than at the next idle paint.
            mousePressed = True
            Me.Invalidate()
            Me.Update()
        End Sub
#End Region

#Region "On Mouse Leave"
        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)

            mousePressed = False
            Me.Invalidate()
            Me.Update()
        End Sub
#End Region

#Region "On Mouse Up"
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)

            ' A release matters only after a press. A latched Press keeps the pressed look and the
            ' stopped pulse, and otherwise the meter returns to normal and pulsing.
            If (mousePressed = True) Then
                If Pressing = False Then
                    mousePressed = False
                    StartPulsing()
                    Me.Invalidate()
                    Me.Update()
                Else
                    mousePressed = True
                    StopPulsing()
                    Me.Invalidate()
                    Me.Update()
                End If
            End If
        End Sub
#End Region

#Region "On Key Press"
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)

            ' ChrW(&H1B) is the Escape character; pressing Escape while pressed cancels the press
            ' and restarts the pulse.
            If (mousePressed And (e.KeyChar = ChrW(&H1B))) Then
                mousePressed = False
                StartPulsing()
                Me.Invalidate()
                Me.Update()
            End If
        End Sub
#End Region

#End Region

#Region " My Methods "

#Region "Load Images"
        Protected Sub LoadImages()
            ' The path is relative to the application's startup folder. If the file is missing,
            ' the Bitmap constructor throws, and the throw leaves OnCreateControl before
            ' InitializeGraphics runs.
            imgICO = New Bitmap(Application.StartupPath + "/Skin/ico.png")
        End Sub
#End Region

#Region "Initialize Graphics"
        ''' <summary>
        ''' The caption spans the top of the meter; iaDefault (whose gamma pulses) and iaNormal
        ''' draw unchanged.
        ''' </summary>
        Protected Sub InitializeGraphics()
            ' The caption rectangle is taken from the size at creation, so a later resize does not
            ' change the area where the text wraps.
            rcTopText = New Rectangle(0, 0, Me.Width, Me.Height)
            cmDefault = New ColorMatrix()
            iaDefault = New ImageAttributes()
            iaDefault.SetColorMatrix(cmDefault)
            cmNormal = New ColorMatrix()
            iaNormal = New ImageAttributes()
            iaNormal.SetColorMatrix(cmNormal)
        End Sub
#End Region

#Region "My Timer"
        Protected Sub MyTimer()
            Timr = New Timer()
            Timr.Interval = PulseInterval
            AddHandler Timr.Tick, AddressOf TimerOnTick
            ' The pulse starts at the brightest gamma and moves downward. Each call makes a new
            ' timer with its own Tick handler.
            gamma = PulseGammaMax
            gammaShift = -PulseGammaShift
            Timr.Start()
        End Sub
#End Region

#Region "Start Pulsing"
        Protected Sub StartPulsing()
            Pressing = False
            If Me.Focused And pulsing And Not DesignModeDetected() Then
            End If
        End Sub
#End Region

#Region "Stop Pulsing"
        Protected Sub StopPulsing()
            ' If the timer was never created there is nothing to stop. A gamma of 1.0 leaves the
            ' colours unchanged, so iaDefault draws plainly again.
            If (Timr Is Nothing) Then Exit Sub
            iaDefault.SetGamma(1.0F, ColorAdjustType.Bitmap)
            Timr.Stop()
        End Sub
#End Region

#Region "Draw"
        Protected Sub Draw(ByVal g As Graphics)
            DrawButton(g)
            DrawText(g)
        End Sub
#End Region

#Region "Draw Button"
        Protected Sub DrawButton(ByVal g As Graphics)
            ' While pressed, iaDefault is chosen only if the last saved mouse point lies inside
            ' the client area. When not pressed, IsDefault makes the choice.
            If mousePressed = True Then
                If Me.ClientRectangle.Contains(ptMousePosition.X, ptMousePosition.Y) Then
                    DrawButtonState(g, iaDefault)
                Else
                    DrawButtonState(g, iaNormal)
                End If
            Else
                If IsDefault Then
                    DrawButtonState(g, iaDefault)
                Else
                    DrawButtonState(g, iaNormal)
                End If
            End If

        End Sub
#End Region

#Region "Draw Button State"
        Protected Sub DrawButtonState(ByVal g As Graphics, ByVal ia As ImageAttributes)
            g.SmoothingMode = SmoothingMode.HighQuality
            g.PixelOffsetMode = PixelOffsetMode.HighQuality
            ' One segment stands for about 7 usage units. For example, 50 gives 50 / 7 = 7.14,
            ' which rounds to 7, and 100 gives 14.28, which rounds to 14. CInt rounds halves to
            ' even first, so 24.5 becomes 24.
            Dim dp As Integer = Convert.ToInt32(CInt(iCPUUsage) / 7)
            Dim i As Long
            ' Fifteen grey slots are drawn at y = 150, 140 and so on up to 10, in a left column
            ' from x 5 to 80 and a right column from x 90 to 165.
            For i = 0 To 14
                g.DrawLine(greyPen, 5, 150 - (10 * i), 80, 150 - (10 * i))
                g.DrawLine(greyPen, 90, 150 - (10 * i), 165, 150 - (10 * i))
            Next
            ' The segments climb from y 150 in steps of BarY. With BarY at 10, usage 50 draws
            ' segments 0 to 7, from y 150 up to 80, and usage 100 fills all 15 slots.
            For i = 0 To dp
                g.DrawLine(barPen, 5, 150 - (BarY * i), 80, 150 - (BarY * i))
                g.DrawLine(barPen, 90, 150 - (BarY * i), 165, 150 - (BarY * i))
                If i = dp Then
                    BarY = 0
                End If
            Next
            ' After the loop, BarY is 10 whenever the loop ran. On the first paint it was still 0,
            ' so all of that paint's segments landed on y 150.
            BarY += 10


        End Sub
#End Region

#Region "Draw Text"
        Protected Sub DrawText(ByVal g As Graphics)

            ' The caption is drawn twice in rcTopText: first in gray, one pixel lower, as a
            ' shadow, and then in black at the original position on top of it.
            Dim rcText As RectangleF = rcTopText
            Dim FontOffset As Integer = 1
            ' The caption font is the control's font family at 6 pixels larger and bold; for
            ' example, a size of 8.25 gives 14.25 px. It is created and disposed on every paint.
            Dim fntText As New Font(Font.FontFamily, (Font.Size + 6), FontStyle.Bold, GraphicsUnit.Pixel)
            Dim sfFontFormat, sfFontFormatDetails As New StringFormat
            sfFontFormat.Alignment = StringAlignment.Near ' Sets text aligntment
            sfFontFormat.LineAlignment = StringAlignment.Near ' Sets Element aligntment
            sfFontFormatDetails.Alignment = StringAlignment.Near ' Sets text aligntment
            sfFontFormatDetails.LineAlignment = StringAlignment.Near ' Sets Element aligntment

            ' Offsets text to create shadow effect

            rcText.Offset(0, FontOffset)
            Dim b1 As New SolidBrush(Color.Gray)
            g.DrawString(Me.Text, fntText, b1, rcText, sfFontFormat) ' Draws Shaddow
            b1.Dispose()

            ' Text back to original position
            rcText.Offset(0, -FontOffset)
            Dim iBrushText As New SolidBrush(Color.Black)
            g.DrawString(Me.Text, fntText, iBrushText, rcText, sfFontFormat) ' Draws Text
            iBrushText.Dispose()
            fntText.Dispose()
        End Sub
#End Region

#Region "Timer On Tick"
        Protected Sub TimerOnTick(ByVal obj As Object, ByVal e As EventArgs) ' Timer Timr
            ' Near either bound the step is halved. Starting at 1.8 with a shift of -0.2, the
            ' first tick is within 0.2 of the maximum, so gamma becomes 1.7 instead of 1.6.
            If (gamma - PulseGammaMin) < PulseGammaReductionThreshold Or (PulseGammaMax - gamma) < PulseGammaReductionThreshold Then
                gamma += gammaShift * PulseGammaShiftReduction
            Else
                gamma += gammaShift
            End If
            ' On reaching or passing a bound, the direction flips, so gamma swings back and forth
            ' between about 0.7 and 1.8.
            If gamma <= PulseGammaMin Or gamma >= PulseGammaMax Then gammaShift = -gammaShift
            ' The gamma applies to bitmaps drawn with iaDefault. The repaint is forced at once so
            ' each 70 ms step is shown.
            iaDefault.SetGamma(gamma, ColorAdjustType.Bitmap)
            Me.Invalidate()
            Me.Update()

        End Sub
#End Region

#Region " Hidden Properties "
        'This region contains varibiles or information that is not normally visble to VB user
        Protected gamma As Single
        ''' <summary>
        ''' gamma and gammaShift hold the pulse position and its signed step between ticks; MyTimer
        ''' sets them and TimerOnTick changes them.
        ''' </summary>
        Protected gammaShift As Single
        ''' <summary>
        ''' The point is in client coordinates, as saved from the mouse events, and DrawButton tests
        ''' it against ClientRectangle.
        ''' </summary>
        Protected ptMousePosition As Point
        Protected mousePressed As Boolean
        ''' <summary>
        ''' When not pressed, this flag chooses iaDefault over iaNormal in DrawButton.
        ''' </summary>
        Protected IsDefault As Boolean
        Protected imgFill As Image
        Protected imgICO As Image
#End Region

#Region "DesignModeDetected"
        Protected Function DesignModeDetected() As Boolean
            Dim result As Boolean

            Return result
        End Function
#End Region

#End Region

    End Class
End Namespace
