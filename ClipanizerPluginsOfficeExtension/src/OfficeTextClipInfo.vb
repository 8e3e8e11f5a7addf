''' <summary>
''' Serializable clip info that marks HTML clips as Office text and adds no members.
''' </summary>
<Serializable()> _
Public Class OfficeTextClipInfo
    Inherits Clips.HtmlClipInfo

End Class
