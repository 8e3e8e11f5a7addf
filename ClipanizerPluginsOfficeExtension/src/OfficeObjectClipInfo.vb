''' <summary>
''' Serializable because it is persisted with the clip. Its type alone routes the clip to
''' OfficeObjectClipTypeProvider.
''' </summary>
<Serializable()> _
Public Class OfficeObjectClipInfo
    Inherits Clips.UnknownClipInfo

End Class
