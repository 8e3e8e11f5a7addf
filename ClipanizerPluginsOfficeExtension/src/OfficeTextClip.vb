''' <summary>
''' Clip for HTML text copied from an Office program.
''' </summary>
Public Class OfficeTextClip
    Inherits WordTextClip

    Sub New(filepath As IO.FileInfo, clipserver As Clips.IClipServer, clipinfo As OfficeTextClipInfo, extendedinfostream As System.IO.Stream)
        MyBase.New(filepath, clipserver, clipinfo, extendedinfostream, "Office Text", "Office-Text")
    End Sub

End Class
