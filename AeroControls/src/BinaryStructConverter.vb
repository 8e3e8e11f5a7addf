Imports System.Runtime.InteropServices

Public NotInheritable Class BinaryStructConverter

    ''' <summary>
    ''' Only shared members; no instances can be created.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Converts a byte array to a structure of a specific type you provide
    ''' </summary>
    ''' <typeparam name="T">The type of structure to convert to</typeparam>
    ''' <param name="bytes">The byte array to convert</param>
    ''' <returns>Converted structure</returns>
    Public Shared Function FromByteArray(Of T As Structure)(ByVal bytes() As Byte) As T
        Dim ptr As IntPtr = IntPtr.Zero
        Try
            Dim size As Integer = Marshal.SizeOf(GetType(T))
            ptr = Marshal.AllocHGlobal(size)
            ' bytes must hold at least SizeOf(T) bytes or Copy throws; extra trailing bytes are
            ' ignored, and a Nothing array throws too.
            Marshal.Copy(bytes, 0, ptr, size)

            Return CType(Marshal.PtrToStructure(ptr, GetType(T)), T)
        Finally
            ' ptr stays Zero if allocation throws, so only memory actually allocated is freed.
            If ptr <> IntPtr.Zero Then Marshal.FreeHGlobal(ptr)
        End Try
    End Function

    ''' <summary>
    ''' Converts a structure of a specific type to a byte array
    ''' </summary>
    ''' <typeparam name="T">The type of structure to convert</typeparam>
    ''' <param name="obj">The object to convert to a byte array</param>
    ''' <returns>Converted byte array</returns>
    Public Shared Function ToByteArray(Of T As Structure)(ByVal obj As T) As Byte()
        Dim ptr As IntPtr = IntPtr.Zero
        Try

            Dim size As Integer = Marshal.SizeOf(GetType(T))
            ptr = Marshal.AllocHGlobal(size)

            ' False because the freshly allocated block holds no earlier structure whose
            ' references need releasing.
            Marshal.StructureToPtr(obj, ptr, False)
            ' Bounds run from 0 to size - 1; for a size of 8 this yields exactly 8 bytes.
            Dim b(size - 1) As Byte
            Marshal.Copy(ptr, b, 0, size)

            Return b
        Finally
            If ptr <> IntPtr.Zero Then Marshal.FreeHGlobal(ptr)
        End Try
    End Function

End Class
