' Lets a plugin list save formats for a clip, and report whether a preferred file saver exists and
' return it.
Imports Clipanizer.Clips

Public Interface ISaveFormatProvider

    Function GetSaveFormats(ByVal clip As IClip) As List(Of ISaveFormat)
    Function IsPreferredFileAvailable(ByVal clip As IClip) As Boolean
    Function GetPreferredFileSaver(ByVal clip As IClip) As IPreferredFileSaver

End Interface
