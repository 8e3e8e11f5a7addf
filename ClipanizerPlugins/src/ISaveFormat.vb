''' <summary>
''' A named save option with an extension that writes to a given path.
''' </summary>
Public Interface ISaveFormat

    Property Name As String
    Property Extension As String

    Function SaveToFile(ByVal strPath As String) As Boolean

End Interface
