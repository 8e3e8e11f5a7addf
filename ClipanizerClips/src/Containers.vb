Public Interface ITextContainer
    Function GetText() As String
    ReadOnly Property HasText As Boolean
End Interface

Public Interface ILinkContainer
    Function GetLink() As String
    ReadOnly Property HasLink As Boolean
End Interface

Public Interface IHtmlContainer
    Function GetEncodedHtml(ByVal Trim As Boolean) As String
    Function GetHtml(ByVal Trim As Boolean) As String
    Function GetHtmlTitle() As String
    Function GetHtmlUrl() As String
    ReadOnly Property HasEncodedHtml As Boolean
    ReadOnly Property HasHtml As Boolean
    ReadOnly Property HasHtmlTitle As Boolean
    ReadOnly Property HasHtmlUrl As Boolean
End Interface

Public Interface IImageContainer
    Function GetImage() As Image
    ReadOnly Property HasImage As Boolean
End Interface
