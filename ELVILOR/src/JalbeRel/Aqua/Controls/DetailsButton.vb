Imports System.Drawing

Namespace JalbeRel.Aqua.Controls

    ''' <summary>
    ''' A skinned tile: nImage, hImage or dImage (normal, hover, pressed) fills it,
    ''' BackgroundImage is its icon, and Text, DetailsText and StatusText stand beside the icon.
    ''' </summary>
    Public Class DetailsButton
        Inherits System.Windows.Forms.Button

#Region "Frm Vars"
        Protected Pressing As Boolean = False
        Protected mousePressed As Boolean
        Protected mouseOver As Boolean
        Protected rcIcon As Rectangle
#End Region

#Region "Frm Props"

        ''' <summary>
        ''' A pressed tile keeps the dImage look until Press is cleared and the tile refreshed.
        ''' </summary>
        Public Property Press() As Object
            Get
                Return Pressing
            End Get
            Set(ByVal value As Object)
                Pressing = CBool(value)
            End Set
        End Property

        Public Property DetailsText As String
        Public Property StatusText As String
        Public Property DetailsTextColor As Color = Color.Black
        Public Property StatusTextColor As Color = Color.Black
        Public Property nImage As Image
        Public Property hImage As Image
        Public Property dImage As Image

        ''' <summary>
        ''' "Top" sets the texts from the top edge; any other value centres them vertically.
        ''' </summary>
        Public Property AllArrangement As String = "Top"

#End Region

#Region "Frm Overrides"

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            ' BackgroundImage is the icon, drawn once in OnPaint rather than tiled here.
            e.Graphics.Clear(BackColor)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            DrawButton(g)
            DrawText(g)
        End Sub

        Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
            MyBase.OnMouseEnter(e)
            mouseOver = True
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            mouseOver = False
            mousePressed = False
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Left Then
                mousePressed = True
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            mousePressed = False
            Invalidate()
        End Sub

#End Region

#Region "Frm Custom"

        Protected Sub DrawButton(ByVal g As Graphics)
            Dim img As Image = nImage
            If Pressing Or mousePressed Then
                img = dImage
            ElseIf mouseOver Then
                img = hImage
            End If
            If img IsNot Nothing Then g.DrawImage(img, ClientRectangle)

            ' The icon is a square at the top left, at most 64 px.
            Dim side As Integer = Math.Min(64, Me.Height - 20)
            rcIcon = New Rectangle(10, 10, side, side)
            If BackgroundImage IsNot Nothing Then g.DrawImage(BackgroundImage, rcIcon)
        End Sub

        Protected Sub DrawText(ByVal g As Graphics)
            Dim x As Integer = rcIcon.Right + 10
            Dim w As Integer = Me.Width - x - 5
            Dim fntSmall As New Font(Font.FontFamily, Font.Size * 0.6F)
            Dim hTitle As Single = g.MeasureString(Text, Font, w).Height
            Dim hDetails As Single = g.MeasureString(DetailsText, fntSmall, w).Height
            Dim hStatus As Single = g.MeasureString(StatusText, fntSmall, w).Height
            Dim y As Single = 10
            If AllArrangement <> "Top" Then y = (Me.Height - hTitle - hDetails - hStatus) / 2

            Dim brsh As New SolidBrush(ForeColor)
            g.DrawString(Text, Font, brsh, New RectangleF(x, y, w, hTitle))
            brsh.Color = DetailsTextColor
            g.DrawString(DetailsText, fntSmall, brsh, New RectangleF(x, y + hTitle, w, hDetails))
            brsh.Color = StatusTextColor
            g.DrawString(StatusText, fntSmall, brsh, New RectangleF(x, y + hTitle + hDetails, w, hStatus))
            brsh.Dispose()
            fntSmall.Dispose()
        End Sub

#End Region

    End Class

End Namespace
