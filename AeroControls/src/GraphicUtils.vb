Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Friend NotInheritable Class GraphicUtils

    Private Sub New()
    End Sub

    ''' <summary>
    ''' A rectangle with rounded corners, inset so that a pen of borderWidth drawn along it stays
    ''' inside the area from (x, y) to (x + width - 1, y + height - 1).
    ''' </summary>
    Public Shared Function RoundRect(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal radius As Integer, ByVal borderWidth As Integer) As GraphicsPath
        Dim inset As Single = (borderWidth - 1) / 2.0F
        Dim left As Single = x + inset
        Dim top As Single = y + inset
        Dim right As Single = left + width - borderWidth
        Dim bottom As Single = top + height - borderWidth
        Dim diameter As Single = radius * 2

        Dim path As New GraphicsPath()
        path.AddArc(left, top, diameter, diameter, 180, 90)
        path.AddArc(right - diameter, top, diameter, diameter, 270, 90)
        path.AddArc(right - diameter, bottom - diameter, diameter, diameter, 0, 90)
        path.AddArc(left, bottom - diameter, diameter, diameter, 90, 90)
        path.CloseFigure()
        Return path
    End Function

    ''' <summary>
    ''' A grey copy of the image, each pixel weighted by its red, green and blue luminance.
    ''' </summary>
    Public Shared Function ConvertBlackAndWhite(ByVal image As Image) As Image
        Dim grey As New Bitmap(image.Width, image.Height)
        Dim matrix As New ColorMatrix(New Single()() { _
            New Single() {0.3F, 0.3F, 0.3F, 0, 0}, _
            New Single() {0.59F, 0.59F, 0.59F, 0, 0}, _
            New Single() {0.11F, 0.11F, 0.11F, 0, 0}, _
            New Single() {0, 0, 0, 1, 0}, _
            New Single() {0, 0, 0, 0, 1}})
        Using g As Graphics = Graphics.FromImage(grey), attributes As New ImageAttributes()
            attributes.SetColorMatrix(matrix)
            g.DrawImage(image, New Rectangle(0, 0, image.Width, image.Height), 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, attributes)
        End Using
        Return grey
    End Function

End Class
