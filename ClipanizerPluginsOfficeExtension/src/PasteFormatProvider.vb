' Tells the host which clipboard formats to offer when pasting a clip. GetPasteFormats lists one
' named choice, Office Object, and only for OfficeObjectClip. GetStandardFormats picks formats by
' the target process, giving text clips only HTML Format and object clips the full set. Returning
' Nothing means this provider has nothing to add for that clip.
Imports Clipanizer.Clips

Public Class PasteFormatProvider
    Implements IPasteFormatProvider

    Public Function GetPasteFormats(clip As IClip) As System.Collections.Generic.List(Of PasteDataFormats) Implements IPasteFormatProvider.GetPasteFormats
        If TypeOf clip Is OfficeObjectClip Then
            Dim formats = New List(Of String)
            formats.Add("Object Descriptor")
            formats.Add("MetaFilePict")
            formats.Add("Rich Text Format")
            formats.Add("Office Drawing Shape Format")
            formats.Add("Art::GVML ClipFormat")
            formats.Add("Embedded Object")

            ' The label is localized, and the format list goes with it as one paste choice.
            Dim b = New PasteDataFormats(Settings.Utils.GetLangString("Office Object",
                                                                 "Office-Objekt"),
                                             formats)
            Dim l = New List(Of PasteDataFormats)
            l.Add(b)
            Return l
        Else
            Return Nothing
        End If
    End Function

    Public Function GetStandardFormats(clip As IClip, e As StandardFormatArgs) As System.Collections.Generic.List(Of String) Implements IPasteFormatProvider.GetStandardFormats
        ' Target process names are compared exactly, in upper case. Example: a WordTextClip pasted
        ' into EXCEL gets just HTML Format.
        If e.CurrentProcess = "WINWORD" OrElse e.CurrentProcess = "EXCEL" OrElse e.CurrentProcess = "POWERPNT" OrElse e.CurrentProcess = "MSPUB" Then
            If TypeOf clip Is OfficeTextClip OrElse
                TypeOf clip Is WordTextClip OrElse
                TypeOf clip Is ExcelTextClip Then

                Dim formats = New List(Of String)
                formats.Add("HTML Format")
                Return formats
            End If
        End If


        ' MSPUB is not listed here, so an OfficeObjectClip pasted there gets Nothing from this
        ' provider.
        If e.CurrentProcess = "WINWORD" OrElse e.CurrentProcess = "EXCEL" OrElse e.CurrentProcess = "POWERPNT" Then

            If TypeOf clip Is OfficeObjectClip Then

                Dim formats = New List(Of String)
                formats.Add("HTML Format")
                formats.Add("Rich Text Format")
                formats.Add("Object Descriptor")
                formats.Add("MetaFilePict")
                formats.Add("Office Drawing Shape Format")
                formats.Add("Embedded Object")
                formats.Add("Art::GVML ClipFormat")
                Return formats

            End If
        End If

        Return Nothing
    End Function
End Class
