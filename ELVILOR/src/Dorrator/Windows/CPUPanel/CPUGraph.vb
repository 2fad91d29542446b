' Plots CPUUsage and MemoryUsed as two scrolling line traces in a PictureBox-based control,
' drawing them into the off-screen 330 by 180 bitmap usageBit. OnCreateControl loads the skin
' image and starts a 100 ms timer. On each tick the timer draws a short segment for each series
' from its previous value to its current one, moves both traces 2 pixels left, and copies the
' bitmap onto the control. When the traces reach the left edge, the bitmap is cleared, the skin is
' redrawn, and both traces start again from the right. Between ticks, OnPaint only sets the back
' colour and refreshes imgFill from BackgroundImage.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Drawing.Imaging

Namespace Dorrator.Windows.CPUPanel

    Partial Public Class CPUGraph
        Inherits PictureBox

#Region " My FieldS "

        Protected Timr As Timer

        Protected rcTopText, rcSubText, rcSubCPU, rcSubRAM As Rectangle
        Protected Dtxt As String
        Protected iCPUUsage, iMemoryUsed As Double


        Protected p2 As Pen = New Pen(Color.Gainsboro, 0.1)
        Protected imgFill As Image
        Protected imgICO As Image

#End Region

#Region " Public Properties "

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

#End Region

#Region " Global fields "
        Protected Shared ButtonDefaultWidth As Integer = 80
        Protected Shared ButtonHeight As Integer = 30
        Protected Shared ButtonShadowOffset As Integer = 5

        Protected Shared PulseInterval As Integer = 70
        Protected Shared PulseGammaMax As Single = 1.8F
        Protected Shared PulseGammaMin As Single = 0.7F
        Protected Shared PulseGammaShift As Single = 0.2F
        Protected Shared PulseGammaReductionThreshold As Single = 0.2F
        Protected Shared PulseGammaShiftReduction As Single = 0.5F
#End Region

#Region "Graph Fields"
        ''' <summary>
        ''' The pens are half a pixel wide: green for the CPU trace and blue for memory.
        ''' </summary>
        Protected cpuPen As Pen = New Pen(Color.Green, 0.5)
        Protected memoryPen As Pen = New Pen(Color.DodgerBlue, 0.5)
        ''' <summary>
        ''' GraphWidth is the x where each sweep starts; startX and startXmemory are negative
        ''' offsets from it that grow by 2 on every tick.
        ''' </summary>
        Protected GraphWidth As Integer = 315
        Protected startX As Integer = 0
        Protected startY As Integer = 0
        ''' <summary>
        ''' The start values hold the previous sample's y, so each new segment joins the one drawn
        ''' on the tick before.
        ''' </summary>
        Protected endY As Integer = 1
        Protected startXmemory As Integer = 0
        Protected startYmemory As Integer = 0
        Protected endYmemory As Integer = 1
        Protected usage, used As Double
        Protected available, total As UInt64
        Protected usageBit As Bitmap = New Bitmap(330, 180)
        ''' <summary>
        ''' gUsage draws into usageBit for the control's whole life; the timer renders into this
        ''' bitmap and then copies it to the screen.
        ''' </summary>
        Protected gUsage As Graphics = Graphics.FromImage(usageBit)
#End Region

#Region "CPO Constructor"
        Public Sub New()

            InitializeComponent()

            Me.SetStyle(ControlStyles.UserMouse, True)
        End Sub
#End Region

#Region "Override Properties"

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
                Return Me.Height
            End Get
        End Property

#End Region

#Region " Override Methods "

        ''' <summary>
        ''' The skin is loaded before the timer starts, because the wrap step in TimerOnTick draws
        ''' imgFill.
        ''' </summary>
        Protected Overrides Sub OnCreateControl()
            LoadImages()
            InitializeGraphics()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Me.BackColor = Color.WhiteSmoke
            ' The base is not called, so Paint handlers do not run. BackgroundImage must be set
            ' before the first paint, or this copy throws. The copy it replaces is released, unless
            ' it has become the BackgroundImage.
            Dim oldFill As Image = imgFill
            imgFill = New Bitmap(Me.BackgroundImage)
            If oldFill IsNot Nothing AndAlso oldFill IsNot Me.BackgroundImage Then oldFill.Dispose()
        End Sub


        Public Overrides Sub Refresh()
            MyBase.Refresh()
        End Sub

#End Region

#Region "My Methods"

#Region "Load Images"
        Protected Sub LoadImages()
            imgFill = New Bitmap(Application.StartupPath + "/Skin/CPU.png")
        End Sub
#End Region

#Region "Initialize Graphics"
        ''' <summary>
        ''' Starts the timer that draws the trace.
        ''' </summary>
        Protected Sub InitializeGraphics()
            MyTimer()
        End Sub
#End Region

#Region "My Timer"
        Protected Sub MyTimer()

            Timr = New Timer()
            ' The interval is 100 ms, so 10 segments are drawn per second for each series.
            Timr.Interval = 100
            AddHandler Timr.Tick, AddressOf TimerOnTick
            Timr.Start()
        End Sub
#End Region

#Region "Timer On Tick"
        Protected Sub TimerOnTick(ByVal obj As Object, ByVal e As EventArgs) ' Timer Timr
            ' Lets queued window messages, including paints, run before this tick draws.
            My.Application.DoEvents()
            gUsage.SmoothingMode = SmoothingMode.HighQuality
            gUsage.PixelOffsetMode = PixelOffsetMode.HighQuality
            ' The values are used directly as pixel rows, so 0 is at the top and larger values are
            ' lower. Assigning a Double to an Integer rounds it; for example, 40.6 becomes row 41.
            endYmemory = iMemoryUsed
            endY = iCPUUsage
            ' Each segment runs 2 pixels leftward, from the previous sample at the current x to
            ' the new sample 2 pixels to its left. The first tick draws from x 315 to 313.
            gUsage.DrawLine(cpuPen, startX + GraphWidth, startY, startX + GraphWidth - 2, endY)
            gUsage.DrawLine(memoryPen, startXmemory + GraphWidth, startYmemory, startXmemory + GraphWidth - 2, endYmemory)
            startYmemory = endYmemory
            startXmemory -= 2
            startY = endY
            startX -= 2
            ' After n ticks startX is -2n, and 315 - 2n <= 0 first holds at n = 158, so a sweep
            ' lasts about 15.8 seconds. The y values are not reset, so the next sweep continues
            ' from the last sample.
            If startX + GraphWidth <= 0 Then
                gUsage.Clear(Me.BackColor)
                gUsage.DrawImage(imgFill, 0, 0)
                Me.BackgroundImage = imgFill
                startX = 0
                startXmemory = 0
            End If
            ' The bitmap is drawn straight onto the control with a temporary Graphics, outside
            ' OnPaint, and the Using block disposes that Graphics after the copy.
            If Not Me.IsDisposed Then
                Using screen As Graphics = Me.CreateGraphics
                    screen.DrawImage(usageBit, 0, 0)
                End Using
            End If
        End Sub
#End Region

#End Region

    End Class
End Namespace
