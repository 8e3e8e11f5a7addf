''' <summary>
''' Saves content to a path, exposing a default file name and extension.
''' </summary>
Public Interface IPreferredFileSaver

    Property Extension As String
    Property Filename As String

    Function SaveToFile(ByVal strPath As String) As Boolean

End Interface
