Imports System.ComponentModel
Imports System.Drawing.Drawing2D

<DefaultProperty("Text"), DesignerCategory("Code")>
Public Class SeperatorLabel
    Inherits Label

    ''' <summary>
    ''' Default grey for the separator line.
    ''' </summary>
    Private _sepCol As Color = Color.FromArgb(204, 204, 204)

    Public Sub New()
        TextAlign = ContentAlignment.MiddleLeft
        Me.Font = New Font("Segoe UI", 9.0F)
    End Sub

    <DefaultValue("204; 204; 204"), Category("Seperator")>
    Public Property SeperatorColor As Color
        Get
            Return _sepCol
        End Get
        Set(value As Color)
            _sepCol = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' AutoSize is always False because the line is drawn out to the full control width.
    ''' </summary>
    <Browsable(False)>
    Public Overrides Property AutoSize As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            MyBase.AutoSize = False
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim textSize As SizeF = e.Graphics.MeasureString(Text, Me.Font)
        ' The line starts 5 px after the measured text at half the height. For example, Height
        ' 20 gives y = 10, and CInt rounds 10.5 to 10.
        Using linePen As New Pen(SeperatorColor)
            e.Graphics.DrawLine(linePen, New Point(CInt(textSize.Width) + 5, CInt(Me.Height / 2)), New Point(Me.Width, CInt(Me.Height / 2)))
        End Using
    End Sub

End Class
