''' <summary>
''' Clip for HTML text copied from EXCEL.
''' </summary>
Public Class ExcelTextClip
    Inherits WordTextClip

    Sub New(filepath As IO.FileInfo, clipserver As Clips.IClipServer, clipinfo As ExcelTextClipInfo, extendedinfostream As System.IO.Stream)
        MyBase.New(filepath, clipserver, clipinfo, extendedinfostream, "Excel Text", "Excel-Text")
    End Sub

End Class
