' Unpacks a zip archive into a destination folder using SharpZipLib's ZipInputStream. UnpackData
' reads the entries in order and resolves each target path through GetEntryPath. It creates any
' folder named before the last "/" and copies the entry's bytes into a new file. GetEntryPath
' refuses an entry that resolves outside the destination, and the resulting IOException ends the
' extraction.
Imports System
Imports System.IO
Imports ICSharpCode.SharpZipLib.Checksum
Imports ICSharpCode.SharpZipLib.Zip

Public Class clsUnzip

    Public Shared Sub UnpackData(ByVal DestinationFolder As String, ByVal Archive As String)
        Dim theStream As FileStream = Nothing
        Dim theEntry As ZipEntry
        Dim theBytes As Byte()
        Dim theBytesRead As Integer
        Dim inZIP As New ZipInputStream(File.OpenRead(Archive))
        Try
            Do
                theEntry = inZIP.GetNextEntry()
                If theEntry Is Nothing Then
                    Exit Do
                End If
                ' For a numeric Length, Nothing means zero, so this branch takes entries with a
                ' nonzero size, while empty files and folders go to the Else branch.
                If inZIP.Length <> Nothing Then
                    Dim fname As String = GetEntryPath(DestinationFolder, theEntry.Name)

                    If fname.Contains("/") Then
                        Dim dirName As String = fname.Substring(0, fname.LastIndexOf("/"))

                        If Not Directory.Exists(dirName) Then
                            Directory.CreateDirectory(dirName)
                        End If
                    End If

                    theStream = File.Create(fname, CInt(inZIP.Length))

                    ' ReDim takes an upper bound, so a Length of 100 gives a 101-byte buffer.
                    ReDim theBytes(CInt(inZIP.Length))

                    theBytesRead = inZIP.Read(theBytes, 0, theBytes.Length)

                    ' A read may return fewer bytes than asked for, so reading goes on until none are left.
                    Do While theBytesRead > 0
                        theStream.Write(theBytes, 0, theBytesRead)
                        theBytesRead = inZIP.Read(theBytes, 0, theBytes.Length)
                    Loop

                Else
                    Dim fname As String = GetEntryPath(DestinationFolder, theEntry.Name)
                    ' A folder entry, or an empty file in a folder not made yet, needs that folder.
                    If fname.Contains("/") Then Directory.CreateDirectory(fname.Substring(0, fname.LastIndexOf("/")))
                    If Not theEntry.IsDirectory Then theStream = File.Create(fname)
                End If
                If theStream IsNot Nothing Then theStream.Close()
            Loop
        Finally
            ' Closes an entry's file if an exception leaves the loop before it was closed, then
            ' closes the archive.
            If theStream IsNot Nothing Then theStream.Close()
            inZIP.Close()
        End Try
    End Sub

    Private Shared Function GetEntryPath(ByVal DestinationFolder As String, ByVal EntryName As String) As String
        ' The returned path keeps this unresolved form, and only the check below uses the resolved
        ' forms.
        Dim combined As String = DestinationFolder & "\" & EntryName
        Dim basePath As String = Path.GetFullPath(DestinationFolder & "\")
        Dim fullPath As String = Path.GetFullPath(combined)
        ' Under "C:\out", an entry "..\x.txt" resolves to "C:\x.txt" and is refused, and the
        ' trailing "\" on basePath also rejects "C:\out2\a".
        If Not fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("Archive entry lies outside the destination folder: " & EntryName)
        End If
        Return combined
    End Function

End Class
