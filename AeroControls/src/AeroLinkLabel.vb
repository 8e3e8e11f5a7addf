' Label that behaves as a hyperlink: while IsLink is on, the mouse enter, leave and drag-move
' handlers keep a hover flag, and each paint picks a font style and colour from that flag before
' the base label draws the text. A left click hands Command to Process.Start, or the Text when
' Command is empty. The cursor message is answered with the hand cursor through the two user32
' imports. The Font override remembers the first font assigned, and painting goes back to that
' font's style whenever the link is not hovered or hover underlining is off.
Imports System.Runtime.InteropServices
Imports System.ComponentModel

<DesignerCategory("Code")> _
Public Class AeroLinkLabel
    Inherits Label

#Region "DLL imports"
    Private Declare Function LoadCursor Lib "user32.dll" (ByVal hInstance As Integer, ByVal lpCursorName As Integer) As Integer
    Private Declare Function SetCursor Lib "user32.dll" (ByVal hCursor As Integer) As Integer

#End Region

#Region "Declarations"
    ''' <summary>
    ''' Only the mouse handlers set this, and only while IsLink is on; OnPaint reads it to choose
    ''' the hover look. Turning IsLink off while hovered leaves it set, but painting ignores it
    ''' then.
    ''' </summary>
    Private isHovered As Boolean = False
#End Region

#Region "Properties"

    Private _isLink As Boolean = True
    <CategoryAttribute("Link"), DefaultValueAttribute(True)> _
    Public Property IsLink() As Boolean
        Get
            Return Me._isLink
        End Get
        Set(ByVal value As Boolean)
            Me._isLink = value
            ' Invalidate makes OnPaint run again, so a switch between link and non-link colours
            ' shows at once; the colour and underline setters below only take effect at the next
            ' repaint.
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' OnPaint uses this colour in place of the link colours whenever IsLink is off.
    ''' </summary>
    Private _NonLinkForeColor As Color = Color.Black
    <CategoryAttribute("Link")> _
    Public Property NonLinkForeColor() As Color
        Get
            Return Me._NonLinkForeColor
        End Get

        Set(ByVal value As Color)

            Me._NonLinkForeColor = value
        End Set
    End Property

    Private _LinkForeColor As Color = SystemColors.HotTrack
    <CategoryAttribute("Link")> _
    Public Property LinkForeColor() As Color
        Get
            Return Me._LinkForeColor
        End Get

        Set(ByVal value As Color)

            Me._LinkForeColor = value
        End Set
    End Property

    Private _LinkHoverColor As Color = Color.FromArgb(51, 153, 255)
    <CategoryAttribute("Link")> _
    Public Property LinkHoverColor() As Color
        Get
            Return Me._LinkHoverColor
        End Get

        Set(ByVal value As Color)

            Me._LinkHoverColor = value
        End Set
    End Property

    ''' <summary>
    ''' When off, hovering keeps the remembered font style and only the colour changes.
    ''' </summary>
    Private _LinkHoverUnderline As Boolean = True
    <CategoryAttribute("Link"), System.ComponentModel.DefaultValue(True)> _
     Public Property LinkHoverUnderline() As Boolean
        Get
            Return Me._LinkHoverUnderline
        End Get

        Set(ByVal value As Boolean)
            Me._LinkHoverUnderline = value
        End Set
    End Property

    ''' <summary>
    ''' Checked together with IsLink on a left click; turning it off keeps the link look and hover
    ''' but starts nothing.
    ''' </summary>
    Private _NavigateOnClick As Boolean = True
    <CategoryAttribute("Link"), System.ComponentModel.DefaultValue(True)> _
    Public Property NavigateOnClick() As Boolean
        Get
            Return Me._NavigateOnClick
        End Get

        Set(ByVal value As Boolean)

            Me._NavigateOnClick = value
        End Set
    End Property

    Private _Command As String
    <CategoryAttribute("Link")> _
    Public Property Command() As String
        Get
            Return Me._Command
        End Get

        Set(ByVal value As String)

            Me._Command = value
        End Set
    End Property

#End Region

    Sub New()
        ' This assignment goes through the overridden Font property, so this Segoe UI 9 font
        ' becomes the one remembered in _origfont, and its style is what painting restores later.
        Font = New Font("Segoe UI", 9.0!)
        ' Every paint overwrites ForeColor, so this value only shows until the first paint.
        ForeColor = SystemColors.HotTrack
        LinkHoverUnderline = True

        NavigateOnClick = True
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)

        If Not IsLink Then Return

        isHovered = True
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)

        If Not IsLink Then Return

        isHovered = False
        Invalidate()
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal mevent As MouseEventArgs)
        MyBase.OnMouseMove(mevent)

        If Not IsLink Then Return

        ' A button is held here, so the control keeps getting moves after the pointer leaves it,
        ' and hover is worked out from the client rectangle instead; the inner checks invalidate
        ' only when the flag actually flips.
        If mevent.Button <> Windows.Forms.MouseButtons.None Then

            If Not ClientRectangle.Contains(mevent.Location) Then
                If isHovered = True Then
                    isHovered = False
                    Invalidate()
                End If
            Else
                If isHovered = False Then
                    isHovered = True
                    Invalidate()
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)

        ' Other buttons still raise MouseClick through the base call above but start nothing.
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso NavigateOnClick AndAlso IsLink Then
            ' A String compared with Nothing equals the empty string, so an empty Command also
            ' falls back to Text. A string that names nothing the shell can start, such as plain
            ' caption words, leaves the click without effect.
            Try
                If Command <> Nothing Then
                    System.Diagnostics.Process.Start(Command)
                Else
                    System.Diagnostics.Process.Start(Text)
                End If
            Catch ex As Win32Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Holds the first font ever assigned and is never replaced, so later Font changes alter the
    ''' name and size but not the style that painting returns to.
    ''' </summary>
    Dim _origfont As Font
    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
            ' Mono repaints for any new Font object, so only a font that differs is handed on, as
            ' .NET itself does.
            If Not Equals(value, MyBase.Font) Then MyBase.Font = value
            If _origfont Is Nothing Then _origfont = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If IsLink Then
            If isHovered Then
                ' Example: with a Regular remembered style and LinkHoverUnderline on, hover gives
                ' an underlined font; with it off, hoverStyle stays Regular and only the colour
                ' turns to LinkHoverColor.
                Dim hoverStyle As FontStyle = If(LinkHoverUnderline, FontStyle.Underline, _origfont.Style)
                ' The style is compared first so that a new Font is built and assigned only when
                ' the style must change.
                If Font.Style <> hoverStyle Then Me.Font = New Font(Font.Name, Font.Size, hoverStyle)
                Me.ForeColor = LinkHoverColor
            Else
                If Font.Style <> _origfont.Style Then Me.Font = New Font(Font.Name, Font.Size, _origfont.Style)
                Me.ForeColor = LinkForeColor
            End If
        Else
            If Font.Style <> _origfont.Style Then Me.Font = New Font(Font.Name, Font.Size, _origfont.Style)
            Me.ForeColor = NonLinkForeColor
        End If
        MyBase.OnPaint(e)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' When this message is handled without calling the base, link labels show the hand cursor
        ' over their whole client area; non-links get the default handling.
        If IsLink AndAlso m.Msg = 32 Then  'Cursor Change Detected
            'Show the hand cursor
            SetCursor(LoadCursor(0, 32649))
            m.Result = IntPtr.Zero
        Else
            MyBase.WndProc(m)
        End If
    End Sub

End Class
