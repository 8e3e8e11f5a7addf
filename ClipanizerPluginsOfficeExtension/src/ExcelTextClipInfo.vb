''' <summary>
''' Serializable because it is persisted with the clip. Its type alone routes the clip to
''' ExcelTextClipTypeProvider.
''' </summary>
<Serializable()> _
Public Class ExcelTextClipInfo
    Inherits Clips.HtmlClipInfo

End Class
