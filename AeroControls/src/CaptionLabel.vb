''' <summary>
''' Label preset to 12-point Segoe UI in dark blue.
''' </summary>
Public Class CaptionLabel
    Inherits Label

    Sub New()
        Me.Font = New Font("Segoe UI", 12.0!)
        Me.ForeColor = Color.FromArgb(0, 51, 153)
    End Sub

End Class
