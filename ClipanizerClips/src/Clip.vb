Imports System.IO

Public Interface IClip
    ReadOnly Property ClipInfo As UnknownClipInfo
    Function GetDataObject(ByVal ForClipboard As Boolean, ByVal Formats As List(Of String)) As DataObject
End Interface

''' <summary>
''' Handed to clips by the host.
''' </summary>
Public Interface IClipServer
End Interface

''' <summary>
''' A stored clip. Its data stays in the clip file at ClipFilePath and is read on each request.
''' </summary>
Public MustInherit Class Clip
    Implements IClip

    Private _ClipFilePath As FileInfo
    Private _ClipInfo As UnknownClipInfo

    Public Sub New(ByVal FilePath As FileInfo, ByVal ClipServer As IClipServer, ByVal ClipInfo As UnknownClipInfo, ByVal ExtendedInfoStream As Stream)
        Me.New(FilePath, ClipInfo, ExtendedInfoStream)
    End Sub

    Public Sub New(ByVal FilePath As FileInfo, ByVal ClipInfo As UnknownClipInfo, ByVal ExtendedInfoStream As Stream)
        _ClipFilePath = FilePath
        _ClipInfo = ClipInfo
    End Sub

    Public ReadOnly Property ClipFilePath As FileInfo
        Get
            Return _ClipFilePath
        End Get
    End Property

    Public ReadOnly Property ClipInfo As UnknownClipInfo Implements IClip.ClipInfo
        Get
            Return _ClipInfo
        End Get
    End Property

    Public MustOverride Function GetDescription() As String
    Public MustOverride Function GetDetails() As Dictionary(Of String, String)
    Public MustOverride Function GetIcon16() As Image
    Public MustOverride Function GetIcon32(Optional ByVal ThumbnailIfAvailable As Boolean = False) As Image
    Public MustOverride Function GetTitle() As String

    ''' <summary>
    ''' The stored data of the clip: every format when Formats is Nothing, else only the listed
    ''' ones. With ForClipboard the data is placed on the clipboard too.
    ''' </summary>
    Public Function GetDataObject(ByVal ForClipboard As Boolean, ByVal Formats As List(Of String)) As DataObject Implements IClip.GetDataObject
        Dim data As New DataObject
        For Each stored As KeyValuePair(Of String, Object) In DirectCast(Serializer.LoadClipFile(ClipFilePath.FullName), ClipFile).Data
            If Formats Is Nothing OrElse Formats.Contains(stored.Key) Then
                ' Streams are stored as their bytes, so each request gets a stream of its own.
                If TypeOf stored.Value Is Byte() Then
                    data.SetData(stored.Key, New MemoryStream(DirectCast(stored.Value, Byte())))
                Else
                    data.SetData(stored.Key, stored.Value)
                End If
            End If
        Next
        If ForClipboard Then Clipboard.SetDataObject(data, True)
        Return data
    End Function

End Class
