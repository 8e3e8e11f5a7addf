''' <summary>
''' Light grey panel docked at the bottom, 40 pixels high, with a darker one-pixel line drawn across
''' its top edge.
''' </summary>
Public Class BottomPanel
    Inherits Panel

    Sub New()
        Me.BackColor = Color.FromArgb(240, 240, 240)
        Me.Height = 40
        Me.Dock = DockStyle.Bottom
    End Sub

    Private Sub BottomPanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Using borderPen As New System.Drawing.Pen(Color.FromArgb(223, 223, 223))
            e.Graphics.DrawLine(borderPen, New Drawing.Point(0, 0), New Drawing.Point(Me.Width, 0))
        End Using
    End Sub
End Class
