Imports System.IO

''' <summary>
''' A clip type: Identify tells whether a copy becomes a clip of this type, CreateClip reopens a
''' stored clip of it. Both return Nothing for what the provider does not take.
''' </summary>
Public Interface IClipTypeProvider
    Function CreateClip(ByVal CreateParams As CreateClipParams) As Clip
    Function Identify(ByVal Params As ClipTypeIdentifyParams) As ClipTypeIdentifyInfo
End Interface

Public Class ClipTypeIdentifyParams
    ''' <summary>
    ''' The copy.
    ''' </summary>
    Public Property Data As DataObject
    ''' <summary>
    ''' What the host knows of the copy.
    ''' </summary>
    Public Property ClipInfo As UnknownClipInfo
    ''' <summary>
    ''' The newest clip, or Nothing.
    ''' </summary>
    Public Property PreviousClip As Clip
    ''' <summary>
    ''' The copy's HTML Format text as the host decoded it (UTF-8).
    ''' </summary>
    Public Property EncodedHtml As String
End Class

''' <summary>
''' A provider's answer: the copy is ignored, repeats the previous clip, or becomes a new clip.
''' </summary>
Public Class ClipTypeIdentifyInfo

    Private _Ignore As Boolean
    Private _Duplicate As Boolean
    Private _ClipInfo As UnknownClipInfo
    Private _Title As String
    Private _ExtendedInfo As Dictionary(Of String, Object)
    Private _Data As DataObject

    Public Sub New(ByVal Ignore As Boolean, ByVal Duplicate As Boolean)
        _Ignore = Ignore
        _Duplicate = Duplicate
    End Sub

    ''' <summary>
    ''' A new clip. Data Nothing stores the copy as it came.
    ''' </summary>
    Public Sub New(ByVal ClipInfo As UnknownClipInfo, ByVal Title As String, ByVal ExtendedInfo As Dictionary(Of String, Object), ByVal Data As DataObject)
        _ClipInfo = ClipInfo
        _Title = Title
        _ExtendedInfo = ExtendedInfo
        _Data = Data
    End Sub

    Public ReadOnly Property Ignore As Boolean
        Get
            Return _Ignore
        End Get
    End Property

    Public ReadOnly Property Duplicate As Boolean
        Get
            Return _Duplicate
        End Get
    End Property

    Public ReadOnly Property ClipInfo As UnknownClipInfo
        Get
            Return _ClipInfo
        End Get
    End Property

    Public ReadOnly Property Title As String
        Get
            Return _Title
        End Get
    End Property

    Public ReadOnly Property ExtendedInfo As Dictionary(Of String, Object)
        Get
            Return _ExtendedInfo
        End Get
    End Property

    Public ReadOnly Property Data As DataObject
        Get
            Return _Data
        End Get
    End Property

End Class

Public Class CreateClipParams
    Public Property FilePath As FileInfo
    Public Property ClipServer As IClipServer
    Public Property ClipInfo As UnknownClipInfo
    Public Property ExtendedClipInfoStream As Stream
End Class
