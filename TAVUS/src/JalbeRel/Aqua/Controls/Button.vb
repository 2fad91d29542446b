' Draws a skinned push button from tiled skin bitmaps and an icon, with a shadowed caption, and
' animates it by pulsing the gamma of one ImageAttributes on a timer. OnCreateControl loads the
' bitmaps and then builds the rectangles and colour matrices, and OnPaint, Draw, DrawButton,
' DrawButtonState and DrawText all read them. The mouse, key and focus overrides update
' mousePressed, ptMousePosition and the pulse timer, and several force a repaint. DrawButton then
' picks full-colour or dimmed attributes from that state. The Press property latches the pressed
' look across these events, and StartPulsing clears it.
Imports System.ComponentModel
Imports System.Drawing.Imaging

Namespace JalbeRel.Aqua.Controls

#Region "Aqua Button"

    Partial Public Class Button

#Region "Class Members"

        ' Static member.
        Protected Shared ButtonDefaultWidth As Integer = 80
        ''' <summary>
        ''' Shared and writable, so changing it affects DefaultSize for every instance created
        ''' afterwards; the live height is read through ButtonsHeight.
        ''' </summary>
        Protected Shared ButtonHeight As Integer = 30
        Protected Shared ButtonShadowOffset As Integer = 5

        ' Pulse data.
        Protected Shared PulseInterval As Integer = 70
        Protected Shared PulseGammaMax As Single = 1.8
        Protected Shared PulseGammaMin As Single = 0.7
        Protected Shared PulseGammaShift As Single = 0.2
        Protected Shared PulseGammaReductionThreshold As Single = 0.2
        Protected Shared PulseGammaShiftReduction As Single = 0.5

        ' Normal members.
        Protected pulsing As Boolean = False
        ''' <summary>
        ''' Backing field for Press; when True, Refresh, OnGotFocus, OnMouseMove and OnMouseUp keep
        ''' the pressed look and stop the pulse.
        ''' </summary>
        Protected Pressing As Boolean = False
        Protected sizedToLabel As Boolean = False
        ''' <summary>
        ''' Created and replaced in StartPulsing; it stays Nothing until the first pulse starts,
        ''' which StopPulsing checks for.
        ''' </summary>
        Protected Timr As Timer

        ' Pulse members.
        Protected gamma, gammaShift As Single

        ' Mouse-press members.
        Protected ptMousePosition As Point
        ''' <summary>
        ''' Drives both the drawn state and the caption colour; together with ptMousePosition it
        ''' decides whether the full-colour attributes apply.
        ''' </summary>
        Protected mousePressed As Boolean

        ' Non-static button members.
        Protected imgLeft, imgFill, imgRight, imgICO As Image
        ''' <summary>
        ''' rcRight.X is recomputed on each paint because the width can change after
        ''' InitializeGraphics has run.
        ''' </summary>
        Protected rcLeft, rcRight, rcIcon As Rectangle
        Protected iaDefault, iaNormal As ImageAttributes
        Protected cmDefault, cmNormal As ColorMatrix
#End Region

        Public Sub New()

            ' Initialize.
            InitializeComponent()

            ' StandardClick lets the control raise Click from mouse input.
            Me.SetStyle(ControlStyles.StandardClick, True)

        End Sub

#Region "Properties"

        ''' <summary>
        ''' Typed Object but stored as Boolean: the setter converts with CBool, so values such as 1
        ''' or the string "True" are accepted, a value CBool can't convert throws
        ''' InvalidCastException, and the getter returns the boxed Boolean.
        ''' </summary>
        Public Property Press As Object
            Get
                Return Pressing
            End Get
            Set(ByVal value As Object)
                Pressing = CBool(value)
            End Set
        End Property

        Public Property Pulse As Object
            Get
                Return pulsing
            End Get
            Set(ByVal value As Object)
                pulsing = CBool(value)
            End Set
        End Property

        Public Property SizeToLabel As Object
            Get
                Return sizedToLabel
            End Get
            Set(ByVal value As Object)
                sizedToLabel = CBool(value)
                ' Calling OnTextChanged resizes the button at once rather than waiting for the
                ' next caption change.
                OnTextChanged(EventArgs.Empty)
            End Set
        End Property

        Protected Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
            ' Set the default size to 80x30
            Get
                Return New Size(ButtonDefaultWidth, ButtonHeight)
            End Get
        End Property

        ''' <summary>
        ''' Shadows the inherited Width, so Me.Width in this class and callers using this type go
        ''' through here; both accessors forward to MyBase.Width.
        ''' </summary>
        Public Shadows Property Width() As Integer
            ' This means you can modify the width of the buttons manually
            Get
                Return MyBase.Width
            End Get
            Set(ByVal value As Integer)
                MyBase.Width = value
            End Set
        End Property

        ''' <summary>
        ''' Reports the live control height, not the shared ButtonHeight default.
        ''' </summary>
        Public ReadOnly Property ButtonsHeight As Integer
            Get
                Return Me.Height
            End Get
        End Property
