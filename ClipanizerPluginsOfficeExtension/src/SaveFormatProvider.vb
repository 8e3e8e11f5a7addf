' Picks the default file type for saving a clip captured from an Office application.
' IsPreferredFileAvailable accepts the same four clip types that GetPreferredFileSaver serves.
' GetPreferredFileSaver overwrites the saver's extension and format in sequence, so later checks
' win: HTML over text, and text over image.
Imports Clipanizer.Plugins
Imports Clipanizer.Clips

''' <summary>
''' Format tags set on the saver, each next to a matching file extension.
''' </summary>
Public Enum StandardOfficeFormats
    html
    csv
    png
    gif
    bmp
    text
End Enum

Public Class SaveFormatProvider
    Implements ISaveFormatProvider

    ''' <summary>
    ''' True for exactly the clip types that get a saver rather than Nothing from
    ''' GetPreferredFileSaver.
    ''' </summary>
    Public Function IsPreferredFileAvailable(ByVal clip As Clips.IClip) As Boolean Implements ISaveFormatProvider.IsPreferredFileAvailable
        If TypeOf clip Is OfficeObjectClip Then
            Return True
        ElseIf TypeOf clip Is OfficeTextClip Then
            Return True
        ElseIf TypeOf clip Is WordTextClip Then
            Return True
        ElseIf TypeOf clip Is ExcelTextClip Then
            Return True
        End If

        Return False
    End Function

    Public Function GetPreferredFileSaver(ByVal clip As Clips.IClip) As IPreferredFileSaver Implements ISaveFormatProvider.GetPreferredFileSaver
        Dim preferredFileSaver As New PreferredFileSaver(clip)

        ' AndAlso means the cast only runs for OfficeObjectClip; images prefer PNG, then GIF, then
        ' Bitmap.
        If TypeOf clip Is OfficeObjectClip AndAlso CType(clip, IImageContainer).HasImage Then
            If clip.ClipInfo.Formats.Contains("PNG") Then
                preferredFileSaver.extension = "png"
                preferredFileSaver.format = StandardOfficeFormats.png
            ElseIf clip.ClipInfo.Formats.Contains("GIF") Then
                preferredFileSaver.extension = "gif"
                preferredFileSaver.format = StandardOfficeFormats.gif
            ElseIf clip.ClipInfo.Formats.Contains("Bitmap") Then
                preferredFileSaver.extension = "bmp"
                preferredFileSaver.format = StandardOfficeFormats.bmp
            End If
        End If

        ' Overwrites the image choice: an object clip offering both PNG and Text is saved as txt.
        If TypeOf clip Is OfficeObjectClip OrElse TypeOf clip Is OfficeTextClip OrElse TypeOf clip Is WordTextClip OrElse TypeOf clip Is ExcelTextClip Then
            If clip.ClipInfo.Formats.Contains("Text") Then
                preferredFileSaver.extension = "txt"
                preferredFileSaver.format = StandardOfficeFormats.text
            End If

            ' Only non-object clips with encoded HTML get html, which replaces a txt choice made
            ' just above.
            If TypeOf clip Is IHtmlContainer AndAlso CType(clip, IHtmlContainer).HasEncodedHtml AndAlso Not TypeOf clip Is OfficeObjectClip Then
                preferredFileSaver.extension = "html"
                preferredFileSaver.format = StandardOfficeFormats.html
            End If

            Return preferredFileSaver
        End If

        ' Other clip types get no saver.
        Return Nothing
    End Function

    Public Function GetSaveFormats(ByVal clip As Clips.IClip) As System.Collections.Generic.List(Of ISaveFormat) Implements ISaveFormatProvider.GetSaveFormats
        Return Nothing
    End Function
End Class
