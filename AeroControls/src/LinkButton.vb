Imports System.Drawing.Drawing2D
Imports System.ComponentModel

<DesignerCategory("Code")>
Friend NotInheritable Class LinkButton
    Inherits Control

    Private _description As String
    Private _image As Image
    Private _isMouseInControl As Boolean
    Private WithEvents _link As Label

    Public Sub New()
        DoubleBuffered = True
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        ' The label is created while Width still has its default, so OnResize has to recompute
        ' its width.
        initializeLinkLabel()
    End Sub

    ''' <summary>
    ''' Clicks on the inner label are forwarded, so the whole control raises one Click event.
    ''' </summary>
    Private Sub _link_Click(sender As Object, e As EventArgs)
        OnClick(e)
    End Sub

    ''' <summary>
    ''' Moving onto the label fires MouseLeave on this control, so the label sets the hover flag
    ''' again to keep the highlight.
    ''' </summary>
    Private Sub _link_MouseEnter(sender As Object, e As EventArgs)
        _isMouseInControl = True
        Invalidate()
    End Sub

    Private Sub _link_MouseLeave(sender As Object, e As EventArgs)
        _isMouseInControl = False
        Invalidate()
    End Sub

    Private Sub initializeLinkLabel()
        _link = New Label With {.Location = New Point(6, 6), .BackColor = Color.Transparent, .AutoEllipsis = True}
        _link.Height = 14
        ' Leaves a 6 px margin on each side.
        _link.Width = Width - 12
        AddHandler _link.MouseEnter, AddressOf _link_MouseEnter
        AddHandler _link.MouseLeave, AddressOf _link_MouseLeave
        AddHandler _link.Click, AddressOf _link_Click
        Controls.Add(_link)
    End Sub

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        _isMouseInControl = True
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        _isMouseInControl = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        e.Graphics.Clear(BackColor)
        Dim textLeft, textTop As Integer
        Dim textRect As Rectangle

        If _isMouseInControl Then
            ' The hover background is painted first, so the image and text draw on top of it.
            Using path As GraphicsPath = GraphicUtils.RoundRect(0, 0, ClientRectangle.Width, ClientRectangle.Height, 4, 1)
                Dim brush As New LinearGradientBrush(New Rectangle(0, 0, 1, ClientRectangle.Height), Color.FromArgb(250, 251, 253), Color.FromArgb(235, 243, 253), 90.0F)
                Dim borderPen As New Pen(Color.FromArgb(184, 214, 251))
                e.Graphics.FillPath(brush, path)
                e.Graphics.DrawPath(borderPen, path)
                brush.Dispose()
                borderPen.Dispose()
            End Using
        End If

        If _image IsNot Nothing Then
            If Enabled Then
                e.Graphics.DrawImageUnscaled(_image, 6, 6)
            Else
                ' If DrawImageDisabled throws for an image, a black-and-white copy is drawn
                ' instead.
                Try
                    ControlPaint.DrawImageDisabled(e.Graphics, _image, 6, 6, BackColor)
                Catch ex As Exception
                    e.Graphics.DrawImageUnscaled(GraphicUtils.ConvertBlackAndWhite(_image), 6, 6)
                End Try
            End If
        End If

        ' With a 32 px image the description starts at 6 + 32 + 7 = 45, while the link sits at
        ' 44.
        textLeft = If(_image Is Nothing, 6, 6 + _image.Width + 7)
        ' The description starts below the 14 px link row: 14 + 8 = 22.
        textTop = _link.Height + 8
        textRect = New Rectangle(New Point(textLeft, textTop), New Size(Width - textLeft - 6, Height - textTop))
        TextRenderer.DrawText(e.Graphics, _description, Font, textRect, SystemColors.ControlDark, TextFormatFlags.WordBreak)
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        Invalidate()
        _link.Width = Width - _link.Left - 6
    End Sub

    Public Property Description As String
        Get
            Return _description
        End Get
        Set(value As String)
            _description = value
            Invalidate()
        End Set
    End Property

    Public Property Image As Image
        Get
            Return _image
        End Get
        Set(value As Image)
            _image = value
            ' Moves the link to the right of the image, or back to the left margin when there
            ' is no image.
            _link.Location = If(_image IsNot Nothing, New Point(6 + _image.Width + 6, 6), New Point(6, 6))
            ' The link ends 6 px before the right edge wherever it starts, so its ellipsis shows.
            _link.Width = Width - _link.Left - 6
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The text is held by the inner label, and base Text is not used.
    ''' </summary>
    Public Overrides Property Text As String
        Get
            Return _link.Text
        End Get
        Set(value As String)
            _link.Text = value
            Invalidate()
        End Set
    End Property

End Class
