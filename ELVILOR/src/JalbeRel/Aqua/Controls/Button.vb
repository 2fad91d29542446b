' A Windows Forms button drawn from skin bitmaps, with a left cap, a right cap, a tiled middle and
' an icon, and a caption with a drop shadow over them. The images load when the control is
' created, or earlier through SizeToLabel. InitializeGraphics then fixes the cap and icon
' rectangles and two ImageAttributes that DrawButton picks between on each paint. The mouse,
' focus, key and Refresh handlers keep mousePressed, Press and the pulse timer in step; while
' pulsing, each timer tick moves the gamma of iaDefault between PulseGammaMin and PulseGammaMax
' and repaints. LoadImages must run before InitializeGraphics and before any paint, since both
' read the image sizes.
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.ComponentModel


Namespace JalbeRel.Aqua.Controls

    Partial Public Class Button
        Inherits System.Windows.Forms.Button

#Region "Frm Vars"
        ''' <summary>
        ''' Defaults shared by every instance: DefaultSize gives 80 by 30, and DrawText takes
        ''' ButtonShadowOffset off the bottom of the caption box.
        ''' </summary>
        Protected Shared ButtonDefaultWidth As Integer = 80
        Protected Shared ButtonHeight As Integer = 30
        Protected Shared ButtonShadowOffset As Integer = 5

        ''' <summary>
        ''' Pulse timing and gamma bounds: every 70 ms gamma moves by 0.2 between 0.7 and 1.8, or by
        ''' 0.2 times 0.5 = 0.1 while within 0.2 of either bound.
        ''' </summary>
        Protected Shared PulseInterval As Integer = 70
        Protected Shared PulseGammaMax As Single = 1.8F
        Protected Shared PulseGammaMin As Single = 0.7F
        Protected Shared PulseGammaShift As Single = 0.2F
        Protected Shared PulseGammaReductionThreshold As Single = 0.2F
        Protected Shared PulseGammaShiftReduction As Single = 0.5F

        ''' <summary>
        ''' These hold the values of the Pulse, Press and SizeToLabel properties, which are
        ''' converted with CBool when set.
        ''' </summary>
        Protected pulsing As Boolean = False
        Protected Pressing As Boolean = False
        Protected sizedToLabel As Boolean = False

        ''' <summary>
        ''' Timr drives the pulse, and gamma and gammaShift are its current value and step, both
        ''' reset by StartPulsing; mousePressed and ptMousePosition decide in DrawButton whether the
        ''' full-colour attributes are used.
        ''' </summary>
        Protected Timr As Timer
        Protected gamma As Single
        Protected gammaShift As Single
        Protected ptMousePosition As Point
        Protected mousePressed As Boolean

        ''' <summary>
        ''' Read from the Skin folder by LoadImages; the fill image is tiled between the two caps.
        ''' </summary>
        Protected imgLeft As Image
        Protected imgFill As Image
        Protected imgRight As Image
        Protected imgICO As Image

        ''' <summary>
        ''' rcRight.X is recomputed on each paint from the current Width, while rcLeft and rcIcon
        ''' keep the sizes they had when InitializeGraphics ran.
        ''' </summary>
        Protected rcLeft As Rectangle
        Protected rcRight As Rectangle
        Protected rcIcon As Rectangle

        ''' <summary>
        ''' cmDefault is an identity matrix, so iaDefault draws the images unchanged until a gamma
        ''' is set on it; cmNormal lowers the alpha factor.
        ''' </summary>
        Protected iaDefault As System.Drawing.Imaging.ImageAttributes
        Protected iaNormal As System.Drawing.Imaging.ImageAttributes
        Protected cmDefault As System.Drawing.Imaging.ColorMatrix
        Protected cmNormal As System.Drawing.Imaging.ColorMatrix

#End Region

#Region "process"

        ''' <summary>
        ''' Images and attributes are not made here; OnCreateControl sets them up once the handle
        ''' exists.
        ''' </summary>
        Public Sub New()

            ' Der Aufruf ist für den Designer erforderlich.

            InitializeComponent()

        End Sub

        Private Sub InitializeComponent()

        End Sub


#End Region

