''' <summary>
''' What the host knows of a copy. Serializable because it is stored in the clip file; plug-ins
''' inherit it for their own clip types.
''' </summary>
<Serializable()> _
Public Class UnknownClipInfo
    Public Property ApplicationProcess As String
    Public Property ApplicationProcessPath As String
    Public Property ApplicationDescription As String
    Public Property Window As String
    ''' <summary>
    ''' The names of the copy's clipboard formats.
    ''' </summary>
    Public Property Formats As String()
    Public Property Creator As String
    Public Property DateTime As Date
    Public Property Title As String
    Public Property Link As String
    Public Property ApplicationIcon16 As Image
    Public Property ApplicationIcon32 As Image
End Class

<Serializable()> _
Public Class HtmlClipInfo
    Inherits UnknownClipInfo

    Public Property PageTitle As String
    Public Property Url As String
End Class
