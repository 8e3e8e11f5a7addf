Imports System.IO

''' <summary>
''' Takes a program file's icons from its Win32 resources. The PE file is read here: each icon
''' group (RT_GROUP_ICON) becomes one icon holding all its images (RT_ICON), built as an .ico file
''' in memory.
''' </summary>
Public Class IconExtractor

    Private Const RT_ICON As Integer = 3
    Private Const RT_GROUP_ICON As Integer = 14

    Private _file As Byte()
    Private _sections As New List(Of Integer())
    Private _resources As Integer
    Private _icons As New List(Of Byte())

    ''' <summary>
    ''' Throws when the file is no PE file or holds no icons.
    ''' </summary>
    Public Sub New(ByVal Filename As String)
        _file = File.ReadAllBytes(Filename)
        Dim pe As Integer = Int32At(&H3C)
        If Int32At(pe) <> &H4550 Then Throw New BadImageFormatException("Not a program file: " & Filename)
        Dim optionalHeader As Integer = pe + 24
        ' PE32+ files have 16 more bytes before the data directories; the resources are the third.
        Dim resourceDirectory As Integer = optionalHeader + If(UInt16At(optionalHeader) = &H20B, 112, 96) + 2 * 8
        Dim sectionTable As Integer = optionalHeader + UInt16At(pe + 20)
        For i As Integer = 0 To UInt16At(pe + 6) - 1
            Dim section As Integer = sectionTable + i * 40
            ' Virtual address, virtual size and file offset of the section.
            _sections.Add({Int32At(section + 12), Math.Max(Int32At(section + 8), Int32At(section + 16)), Int32At(section + 20)})
        Next

        If Int32At(resourceDirectory) <> 0 Then
            _resources = FileOffset(Int32At(resourceDirectory))
            Dim images As New Dictionary(Of Integer, Byte())
            For Each image In ResourcesOfType(RT_ICON)
                images(image.Key) = image.Value
            Next
            For Each group In ResourcesOfType(RT_GROUP_ICON)
                _icons.Add(ToIco(group.Value, images))
            Next
        End If
        If _icons.Count = 0 Then Throw New ArgumentException("The file holds no icons: " & Filename)
    End Sub

    ''' <summary>
    ''' The Index-th icon group of the file, with all its sizes.
    ''' </summary>
    Public Function GetIcon(ByVal Index As Integer) As Icon
        Return New Icon(New MemoryStream(_icons(Index)))
    End Function

    Public Shared Function Get16pxIcon(ByVal Icon As Icon) As Icon
        Return New Icon(Icon, 16, 16)
    End Function

    Public Shared Function Get32pxIcon(ByVal Icon As Icon) As Icon
        Return New Icon(Icon, 32, 32)
    End Function

    ''' <summary>
    ''' An .ico file from a group directory: the same header, each entry's image size and offset
    ''' in place of its resource ID, then the images.
    ''' </summary>
    Private Shared Function ToIco(ByVal Group As Byte(), ByVal Images As Dictionary(Of Integer, Byte())) As Byte()
        Dim count As Integer = BitConverter.ToUInt16(Group, 4)
        Dim entries As New List(Of Byte())
        Using ico As New MemoryStream, writer As New BinaryWriter(ico)
            writer.Write(Group, 0, 6)
            Dim offset As Integer = 6 + count * 16
            For i As Integer = 0 To count - 1
                Dim image As Byte() = Images(BitConverter.ToUInt16(Group, 6 + i * 14 + 12))
                ' Width, height, colour count, reserved, planes and bit count stay as they are.
                writer.Write(Group, 6 + i * 14, 8)
                writer.Write(image.Length)
                writer.Write(offset)
                offset += image.Length
                entries.Add(image)
            Next
            For Each image As Byte() In entries
                writer.Write(image)
            Next
            Return ico.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' The ID and data of each resource of the type, in its first language.
    ''' </summary>
    Private Function ResourcesOfType(ByVal Type As Integer) As List(Of KeyValuePair(Of Integer, Byte()))
        Dim found As New List(Of KeyValuePair(Of Integer, Byte()))
        For Each typeEntry In Entries(0).Where(Function(entry) entry.Key = Type)
            For Each nameEntry In Entries(typeEntry.Value)
                Dim dataEntry As Integer = _resources + Entries(nameEntry.Value)(0).Value
                Dim data(Int32At(dataEntry + 4) - 1) As Byte
                Array.Copy(_file, FileOffset(Int32At(dataEntry)), data, 0, data.Length)
                found.Add(New KeyValuePair(Of Integer, Byte())(nameEntry.Key, data))
            Next
        Next
        Return found
    End Function

    ''' <summary>
    ''' The entries of a resource directory: each one's ID and the offset, from the start of the
    ''' resources, of the directory or data entry it points to.
    ''' </summary>
    Private Function Entries(ByVal Directory As Integer) As List(Of KeyValuePair(Of Integer, Integer))
        Dim start As Integer = _resources + Directory
        Dim list As New List(Of KeyValuePair(Of Integer, Integer))
        For i As Integer = 0 To UInt16At(start + 12) + UInt16At(start + 14) - 1
            Dim entry As Integer = start + 16 + i * 8
            list.Add(New KeyValuePair(Of Integer, Integer)(Int32At(entry), Int32At(entry + 4) And &H7FFFFFFF))
        Next
        Return list
    End Function

    Private Function FileOffset(ByVal VirtualAddress As Integer) As Integer
        For Each section As Integer() In _sections
            If VirtualAddress >= section(0) AndAlso VirtualAddress < section(0) + section(1) Then
                Return VirtualAddress - section(0) + section(2)
            End If
        Next
        Throw New BadImageFormatException("Address outside every section: " & VirtualAddress)
    End Function

    Private Function Int32At(ByVal Offset As Integer) As Integer
        Return BitConverter.ToInt32(_file, Offset)
    End Function

    Private Function UInt16At(ByVal Offset As Integer) As Integer
        Return BitConverter.ToUInt16(_file, Offset)
    End Function

End Class
