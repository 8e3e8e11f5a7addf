Imports Clipanizer.Clips

''' <summary>
''' Saves one clip in the format set beforehand. A format not listed below returns False and
''' writes nothing.
''' </summary>
Public Class PreferredFileSaver
    Implements IPreferredFileSaver

    Public Sub New(clip As IClip)
        _Clip = clip
    End Sub

    Private _Clip As IClip
    Private _format As StandardOfficeFormats

    Public Property format As StandardOfficeFormats
        Get
            Return _format
        End Get
        Set(value As StandardOfficeFormats)
            _format = value
        End Set
    End Property

    Public Function SaveToFile(strPath As String) As Boolean Implements IPreferredFileSaver.SaveToFile
        Select Case format
            Case StandardOfficeFormats.png
                ' The clip's data object must hold a "PNG" stream, or a "GIF" stream in the
                ' next case.
                Dim i As Image = Image.FromStream(_Clip.GetDataObject(False, Nothing).GetData("PNG"))
                i.Save(strPath, Imaging.ImageFormat.Png)
                Return True
            Case StandardOfficeFormats.gif
                Dim i As Image = Image.FromStream(_Clip.GetDataObject(False, Nothing).GetData("GIF"))
                i.Save(strPath, Imaging.ImageFormat.Gif)
                Return True
            Case StandardOfficeFormats.bmp
                ' The clip must implement IImageContainer. Save gets no format argument, so
                ' the file format is not forced to BMP here.
                Dim c As Clips.IImageContainer = _Clip
                Dim i As Image = c.GetImage
                i.Save(strPath)
                Return True

            Case StandardOfficeFormats.html
                ' FileMode.Create overwrites any existing file at this path.
                Dim fs As New IO.FileStream(strPath, IO.FileMode.Create)
                Dim sw As New IO.StreamWriter(fs)
                Dim c As Clips.IHtmlContainer = _Clip
                ' Writes the trimmed encoded HTML, so the clip must implement IHtmlContainer.
                sw.Write(c.GetEncodedHtml(True))
                sw.Close()
                fs.Close()
                Return True

            Case StandardOfficeFormats.text
                Dim fs As New IO.FileStream(strPath, IO.FileMode.Create)
                Dim sw As New IO.StreamWriter(fs)
                sw.Write(_Clip.GetDataObject(False, Nothing).GetText)
                sw.Close()
                fs.Close()
                Return True
        End Select
        Return False
    End Function
    Public Property Extension As String Implements IPreferredFileSaver.Extension
    Public Property Filename As String Implements IPreferredFileSaver.Filename

End Class
