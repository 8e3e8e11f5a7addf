' Lets a plugin list paste format groups for a clip, plus standard format names given a
' StandardFormatArgs.
Imports Clipanizer.Clips

Public Interface IPasteFormatProvider

    Function GetPasteFormats(ByVal clip As IClip) As List(Of PasteDataFormats)

    Function GetStandardFormats(ByVal clip As IClip, ByVal e As StandardFormatArgs) As List(Of String)

End Interface