#End Region

#Region "Overrides"

        Protected Overrides Sub OnCreateControl()
            ' Images must load before InitializeGraphics, which sizes rcLeft and rcRight from
            ' them.
            LoadImages()

            ' Initialize imafeAttribute objects.
            InitializeGraphics()
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)

            If sizedToLabel Then
                ' A temporary Graphics is created only for measuring and is disposed below.
                Dim grfx As Graphics = Me.CreateGraphics()
                Dim sizef As SizeF = grfx.MeasureString(Me.Text, Me.Font)

                ' Width is left cap plus measured caption plus right cap, e.g. 10 + 55 + 10 = 75.
                ' Before the control is created (SizeToLabel set in a form's designer code) the
                ' images are loaded here.
                If imgLeft Is Nothing Then LoadImages()
                Me.Width = imgLeft.Width + CInt(sizef.Width) + imgRight.Width

                grfx.Dispose()
                ' Invalidate followed by Update repaints synchronously instead of waiting for the
                ' message queue.
                Me.Invalidate()
                Me.Update()
            End If
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub [Select](ByVal directed As Boolean, ByVal forward As Boolean)
            ' After selection the button is drawn highlighted: mousePressed makes DrawButton use
            ' the full-colour attributes when ptMousePosition lies inside the client area, and
            ' makes DrawText use white.
            MyBase.Select(directed, forward)

            ' Handle the focus rectangle.
            mousePressed = True

            ' Handle the pulsing animation.
            ' The timer shouldn't run while the button has the focus.
            StopPulsing()
        End Sub

        Public Overrides Sub Refresh()
            MyBase.Refresh()

            ' Press latches the pressed look; otherwise a refresh clears the highlight and resumes
            ' pulsing, which StartPulsing allows only when the control is focused and Pulse is on.
            If Pressing Then
                mousePressed = True
                StopPulsing()
            Else
                mousePressed = False
                StartPulsing()
            End If
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)

            ' Start or stop timer.
            If pulsing Then
                ' StartPulsing clears Pressing, so when Pulse is on the check below takes the Else
                ' branch; the second StartPulsing call there finds the timer already enabled and
                ' creates none.
                StartPulsing()
            End If

            If Pressing Then
                mousePressed = True
                StopPulsing()
            Else
                mousePressed = False
                StartPulsing()
            End If
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)

            ' Stopt the pulsing.
            If pulsing Then
                ' StopPulsing also resets gamma to 1, so the button doesn't keep a mid-pulse
                ' brightness after focus leaves.
                StopPulsing()
            End If
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)

            ' Only the left button starts a press; the position is recorded so DrawButton can tell
            ' later whether the pointer is still over the control.
            If e.Button = MouseButtons.Left Then
                mousePressed = True
                ptMousePosition.X = e.X
                ptMousePosition.Y = e.Y
                StopPulsing()
            End If
        End Sub

        Protected Overrides Sub OnMouseHover(ByVal e As EventArgs)
            MyBase.OnMouseHover(e)
            ' Hover sets the highlighted look and, through StartPulsing, clears Press.
            mousePressed = True
            StartPulsing()
            Me.Invalidate()
            Me.Update()
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)

            ' Handle the press animation: while the left button is held the press goes on.
            If mousePressed And (e.Button And MouseButtons.Left) <> 0 Then
                ptMousePosition.X = e.X
                ptMousePosition.Y = e.Y
            ElseIf Pressing Then
                mousePressed = True
                ptMousePosition.X = e.X
                ptMousePosition.Y = e.Y
                StopPulsing()
            Else
                ' Otherwise moving the pointer clears the highlight and restarts the pulse if the
                ' control is focused and Pulse is on.
                mousePressed = False
                ptMousePosition.X = e.X
                ptMousePosition.Y = e.Y
                StartPulsing()
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)

            ' A release matters only once mousePressed is set, by a left press or another path;
            ' Press then decides whether the pressed look stays.
            If mousePressed Then

                If Not Pressing Then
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

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)

            ' &H1B is the Escape character, so Escape cancels an active press and restores the
            ' unpressed look.
            If mousePressed And e.KeyChar = ChrW(&H1B) Then
                mousePressed = False
                StartPulsing()
                Me.Invalidate()
                Me.Update()
            End If
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            ' Everything is drawn here, and MyBase.OnPaint is not called.
            Draw(e.Graphics)
        End Sub 'OnPaint
