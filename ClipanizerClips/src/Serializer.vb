Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Public Interface IClipFile
    ''' <summary>
    ''' The extended information that the clip type stored with the clip.
    ''' </summary>
    ReadOnly Property CustomFields As Dictionary(Of String, Object)
End Interface

''' <summary>
''' What a clip file holds: the clip info, the copy's data (format name to value) and the custom
''' fields.
''' </summary>
<Serializable()> _
Public Class ClipFile
    Implements IClipFile

    Public Property ClipInfo As UnknownClipInfo
    Public Property Data As New Dictionary(Of String, Object)
    Public Property CustomFields As New Dictionary(Of String, Object) Implements IClipFile.CustomFields
End Class

Public Module Serializer

    Public Function LoadClipFile(ByVal Path As String) As IClipFile
        Using stream As FileStream = File.OpenRead(Path)
            Return DirectCast(New BinaryFormatter().Deserialize(stream), ClipFile)
        End Using
    End Function

    ''' <summary>
    ''' Stores a clip: its info, every format of Data (streams as their bytes) and the custom
    ''' fields.
    ''' </summary>
    Public Sub SaveClipFile(ByVal Path As String, ByVal ClipInfo As UnknownClipInfo, ByVal Data As IDataObject, ByVal CustomFields As Dictionary(Of String, Object))
        Dim clipfile As New ClipFile With {.ClipInfo = ClipInfo}
        If CustomFields IsNot Nothing Then clipfile.CustomFields = CustomFields
        For Each format As String In Data.GetFormats(False)
            Dim value As Object = Data.GetData(format, False)
            If TypeOf value Is MemoryStream Then value = DirectCast(value, MemoryStream).ToArray()
            clipfile.Data(format) = value
        Next
        Using stream As FileStream = File.Create(Path)
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, clipfile)
        End Using
    End Sub

End Module
