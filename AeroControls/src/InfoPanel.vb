Imports System.Drawing.Drawing2D
Imports System.ComponentModel


<DesignerCategory("Code")>
Public Class InfoPanel
    Inherits Panel

    Public Sub New()
        ' Docks at the bottom by default so the panel sits as a footer.
        Me.Dock = DockStyle.Bottom
        Me.BackColor = Color.FromArgb(241, 245, 251)
    End Sub

    ''' <summary>
    ''' Four one-pixel rows at the top, darkest at y = 0, fade the upper border into the
    ''' background colour.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        e.Graphics.Clear(Me.BackColor)
        Using pen0 As New Pen(Color.FromArgb(204, 217, 234)), pen1 As New Pen(Color.FromArgb(217, 227, 240)),
              pen2 As New Pen(Color.FromArgb(232, 238, 247)), pen3 As New Pen(Color.FromArgb(237, 242, 249))
            e.Graphics.DrawLine(pen0, New Point(0, 0), New Point(Me.Width, 0))
            e.Graphics.DrawLine(pen1, New Point(0, 1), New Point(Me.Width, 1))
            e.Graphics.DrawLine(pen2, New Point(0, 2), New Point(Me.Width, 2))
            e.Graphics.DrawLine(pen3, New Point(0, 3), New Point(Me.Width, 3))
        End Using
    End Sub

End Class