#Region "Frm Props"

        ''' <summary>
        ''' Accepts any value CBool can convert, such as True, 1 or "True", and returns a Boolean
        ''' boxed as Object; a pressed value takes effect at the next focus, mouse-up or Refresh,
        ''' and any StartPulsing call clears it.
        ''' </summary>
        Public Property Press() As Object
            Get
                Return Pressing
            End Get
            Set(ByVal value As Object)
                Pressing = CBool(value)
            End Set
        End Property
        ''' <summary>
        ''' Setting Pulse does not start the timer by itself; the next focus gain, Refresh or mouse
        ''' move does.
        ''' </summary>
        Public Property Pulse() As Object
            Get
                Return pulsing
            End Get
            Set(ByVal value As Object)
                pulsing = CBool(value)
            End Set
        End Property


        ''' <summary>
        ''' Setting this reruns OnTextChanged at once, so the width fits the current text without
        ''' waiting for the text to change.
        ''' </summary>
        Public Property SizeToLabel() As Object
            Get
                Return sizedToLabel
            End Get
            Set(ByVal value As Object)
                sizedToLabel = CBool(value)
                OnTextChanged(EventArgs.Empty)
            End Set
        End Property

        Protected Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
            Get
                Return New Size(ButtonDefaultWidth, ButtonHeight)
            End Get
        End Property


        ''' <summary>
        ''' Reads and writes pass straight to the base Width; OnTextChanged and the drawing code use
        ''' this property.
        ''' </summary>
        Overloads Property Width() As Integer
            Get
                Return MyBase.Width
            End Get
            Set(ByVal value As Integer)
                MyBase.Width = value
            End Set
        End Property


        Public ReadOnly Property ButtonsHeight() As Integer
            Get
                Return Me.Height
            End Get
        End Property
#End Region

#Region "Frm Intz"

        ''' <summary>
        ''' The images must exist before InitializeGraphics reads their sizes, and the rectangles
        ''' are fixed at this point, so a later change of height does not move rcIcon.
        ''' </summary>
        Protected Overrides Sub OnCreateControl()
            LoadImages()
            InitializeGraphics()
        End Sub

        ''' <summary>
        ''' Runs on each change of Text and from SizeToLabel. Before the control is created
        ''' (SizeToLabel set in a form's designer code) it loads the images itself.
        ''' </summary>
        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            If (sizedToLabel) Then
                With CreateGraphics()
                    Dim textLength As SizeF = .MeasureString(Me.Text, Me.Font)
                    If imgLeft Is Nothing Then LoadImages()
                    ' The width is both cap widths plus the measured caption: caps of 10 px and a
                    ' caption of 60.6 px give 10 + 61 + 10 = 81, because CInt rounds.
                    Width = imgLeft.Width + CInt(textLength.Width) + imgRight.Width
                    ' The Graphics from CreateGraphics is released here, since a With block does
                    ' not dispose it.
                    .Dispose()
                    Me.Invalidate()
                    Me.Update()
                End With
            End If
            MyBase.OnTextChanged(e)
        End Sub

        ''' <summary>
        ''' Selecting the control, for example by Tab, counts as a press, so the pressed look is
        ''' shown and any pulse stops.
        ''' </summary>
        Protected Overrides Sub [Select](ByVal directed As Boolean, ByVal forward As Boolean)
            MyBase.Select(directed, forward)
            mousePressed = True
            StopPulsing()
        End Sub

        ''' <summary>
        ''' Press decides the state: when pressed the pulse stops, and otherwise the pulse is
        ''' started, which only happens with focus and Pulse on.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            If (Pressing) Then
                mousePressed = True
                StopPulsing()
            Else
                mousePressed = False
                StartPulsing()
            End If

        End Sub

#End Region

#Region "Frm Evnt"

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            ' The Press branch below calls StartPulsing again when not pressed; a second call does
            ' nothing while the timer is enabled.
            If (pulsing) Then StartPulsing()
            If (Pressing) Then
                mousePressed = True
                StopPulsing()
            Else
                mousePressed = False
                StartPulsing()
            End If
        End Sub


        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            If (pulsing) Then
                StopPulsing()
            End If
        End Sub

        ''' <summary>
        ''' Only the left button records a press point, which DrawButton tests against the client
        ''' area to choose full colour or dimmed.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If (e.Button = MouseButtons.Left) Then
                mousePressed = True
                ptMousePosition.X = e.X
                ptMousePosition.Y = e.Y
                StopPulsing()
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            ' While the left button is held the press goes on; any other move resets the pressed
            ' state from Press.
            If (mousePressed And (e.Button And MouseButtons.Left) <> 0) Then
                ptMousePosition.X = e.X
                ptMousePosition.Y = e.Y
            ElseIf (Pressing) Then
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

        ''' <summary>
        ''' A release after a press repaints at once: without Press the pulse resumes, and with
        ''' Press the pressed look stays.
        ''' </summary>
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If (mousePressed) Then
                If (Not Pressing) Then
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
            ' The Escape character during a press cancels it and resumes the pulse.
            If (mousePressed And e.KeyChar = ChrW(&H1B)) Then
                mousePressed = False
                StartPulsing()
                Me.Invalidate()
                Me.Update()
            End If
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Draw(g)
        End Sub 'OnPaint
#End Region

#Region "Frm Custom"

        ''' <summary>
        ''' Paths are built from the startup folder, and a missing file throws from the Bitmap
        ''' constructor; the left cap, right cap and fill all read the same btfill.png.
        ''' </summary>
        Protected Sub LoadImages()
            imgLeft = New Bitmap(Application.StartupPath & "/Skin/btfill.png")
            imgRight = New Bitmap(Application.StartupPath & "/Skin/btfill.png")
            imgFill = New Bitmap(Application.StartupPath & "/Skin/btfill.png")
            imgICO = New Bitmap(Application.StartupPath & "/Skin/icon1.png")
        End Sub

        ''' <summary>
        ''' Places the caps and the 16 px icon left of the caption, and makes the attributes
        ''' DrawButton chooses from: iaDefault in full colour (its gamma pulses), iaNormal dimmed.
        ''' </summary>
        Protected Sub InitializeGraphics()
            rcLeft = New Rectangle(0, 0, imgLeft.Width, imgLeft.Height)
            rcRight = New Rectangle(Me.Width - imgRight.Width, 0, imgRight.Width, imgRight.Height)
            ' The 16 px icon is centred vertically: for a 30 px button, (30 - 16) \ 2 = 7.
            rcIcon = New Rectangle(2, (Me.Height - 16) \ 2, 16, 16)
            cmDefault = New System.Drawing.Imaging.ColorMatrix()
            iaDefault = New System.Drawing.Imaging.ImageAttributes()
            iaDefault.SetColorMatrix(cmDefault)
            cmNormal = New System.Drawing.Imaging.ColorMatrix()
            ' Matrix33 is the alpha factor, so iaNormal draws the caps and fill at 75% opacity.
            cmNormal.Matrix33 = 0.75F
            iaNormal = New System.Drawing.Imaging.ImageAttributes()
            iaNormal.SetColorMatrix(cmNormal)
        End Sub
       
        ''' <summary>
        ''' Any start of pulsing clears Press. A running pulse goes on; a stopped timer is disposed
        ''' so that only one tick handler drives gamma.
        ''' </summary>
        Protected Sub StartPulsing()
            Pressing = False
            ' Nothing starts unless the button has focus and Pulse is on and no pulse runs yet.
            If (Me.Focused And pulsing And (Timr Is Nothing OrElse Not Timr.Enabled)) Then
                ' The new timer starts at the top of the range and moves downward.
                If Timr IsNot Nothing Then Timr.Dispose()
                Timr = New Timer
                Timr.Interval = PulseInterval
                AddHandler Timr.Tick, AddressOf TimerOnTick
                gamma = PulseGammaMax
                gammaShift = -PulseGammaShift
                Timr.Start()
            End If
        End Sub

        ''' <summary>
        ''' Resets iaDefault to gamma 1 so that stopping leaves the normal colours; without a timer
        ''' nothing is changed.
        ''' </summary>
        Protected Sub StopPulsing()
            If Timr Is Nothing Then Return
            iaDefault.SetGamma(1.0F, System.Drawing.Imaging.ColorAdjustType.Bitmap)
            Timr.Stop()
        End Sub
 
        Protected Sub Draw(ByVal g As Graphics)
            DrawButton(g)
            DrawText(g)
        End Sub

        ''' <summary>
        ''' While pressed, full colour is shown only when the press point lies inside the client
        ''' area, so dragging out dims the button; otherwise a form's default button gets full
        ''' colour and the others are dimmed.
        ''' </summary>
        Protected Sub DrawButton(ByVal g As Graphics)
            ' Keeps the right cap flush with the current width.
            rcRight.X = Width - imgRight.Width
            If (mousePressed) Then
                If (Me.ClientRectangle.Contains(ptMousePosition.X, ptMousePosition.Y)) Then
                    DrawButtonState(g, iaDefault)
                Else
                    DrawButtonState(g, iaNormal)
                End If
            Else
                If (Me.IsDefault) Then
                    DrawButtonState(g, iaDefault)
                Else
                    DrawButtonState(g, iaNormal)
                End If
            End If
        End Sub

        ''' <summary>
        ''' The caps and fill use the chosen attributes, but the icon is drawn without them, so it
        ''' neither dims nor pulses.
        ''' </summary>
        Protected Sub DrawButtonState(ByVal g As Graphics, ByVal ia As System.Drawing.Imaging.ImageAttributes)
            g.DrawImage(imgLeft, rcLeft, 0, 0, imgLeft.Width, imgLeft.Height, _
                GraphicsUnit.Pixel, ia)
            g.DrawImage(imgRight, rcRight, 0, 0, imgRight.Width, imgRight.Height, _
                GraphicsUnit.Pixel, ia)
            Dim brsTexture As New TextureBrush(imgFill, _
         New Rectangle(0, 0, imgFill.Width, imgFill.Height), ia)
            brsTexture.WrapMode = WrapMode.Tile
            ' The fill spans the width between the caps, for example 80 - (10 + 10) = 60 px, at
            ' the height of the fill image.
            g.FillRectangle(brsTexture, imgLeft.Width, 0, Width - (imgLeft.Width + _
                imgRight.Width), imgFill.Height)
            brsTexture.Dispose()
            g.DrawImage(imgICO, rcIcon, 0, 0, imgICO.Width, imgICO.Height, GraphicsUnit.Pixel)

        End Sub

        Protected Sub DrawText(ByVal g As Graphics)
            ' The caption box starts 38 px in, past the icon, and ends ButtonShadowOffset above
            ' the bottom, so it is 25 px tall for a 30 px button.
            Dim rcText As New RectangleF(38, 2, Width, Height - ButtonShadowOffset)
            Dim iShadowOffset As Integer = 1
            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center
            ' The shadow is drawn first, one pixel lower, and the text then goes over it at the
            ' original position.
            rcText.Offset(0, iShadowOffset)

            Dim brhShadow As New SolidBrush(System.Drawing.Color.DarkGray)
            g.DrawString(Me.Text, Me.Font, brhShadow, rcText, sf)
            brhShadow.Dispose()

            rcText.Offset(0, -iShadowOffset)
            Dim brhText As New SolidBrush(System.Drawing.Color.White)
            ' The caption is white when pressed, and otherwise the same dark grey as its shadow.
            If (mousePressed) Then
                brhText.Color = System.Drawing.Color.White
            Else
                brhText.Color = System.Drawing.Color.DarkGray
            End If
            g.DrawString(Me.Text, Me.Font, brhText, rcText, sf)
            brhText.Dispose()
        End Sub

        ''' <summary>
        ''' Starting from StartPulsing's 1.8 and -0.2, gamma is within 0.2 of the top, so steps are
        ''' halved (1.7, about 1.6), and in mid-range it moves by 0.2; float rounding decides the
        ''' exact step near a threshold.
        ''' </summary>
        Protected Sub TimerOnTick(ByVal obj As Object, ByVal e As EventArgs)
            ' Gamma im gesetzten Rahmen halten. Tendenziell nach der Mitte des Rahmens tendieren:
            If (gamma - PulseGammaMin) < PulseGammaReductionThreshold Or (PulseGammaMax - gamma) < PulseGammaReductionThreshold Then
                gamma += (gammaShift * PulseGammaShiftReduction)
            Else
                gamma += gammaShift
            End If

            ' Bounds are checked after the move, so gamma can pass 0.7 or 1.8 by up to one step
            ' before it turns back.
            If (gamma <= PulseGammaMin) Or (gamma >= PulseGammaMax) Then gammaShift = -gammaShift

            ' Attribute mit neuem Gamma-Wert versehen und Form aktualisieren
            iaDefault.SetGamma(gamma, Imaging.ColorAdjustType.Bitmap)
            ' Invalidate followed by Update repaints synchronously on every tick.
            Me.Invalidate()
            Me.Update()
        End Sub

        ''' <summary>
        ''' host is never assigned, so the Nothing branch is taken and the result is False.
        ''' </summary>
        Protected Function DesignModeDetected() As Boolean
            Dim host As System.ComponentModel.Design.IDesignerHost = Nothing
            If host Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Function

#End Region


    End Class


End Namespace
