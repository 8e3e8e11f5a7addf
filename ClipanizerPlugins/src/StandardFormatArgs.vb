''' <summary>
''' Carries a CurrentProcess string into GetStandardFormats; it is Nothing until set.
''' </summary>
Public Class StandardFormatArgs

    Private _CurrentProcess As String
    Public Property CurrentProcess As String
        Get
            Return _CurrentProcess
        End Get
        Set(ByVal value As String)
            _CurrentProcess = value
        End Set
    End Property

End Class