#End Region

#Region "Methods"
        Protected Sub LoadImages()

            ' Paths are built from the executable's folder; if a file is missing the Bitmap
            ' constructor throws, inside OnCreateControl or OnTextChanged.
            imgLeft = New Bitmap(Application.StartupPath + "/Skin/btfill.png")
            imgRight = New Bitmap(Application.StartupPath + "/Skin/btfill.png")
            imgFill = New Bitmap(Application.StartupPath + "/Skin/btfill.png")
            imgICO = New Bitmap(Application.StartupPath + "/Skin/icon1.png")

        End Sub

        ''' <summary>
        ''' Places the caps and the 16 px icon left of the caption, and makes the attributes
        ''' DrawButton chooses from: iaDefault in full colour (its gamma pulses), iaNormal dimmed.
        ''' </summary>
        Protected Sub InitializeGraphics()
            rcLeft = New Rectangle(0, 0, imgLeft.Width, imgLeft.Height)
            rcRight = New Rectangle(Me.Width - imgRight.Width, 0, imgRight.Width, imgRight.Height)
            ' Centres the 16 px icon vertically at x = 2; for a 30 px button (30 - 16) \ 2 = 7.
            rcIcon = New Rectangle(2, (Me.Height - 16) \ 2, 16, 16)
            cmDefault = New ColorMatrix()
            iaDefault = New ImageAttributes()
            ' cmDefault is the identity matrix, so until a gamma is set iaDefault draws the
            ' bitmaps unchanged.
            iaDefault.SetColorMatrix(cmDefault)
            cmNormal = New ColorMatrix()
            ' Matrix33 scales alpha, so an opaque pixel (alpha 255) is drawn at about 191 while
            ' colours keep their identity entries.
            cmNormal.Matrix33 = 0.75F
            iaNormal = New ImageAttributes()
            iaNormal.SetColorMatrix(cmNormal)
        End Sub

        ' Methods that are typically called in the OnCreateControl 
        ' and OnXxx methods.

        Protected Shadows Sub StartPulsing()
            ' Starting a pulse always clears the Press latch, even when the condition below
            ' creates no timer.
            Pressing = False
            ' A timer is only created when the control has focus and Pulse is on, and none runs
            ' yet; a stopped one is disposed first.
            If Me.Focused And pulsing And (Timr Is Nothing OrElse Not Timr.Enabled) Then
                If Timr IsNot Nothing Then Timr.Dispose()
                Timr = New Timer
                Timr.Interval = PulseInterval
                AddHandler Timr.Tick, AddressOf TimerOnTick

                ' Each new pulse starts at maximum gamma and heads downward.
                gamma = PulseGammaMax
                gammaShift = -PulseGammaShift
                Timr.Start()

            End If
        End Sub

        Protected Shadows Sub StopPulsing()
            If Timr IsNot Nothing Then
                ' Gamma is reset before stopping so the next paint shows normal brightness.
                iaDefault.SetGamma(1.0F, ColorAdjustType.Bitmap)
                Timr.Stop()
            End If
        End Sub

        Protected Shadows Sub Draw(ByVal g As Graphics)
            ' The face is drawn first and the caption after, so the text lies on top.
            DrawButton(g)
            DrawText(g)
        End Sub

        Protected Sub DrawButton(ByVal g As Graphics)

            ' Adjust for width change.
            rcRight.X = Me.Width - imgRight.Width

            ' Draw the button.

            If mousePressed Then
                ' While pressed, dragging the pointer off the control switches to the dimmed
                ' attributes, and moving back restores full colour.
                If Me.ClientRectangle.Contains(ptMousePosition.X, ptMousePosition.Y) Then
                    DrawButtonState(g, iaDefault)
                Else
                    DrawButtonState(g, iaNormal)
                End If
            Else
                ' When not pressed, full colour, and with it any running pulse, is shown only if
                ' IsDefault is True.
                If Me.IsDefault Then
                    DrawButtonState(g, iaDefault)
                Else
                    DrawButtonState(g, iaNormal)
                End If
            End If
        End Sub

        ''' <summary>
        ''' The caps and fill take the supplied attributes, so they pulse or dim together; the icon
        ''' is drawn without attributes and always appears unchanged.
        ''' </summary>
        Protected Sub DrawButtonState(ByVal g As Graphics, ByVal ia As ImageAttributes)

            Dim brsh As TextureBrush

            ' Draw left and right rounded ends.
            g.DrawImage(imgLeft, rcLeft, 0, 0, imgLeft.Width, imgLeft.Height, GraphicsUnit.Pixel, ia)
            g.DrawImage(imgRight, rcRight, 0, 0, imgRight.Width, imgRight.Height, GraphicsUnit.Pixel, ia)

            ' Fill middle area.
            brsh = New TextureBrush(imgFill, New Rectangle(0, 0, imgFill.Width, imgFill.Height), ia)   ' graphic pen for the body of the buttons
            brsh.WrapMode = Drawing2D.WrapMode.Tile
            ' The body spans the gap between the caps, e.g. an 80 px button with 10 px caps gets a
            ' 60 px fill starting at x = 10; its height comes from the fill bitmap, not the
            ' control.
            g.FillRectangle(brsh, imgLeft.Width, 0, Me.Width - (imgLeft.Width + imgRight.Width), imgFill.Height)
            brsh.Dispose()

            ' Draw the icon
            g.DrawImage(imgICO, rcIcon, 0, 0, imgICO.Width, imgICO.Height, GraphicsUnit.Pixel)

        End Sub

        Protected Sub DrawText(ByVal g As Graphics)
            ' Text starts at x = 20, just past the icon at x = 2 to 18, and the shadow offset
            ' trims the bottom so the text centres in the upper 30 - 5 = 25 px.
            Dim grct As RectangleF = New RectangleF(20, 1, Me.Width, Me.Height - ButtonShadowOffset)
            Dim textOffset As Integer = 1
            Dim strfmt As StringFormat = New StringFormat

            strfmt.Alignment = StringAlignment.Near
            strfmt.LineAlignment = StringAlignment.Center

            ' The shadow copy is drawn 1 px lower, then the rectangle is moved back for the
            ' caption itself.
            grct.Offset(0, textOffset)
            Dim sbrsh As New SolidBrush(Color.DarkGray)                                                                      ' shadow of the text
            g.DrawString(Me.Text, Me.Font, sbrsh, grct, strfmt)
            sbrsh.Dispose()

            grct.Offset(0, -textOffset)

            Dim brsh As SolidBrush = New SolidBrush(Color.White)                                                        ' text in this font
            ' The caption is white while pressed or highlighted and dark gray otherwise.
            If mousePressed Then
                brsh.Color = Color.White                                                                        ' hover color font
            Else
                brsh.Color = Color.DarkGray                                                                            ' default color font
            End If
            g.DrawString(Me.Text, Me.Font, brsh, grct, strfmt)
            brsh.Dispose()

        End Sub

        Protected Sub TimerOnTick(ByVal obj As Object, ByVal e As EventArgs)

            ' Within 0.2 of either bound the step is halved: from 1.8 with shift -0.2, gamma runs
            ' about 1.7, 1.6, 1.4, 1.2, 1.0, 0.8, then half steps until it is at or below 0.7,
            ' where the sign flips and it climbs back the same way, roughly a second per full
            ' swing at 70 ms a tick.
            If (gamma - PulseGammaMin) < PulseGammaReductionThreshold Or
                (PulseGammaMax - gamma) < PulseGammaReductionThreshold Then
                gamma += gammaShift * PulseGammaShiftReduction
            Else
                gamma += gammaShift
            End If

            ' The direction is reversed after the step, so gamma can pass a bound slightly before
            ' turning back.
            If gamma <= PulseGammaMin Or gamma >= PulseGammaMax Then
                gammaShift = -gammaShift
            End If

            ' Only iaDefault changes, so the pulse is visible only while DrawButton chooses those
            ' attributes.
            iaDefault.SetGamma(gamma, ColorAdjustType.Bitmap)
            Me.Invalidate()
            Me.Update()
        End Sub


        ' Following code does not work and is therefore not referenced
        Protected Function DesignModeDetected() As Boolean

            Dim idh As ComponentModel.Design.IDesignerHost

            If idh Is Nothing Then Return False Else Return True

        End Function
#End Region

    End Class

#End Region

End Namespace
