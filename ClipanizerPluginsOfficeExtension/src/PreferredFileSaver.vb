' Writes one clip to a file in whichever StandardOfficeFormats value the caller sets on format
' before calling SaveToFile. The png and gif cases read the PNG or GIF stream from the data
' object, and bmp takes the clip's IImageContainer image; each is re-encoded to the target format.
' The html and text cases write strings through a StreamWriter on a file that is created or
' overwritten. Extension and Filename are plain properties that the saver itself never reads.
Imports Clipanizer.Clips

Public Class PreferredFileSaver
    Implements IPreferredFileSaver

    Public Sub New(clip As IClip)
        _Clip = clip
    End Sub

    Private _Clip As IClip
    ' No format until one is set, so a saver that was given none writes nothing.
    Private _format As StandardOfficeFormats = CType(-1, StandardOfficeFormats)

    Public Property format As StandardOfficeFormats
        Get
            Return _format
        End Get
        Set(value As StandardOfficeFormats)
            _format = value
        End Set
    End Property

    Public Function SaveToFile(strPath As String) As Boolean Implements IPreferredFileSaver.SaveToFile
        ' Exceptions from reading data or writing the file are not caught here, so the caller sees
        ' them rather than False.
        Select Case format
            Case StandardOfficeFormats.png
                ' The Using order disposes the image before its source stream, which
                ' Image.FromStream needs open until Save has finished.
                Using s As IO.Stream = _Clip.GetDataObject(False, Nothing).GetData("PNG"), i As Image = Image.FromStream(s)
                    i.Save(strPath, Imaging.ImageFormat.Png)
                End Using
                Return True
            Case StandardOfficeFormats.gif
                Using s As IO.Stream = _Clip.GetDataObject(False, Nothing).GetData("GIF"), i As Image = Image.FromStream(s)
                    i.Save(strPath, Imaging.ImageFormat.Gif)
                End Using
                Return True
            Case StandardOfficeFormats.bmp
                ' The clip must implement IImageContainer. Its image is written as BMP whatever
                ' format it was read from.
                Dim c As Clips.IImageContainer = _Clip
                Using i As Image = c.GetImage
                    i.Save(strPath, Imaging.ImageFormat.Bmp)
                End Using
                Return True

            Case StandardOfficeFormats.html
                Using fs As New IO.FileStream(strPath, IO.FileMode.Create), sw As New IO.StreamWriter(fs)
                    ' The clip must implement IHtmlContainer. Its trimmed encoded HTML is written
                    ' in the StreamWriter's default UTF-8 encoding.
                    Dim c As Clips.IHtmlContainer = _Clip
                    sw.Write(c.GetEncodedHtml(True))
                End Using
                Return True

            Case StandardOfficeFormats.text
                Using fs As New IO.FileStream(strPath, IO.FileMode.Create), sw As New IO.StreamWriter(fs)
                    sw.Write(_Clip.GetDataObject(False, Nothing).GetText)
                End Using
                Return True
        End Select
        Return False
    End Function
    Public Property Extension As String Implements IPreferredFileSaver.Extension
    Public Property Filename As String Implements IPreferredFileSaver.Filename

End Class
