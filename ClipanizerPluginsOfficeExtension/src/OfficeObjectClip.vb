Imports System.Windows.Forms
Imports Clipanizer.Settings

''' <summary>
''' Clip for an object copied from an Office program. Its image is read from the stored data
''' object, and the title and icons come from the info.
''' </summary>
Public Class OfficeObjectClip
    Inherits Clips.Clip
    Implements Clips.IImageContainer

    Sub New(filepath As IO.FileInfo, clipserver As Clips.IClipServer, clipinfo As OfficeObjectClipInfo, extendedinfostream As System.IO.Stream)
        MyBase.New(filepath, clipserver, clipinfo, extendedinfostream)
        _Info = clipinfo
    End Sub

    Private _Info As OfficeObjectClipInfo

    ''' <summary>
    ''' The picture of a copy: its PNG, else its GIF, else its Bitmap; Nothing when it has none.
    ''' </summary>
    Friend Overloads Shared Function GetImage(ByVal Data As IDataObject) As Image
        If Data.GetDataPresent("PNG") Then
            Return Image.FromStream(Data.GetData("PNG"))
        ElseIf Data.GetDataPresent("GIF") Then
            Return Image.FromStream(Data.GetData("GIF"))
        End If
        Return Data.GetData(DataFormats.Bitmap)
    End Function

    Public Overrides Function GetDescription() As String
        Return _Info.Window
    End Function

    Public Overrides Function GetDetails() As System.Collections.Generic.Dictionary(Of String, String)
        Return Nothing
    End Function

    Public Overrides Function GetIcon16() As System.Drawing.Image
        If _Info.ApplicationIcon16 IsNot Nothing AndAlso _Info.ApplicationIcon32 IsNot Nothing Then
            Return _Info.ApplicationIcon16
        Else
            Return My.Resources.office16
        End If
    End Function

    Public Overrides Function GetIcon32(Optional ThumbnailIfAvailable As Boolean = False) As System.Drawing.Image
        If _Info.ApplicationIcon16 IsNot Nothing AndAlso _Info.ApplicationIcon32 IsNot Nothing Then
            Return _Info.ApplicationIcon32
        Else
            Return My.Resources.office32
        End If
    End Function

    Public Overrides Function GetTitle() As String
        If _Info.Title IsNot Nothing Then
            Return _Info.Title
        Else
            Return Utils.GetLangString("Office Object",
                                       "Office-Objekt")
        End If
    End Function

    Public Overrides Function ToString() As String
        Return Utils.GetLangString("Office Object",
                                   "Office-Objekt")
    End Function

    Public Overloads Function GetImage() As Image Implements Clips.IImageContainer.GetImage
        Return GetImage(GetDataObject(False, Nothing))
    End Function

    Public ReadOnly Property HasImage As Boolean Implements Clips.IImageContainer.HasImage
        Get
            Dim data As DataObject = GetDataObject(False, Nothing)
            Return data.GetDataPresent("PNG") OrElse data.GetDataPresent("GIF") OrElse data.GetDataPresent(DataFormats.Bitmap)
        End Get
    End Property
End Class
