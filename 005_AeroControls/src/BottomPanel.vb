Public Class BottomPanel
    Inherits Panel

    Sub New()
        Me.BackColor = Color.FromArgb(240, 240, 240)
        Me.Height = 40
        Me.Dock = DockStyle.Bottom
    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim colour As New Drawing.Color()
        colour = Color.FromArgb(223, 223, 223)
        ' A one-pixel line along the top edge forms the border; the rest keeps BackColor.
        e.Graphics.DrawLine(New System.Drawing.Pen(colour), New Drawing.Point(0, 0), New Drawing.Point(Me.Width, 0))
    End Sub
End Class
