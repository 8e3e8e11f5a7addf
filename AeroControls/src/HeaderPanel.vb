' Top-docked header strip that paints a large green caption, a smaller description line beneath
' it, and a bottom border whose ends fade to white. Everything is drawn in OnPaint from the
' current Width and Height, and every resize invalidates the panel so that layout is recomputed.
Imports System.Drawing.Drawing2D

<System.ComponentModel.DefaultProperty("Caption")> Public Class HeaderPanel
    Inherits Panel

#Region "Properties"

    ' Properties
    <System.ComponentModel.Category("CaptionPanel"), System.ComponentModel.Browsable(True), System.ComponentModel.Description("The green caption inside the panel."), System.ComponentModel.DefaultValue("Bibliothek")> _
    Public Property Caption As String

    <System.ComponentModel.Category("CaptionPanel"), System.ComponentModel.Browsable(True), System.ComponentModel.Description("The describing text under the caption."), System.ComponentModel.DefaultValue("Öffnen Sie eine Bibliothek, um Ihre Dateien anzuzeigen und sie nach Ordner, Datum und")> _
    Public Property Description As String
#End Region

#Region "Constructors"


    ''' <summary>
    ''' These values match the DefaultValue attributes. A height of 56 fits the caption band (y 4 to
    ''' 29), the description band (y 30 to 48) and the border row at y 55.
    ''' </summary>
    Public Sub New()

        Me.Caption = "Bibliothek"
        Me.Description = "Öffnen Sie eine Bibliothek, um Ihre Dateien anzuzeigen und sie nach Ordner, Datum und"
        Me.Height = 56
        Me.Font = New Font("Segoe UI", 9.0F)
        Me.Dock = DockStyle.Top

    End Sub

#End Region

#Region "Methods"

    ' Whenever the header panel resizes
    Private Sub resize_changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Text widths and border endpoints depend on Width, so the whole panel is repainted on
        ' each resize.
        Me.Invalidate()

    End Sub

    ' to draw the text and bottom border
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

        Using captionFont As New Font(Font.FontFamily, 14)
            ' EndEllipsis truncates text that overflows its band, NoPrefix keeps ampersands
            ' literal, and the transparent back color leaves the panel background showing through.
            TextRenderer.DrawText(e.Graphics, Caption, captionFont, New Rectangle(13, 4, (Me.Width - 31), 25), Color.FromArgb(0, 110, 57), Color.Transparent, TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
        End Using

        Using descriptionFont As New Font(Font.FontFamily, 9)
            TextRenderer.DrawText(e.Graphics, Description, descriptionFont, New Rectangle(15, 30, (Me.Width - 33), 18), Color.FromArgb(90, 103, 121), Color.Transparent, TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
        End Using

        Using borderPen As New Pen(Color.FromArgb(214, 229, 245))
            e.Graphics.DrawLine(borderPen, New Point(23, (Me.Height - 1)), New Point((Me.Width - 23), (Me.Height - 1)))
        End Using

        ' Angle 0 makes the gradient horizontal. It fades from white at x 6 into the border color,
        ' overlapping the solid line that begins at x 23.
        Using LGB As New LinearGradientBrush(New Rectangle(6, Me.Height - 1, 20, 1), Color.White, Color.FromArgb(214, 229, 245), 0)
            e.Graphics.FillRectangle(LGB, New Rectangle(6, Me.Height - 1, 20, 1))
        End Using
        Using lgb2 As New LinearGradientBrush(New Rectangle((Me.Width - 27), Me.Height - 1, 20, 1), Color.FromArgb(214, 229, 245), Color.White, 0)
            e.Graphics.FillRectangle(lgb2, New Rectangle((Me.Width - 26), Me.Height - 1, 19, 1))
        End Using
    End Sub

#End Region

End Class
