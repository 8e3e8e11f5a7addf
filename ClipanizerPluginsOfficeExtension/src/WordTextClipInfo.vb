''' <summary>
''' Serializable clip info that marks HTML clips as Word text and adds no members.
''' </summary>
<Serializable()> _
Public Class WordTextClipInfo
    Inherits Clips.HtmlClipInfo

End Class
