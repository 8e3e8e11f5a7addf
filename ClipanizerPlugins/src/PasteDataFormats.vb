''' <summary>
''' Pairs a display name with a list of format strings, as returned by IPasteFormatProvider. The
''' list is stored by reference, so a caller that keeps and changes it changes what Formats returns.
''' </summary>
Public Class PasteDataFormats

    Sub New(ByVal name As String, ByVal formats As List(Of String))
        _name = name
        _formats = formats
    End Sub

    Private _name As String
    Public ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property

    Private _formats As List(Of String)
    Public ReadOnly Property Formats As List(Of String)
        Get
            Return _formats
        End Get
    End Property

End Class
