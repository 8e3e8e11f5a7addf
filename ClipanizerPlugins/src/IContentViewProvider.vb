' Lets a plugin return the content views it offers for a given clip.
Imports Clipanizer.Clips

Public Interface IContentViewProvider

    Function GetContentViews(ByVal clip As IClip) As List(Of IContentView)

End Interface
