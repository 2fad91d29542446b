' Draws a button, built on a picture box, that shows an icon scaled into a rectangle at its top
' left and an optional caption to the right of it. Painting goes OnPaint, which copies the Image
' property into imgICO, then Draw, where DrawButton picks full colour or 75% opacity and DrawText
' draws the caption. Mouse, focus, key and Refresh handlers share the mousePressed flag and the
' last mouse position. With Press set they keep the full-colour look; otherwise they fall back to
' the dimmed one. InitializeGraphics, called from OnCreateControl, builds the attribute objects
' that every paint uses.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms

Namespace JalbeRel.Aqua.Controls

    Partial Public Class TopControls
        Inherits PictureBox

        'Member variables
        Protected Shared ButtonDefaultWidth As Integer = 80
        ''' <summary>
        ''' These are shared by all instances, so a change reaches every control that reads them
        ''' afterwards. DefaultSize is 80 by 30 unless they change.
        ''' </summary>
        Protected Shared ButtonHeight As Integer = 30
        Protected Shared ButtonShadowOffset As Integer = 5
        Protected Shared PulseInterval As Integer = 70
        Protected Shared PulseGammaMax As Single = 1.8F
        Protected Shared PulseGammaMin As Single = 0.7F
        Protected Shared PulseGammaShift As Single = 0.2F
        Protected Shared PulseGammaReductionThreshold As Single = 0.2F
        Protected Shared PulseGammaShiftReduction As Single = 0.5F

        Protected pulsing As Boolean = False
        Protected Pressing As Boolean = False
        Protected sizedToLabel As Boolean = False
        Protected Timr As Timer
        Protected gamma As Single
        Protected gammaShift As Single
        ''' <summary>
        ''' This is the last mouse position in client coordinates. While mousePressed is set,
        ''' DrawButton shows full colour only if this point lies inside ClientRectangle.
        ''' </summary>
        Protected ptMousePosition As Point
        ''' <summary>
        ''' When set, the look depends on ptMousePosition. When clear, the IsDefault flag alone
        ''' chooses full colour or dimmed.
        ''' </summary>
        Protected mousePressed As Boolean
        Protected IsDefault As Boolean

        Protected imgFill As Image
        Protected imgICO As Image

        Protected rcLeft As Rectangle
        Protected rcRight As Rectangle
        Protected rcIcon As Rectangle

        Protected iaDefault As ImageAttributes
        Protected iaNormal As ImageAttributes

        Protected cmDefault As ColorMatrix
        Protected cmNormal As ColorMatrix

        Protected Dtxt As String
        Protected szIcon As Size

        Public Sub New()
            MyBase.New()
            ' This call is required by the Windows.Forms Form Designer.
            InitializeComponent()
            ' With UserMouse the control does its own mouse processing, so the overrides below see
            ' every mouse event.
            SetStyle(ControlStyles.UserMouse, True)
        End Sub

        ''' <summary>
        ''' The Object-typed properties convert on assignment, so a value that cannot become a
        ''' Boolean throws InvalidCastException in the setter.
        ''' </summary>
        Public Property Press As Object
            Get
                Return Pressing
            End Get
            Set(ByVal Value As Object)
                Pressing = Value
            End Set
        End Property

        Public Property Pulse As Object
            Get
                Return pulsing
            End Get
            Set(ByVal Value As Object)
                pulsing = Value
            End Set
        End Property

        Public Property SizeToLabel As Object
            Get
                Return sizedToLabel
            End Get
            Set(ByVal Value As Object)
                sizedToLabel = Value
                ' Raises TextChanged so that listeners see the change even though the text itself
                ' is unchanged.
                OnTextChanged(EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' A caption drawn right of the icon, e.g. "Add" beside a 16 px icon in a 50x16 control.
        ''' </summary>
        Public Property DetailsText() As Object
            Get
                Return Dtxt
            End Get
            Set(ByVal value As Object)
                Dtxt = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The size the image is drawn at from the top left. Unset, the image fills a square as
        ''' tall as the control.
        ''' </summary>
        Public Property IconSize() As Size
            Get
                Return szIcon
            End Get
            Set(ByVal value As Size)
                szIcon = value
                ' The rectangle is rebuilt before invalidating, so the repaint uses the new size
                ' rather than the old one.
                SetIconRectangle()
                Invalidate()
            End Set
        End Property

        Protected Overrides ReadOnly Property DefaultSize() As Size
            Get
                Return New Size(ButtonDefaultWidth, ButtonHeight)
            End Get
        End Property

        Public Shadows Property Width() As Integer
            Get
                Return MyBase.Width
            End Get
            Set(ByVal Value As Integer)
                MyBase.Width = Value
            End Set
        End Property


        Public ReadOnly Property ButtonsHeight() As Integer
            Get
                Return Height
            End Get
        End Property

        Protected Overrides Sub OnCreateControl()
            ' The bitmap is read from disk here, but OnPaint replaces it from the Image property
            ' on every paint.
            LoadImages()
            InitializeGraphics()
        End Sub 'OnCreateControl


        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            ' Keeps the default square icon as tall as the control when no IconSize is set.
            SetIconRectangle()
        End Sub


        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            ' A transparent background lets the parent show around the icon and the caption.
            BackColor = Color.Transparent
            Dim g As Graphics = e.Graphics
            ' Each paint replaces the icon from LoadImages with a copy of the Image property, so
            ' Image is what gets drawn; the copy of the last paint is disposed.
            If imgICO IsNot Nothing Then imgICO.Dispose()
            imgICO = New Bitmap(Image)
            Draw(g)
        End Sub 'OnPaint


        Protected Overrides Sub [Select](ByVal directed As Boolean, ByVal forward As Boolean)
            MyBase.Select(directed, forward)
            ' Keyboard or programmatic selection turns on the pressed look. It then shows in full
            ' colour only if the last mouse position is inside the control.
            mousePressed = True
            StopPulsing()
        End Sub 'Select


        Public Overrides Sub Refresh()
            MyBase.Refresh()
            ' The base call repaints before the flag changes, so the new state appears at the next
            ' paint.
            If Pressing = True Then
                mousePressed = True
                StopPulsing()
            Else
                mousePressed = False
                StartPulsing()
            End If
        End Sub 'Refresh


        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            If pulsing = True Then StartPulsing()
            ' After focus, mousePressed mirrors Press.
            If Pressing = True Then
                mousePressed = True
                StopPulsing()
            Else
                mousePressed = False
                StartPulsing()
            End If
        End Sub 'OnGotFocus

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            ' Nothing here clears mousePressed, so losing focus does not change the look.
            If pulsing = True Then StopPulsing()
        End Sub 'OnLostFocus

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            ' Only the left button records a press, along with the position it happened at.
            If e.Button = MouseButtons.Left Then
                mousePressed = True
                ptMousePosition.X = e.X
                ptMousePosition.Y = e.Y
                StopPulsing()
            End If
        End Sub 'OnMouseDown


        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If mousePressed And (e.Button & MouseButtons.Left) <> 0 Then
                ptMousePosition.X = e.X
                ptMousePosition.Y = e.Y
            End If
            ' Every move overwrites mousePressed from Press, so without Press a move clears it.
            ' This method does not repaint, though.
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
        End Sub 'OnMouseMove


        Protected Overrides Sub OnMouseHover(ByVal e As EventArgs)
            MyBase.OnMouseHover(e)
            ' Hovering sets the flag and repaints at once. The position stored by the last move is
            ' inside the control, so the icon turns full colour.
            mousePressed = True
            Invalidate()
            Update()
        End Sub 'OnMouseHover


        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            ' Leaving clears the flag and repaints at once, so the icon goes back to dimmed unless
            ' IsDefault is set.
            mousePressed = False
            Invalidate()
            Update()
        End Sub 'OnMouseLeave


        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            ' Release only acts after a press. Without Press the look drops back to dimmed, and
            ' with Press it stays full colour. Update forces the paint to run now.
            If mousePressed = True Then
                If Not Pressing Then
                    mousePressed = False
                    StartPulsing()
                    Invalidate()
                    Update()
                Else
                    mousePressed = True
                    StopPulsing()
                    Invalidate()
                    Update()
                End If
            End If
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            ' Character &H1B is Escape, which cancels a press the same way a release does when
            ' Press is off.
            If mousePressed And e.KeyChar = ChrW(&H1B) Then
                mousePressed = False
                StartPulsing()
                Invalidate()
                Update()
            End If
        End Sub

        Protected Sub LoadImages()
            ' The path is relative to the folder of the running executable. A missing file makes
            ' the Bitmap constructor throw.
            imgICO = New Bitmap(Application.StartupPath + "/Skin/ico.png")
        End Sub

        Protected Sub SetIconRectangle()
            If szIcon.IsEmpty Then
                ' With no IconSize on a control 30 pixels high, the icon gets the rectangle (0, 0,
                ' 30, 30).
                rcIcon = New Rectangle(0, 0, Height, Height)
            Else
                rcIcon = New Rectangle(Point.Empty, szIcon)
            End If
        End Sub

        ''' <summary>
        ''' The default (hover or pressed) look draws the image in full colour, the normal look
        ''' dimmed.
        ''' </summary>
        Protected Sub InitializeGraphics()
            SetIconRectangle()
            cmDefault = New ColorMatrix()
            iaDefault = New ImageAttributes()
            iaDefault.SetColorMatrix(cmDefault)
            cmNormal = New ColorMatrix()
            ' Matrix33 scales alpha, so an opaque pixel is drawn at about 191 of 255. The default
            ' matrix is the identity and leaves colours as they are.
            cmNormal.Matrix33 = 0.75F
            iaNormal = New ImageAttributes()
            iaNormal.SetColorMatrix(cmNormal)
        End Sub

        Protected Sub StartPulsing()
        End Sub

        Protected Sub StopPulsing()
        End Sub

        Protected Sub Draw(ByVal g As Graphics)
            DrawButton(g)
            DrawText(g)
        End Sub

        Protected Sub DrawText(ByVal g As Graphics)
            ' With no caption only the icon is drawn.
            If String.IsNullOrEmpty(Dtxt) Then Return
            Dim strfmt As New StringFormat
            strfmt.LineAlignment = StringAlignment.Center
            Dim brsh As New SolidBrush(ForeColor)
            ' The caption starts 2 pixels right of the icon and is centred vertically. On the
            ' default 80 by 30 control with a 30 by 30 icon, the text box is x 32, width 48,
            ' height 30.
            g.DrawString(Dtxt, Font, brsh, New RectangleF(rcIcon.Right + 2, 0, Width - rcIcon.Right - 2, Height), strfmt)
            brsh.Dispose()
        End Sub
        Protected Sub DrawButton(ByVal g As Graphics)
            If mousePressed Then
                ' While pressed, dragging outside the control shows the dimmed look until the
                ' pointer returns.
                If ClientRectangle.Contains(ptMousePosition.X, ptMousePosition.Y) Then
                    DrawButtonState(g, iaDefault)
                Else
                    DrawButtonState(g, iaNormal)
                End If
            Else
                ' When not pressed, IsDefault alone decides the look.
                If IsDefault Then
                    DrawButtonState(g, iaDefault)
                Else
                    DrawButtonState(g, iaNormal)
                End If
            End If
        End Sub

        Protected Sub DrawButtonState(ByVal g As Graphics, ByVal ia As ImageAttributes)
            ' The whole source bitmap is scaled into rcIcon through the chosen attributes. For
            ' example, a 64 by 64 image is drawn at 30 by 30 for the default rectangle.
            g.DrawImage(imgICO, rcIcon, 0, 0, imgICO.Width, imgICO.Height, GraphicsUnit.Pixel, ia)
        End Sub

        Protected Sub TimerOnTick(ByVal obj As Object, ByVal e As EventArgs)
        End Sub 'TimerOnTick

    End Class 'TopControls 
End Namespace
