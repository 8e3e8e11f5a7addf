' Shared helpers for WinForms code. They restyle controls with the system message-box font, check
' strings for path characters, scale images into thumbnails, compare bitmaps by hashing their
' encoded bytes, and detect the active Windows theme level. They also turn a device-independent
' bitmap from a data object into a Bitmap. The helpers keep no shared state and can be called in
' any order. The two private header structures serve only the DIB conversion, where a file header
' is built and placed in front of the raw DIB bytes so GDI+ can decode the result as an ordinary
' bitmap stream.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Security.Cryptography

Public Class Utils

    Friend Const TVM_GETEXTENDEDSTYLE As Integer = &H112D
    Friend Const TVM_SETEXTENDEDSTYLE As Integer = &H112C
    Friend Const TVS_NOHSCROLL As Integer = &H8000

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure BITMAPINFOHEADER
        Dim biSize As Integer
        Dim biWidth As Integer
        Dim biHeight As Integer
        Dim biPlanes As Short
        Dim biBitCount As Short
        Dim biCompression As Integer
        Dim biSizeImage As Integer
        Dim biXPelsPerMeter As Integer
        Dim biYPelsPerMeter As Integer
        Dim biClrUsed As Integer
        Dim biClrImportant As Integer
    End Structure

    ''' <summary>
    ''' With Pack 2 the Integer after bfType sits at offset 2 rather than 4, so Marshal.SizeOf gives
    ''' 14 bytes (2+4+2+2+4). The bitmap layout expects exactly that size; natural alignment would
    ''' insert padding.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=2)> _
    Private Structure BITMAPFILEHEADER
        Dim bfType As Short
        Dim bfSize As Integer
        Dim bfReserved1 As Short
        Dim bfReserved2 As Short
        Dim bfOffBits As Integer
        Public Shared ReadOnly BM As Short = 19778
    End Structure

    ''' <summary>
    ''' Fonts between 8 and 9 points inclusive take the message-box font's size as well as its face.
    ''' For example, 8.25pt becomes the system size, while 12pt stays 12pt in the system face. The
    ''' style is kept either way, and child controls are walked depth-first unless Recursive is
    ''' False.
    ''' </summary>
    Public Shared Sub NormalizeFont(ByRef Control As Control, Optional ByVal Recursive As Boolean = True)
        If TypeOf Control Is Button Then
            With DirectCast(Control, Button)
                .BackColor = SystemColors.Control
                .FlatStyle = FlatStyle.System
            End With
        End If

        If TypeOf Control Is ComboBox Then
            DirectCast(Control, ComboBox).FlatStyle = FlatStyle.System
        End If

        If TypeOf Control Is CheckBox Then
            DirectCast(Control, CheckBox).FlatStyle = FlatStyle.System
        End If

        If TypeOf Control Is RadioButton Then
            DirectCast(Control, RadioButton).FlatStyle = FlatStyle.System
        End If

        If Control.Font.SizeInPoints >= 8.0 AndAlso Control.Font.SizeInPoints <= 9.0 Then
            Control.Font = New Font(SystemFonts.MessageBoxFont.Name, SystemFonts.MessageBoxFont.Size, Control.Font.Style)
        Else
            Control.Font = New Font(SystemFonts.MessageBoxFont.Name, Control.Font.Size, Control.Font.Style)
        End If

        If Recursive Then
            For Each _control As Control In Control.Controls
                NormalizeFont(_control, True)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Separators and colon count as illegal, so this fits a single file or folder name rather than
    ''' a full path. An empty string returns False.
    ''' </summary>
    Public Shared Function ContainsIllegalPathChars(ByVal str As String) As Boolean
        Dim lstIllegalChar As New List(Of Char)

        For Each ch In Path.GetInvalidPathChars
            lstIllegalChar.Add(ch)
        Next

        'Add other unsafe chars such as /,\,:,?,",>,<,*,| etc..
        lstIllegalChar.Add("/"c)
        lstIllegalChar.Add("\"c)
        lstIllegalChar.Add(":"c)
        lstIllegalChar.Add("*"c)
        lstIllegalChar.Add("?"c)
        lstIllegalChar.Add("<"c)
        lstIllegalChar.Add(">"c)
        lstIllegalChar.Add("|"c)

        For Each CH In lstIllegalChar
            If str.Contains(CH) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The image is scaled only when it exceeds either limit, and the side that limits the fit
    ''' drives the scale. For example, 800x400 into 200x200 gives ratios 2 versus 1, so the else
    ''' branch yields 200x100. If GetThumbnailImage throws while downscaling, the catch leaves
    ''' Thumbnail as Nothing and Nothing is returned.
    ''' </summary>
    Public Shared Function MakeThumbnail(ByVal Image As Image, ByVal MaxWidth As Integer, ByVal MaxHeight As Integer) As Image
        Dim ImageSizeRatio As Single = CSng(Image.Width / Image.Height)
        Dim MaxSizeRatio As Single = CSng(MaxWidth / MaxHeight)
        Dim Thumbnail As Image = Nothing

        If Image.Width > MaxWidth Or Image.Height > MaxHeight Then
            Try
                If ImageSizeRatio < MaxSizeRatio Then
                    Thumbnail = Image.GetThumbnailImage(CInt(Image.Width * (MaxHeight / Image.Height)), MaxHeight, Nothing, IntPtr.Zero)
                Else
                    Thumbnail = Image.GetThumbnailImage(MaxWidth, CInt(Image.Height * (MaxWidth / Image.Width)), Nothing, IntPtr.Zero)
                End If
            Catch
            End Try

        Else
            Thumbnail = Image.GetThumbnailImage(Image.Width, Image.Height, Nothing, IntPtr.Zero)
        End If

        Return Thumbnail
    End Function

    ''' <summary>
    ''' Two bitmaps of equal size are compared by encoding a fresh copy of each to bytes with
    ''' ImageConverter and comparing SHA-256 hashes byte by byte. Either argument being Nothing, or
    ''' a size mismatch, gives False.
    ''' </summary>
    Public Shared Function BitmapsEqual(ByVal Bitmap1 As Bitmap, ByVal Bitmap2 As Bitmap) As Boolean
        Dim Results As Boolean = False

        If Bitmap1 Is Nothing OrElse Bitmap2 Is Nothing Then
            Return False
        End If

        If Bitmap1.Size = Bitmap2.Size Then
            Dim ImageConverter As New ImageConverter
            Dim Bmp1Bytes(0) As Byte
            Using Copy As New Bitmap(Bitmap1)
                Bmp1Bytes = CType(ImageConverter.ConvertTo(Copy, Bmp1Bytes.GetType), Byte())
            End Using
            Dim Bmp2Bytes(0) As Byte
            Using Copy As New Bitmap(Bitmap2)
                Bmp2Bytes = CType(ImageConverter.ConvertTo(Copy, Bmp2Bytes.GetType), Byte())
            End Using

            Dim sha As New SHA256Managed()
            Dim Hash1() As Byte = sha.ComputeHash(Bmp1Bytes)
            Dim Hash2() As Byte = sha.ComputeHash(Bmp2Bytes)
            If Hash1.Length = Hash2.Length Then
                Results = True
                For i As Integer = 0 To Hash1.Length - 1
                    If Hash1(i) <> Hash2(i) Then
                        Results = False
                        Exit For
                    End If
                Next
            End If
        End If

        Return Results
    End Function

    ''' <summary>
    ''' Reading Control.Handle creates the window handle if it does not exist yet, so calling this
    ''' before the form is shown is enough.
    ''' </summary>
    Public Shared Sub SetExplorerWindowTheme(ByVal Control As Control)
        NativeMethods.SetWindowTheme(Control.Handle, "explorer", Nothing)
    End Sub

    Public Enum ThemeStyle As Integer
        Classic
        Basic
        Aero
    End Enum

    ''' <summary>
    ''' Aero is reported only when the application is themed, a theme is active and desktop
    ''' composition is on. Themed without composition gives Basic, and anything else gives Classic.
    ''' </summary>
    Public Shared Function GetWindowsTheme() As ThemeStyle
        If NativeMethods.IsAppThemed AndAlso NativeMethods.IsThemeActive Then
            If NativeMethods.DwmIsCompositionEnabled Then
                Return ThemeStyle.Aero
            Else
                Return ThemeStyle.Basic
            End If
        Else
            Return ThemeStyle.Classic
        End If
    End Function

    ''' <summary>
    ''' DIB data has no file header, so this builds one and prepends it before decoding. Nothing is
    ''' returned when the data is not a MemoryStream or when decoding fails, the failure first being
    ''' shown in a message box.
    ''' </summary>
    Public Shared Function GetDeviceIndependentBitmap(ByVal DataObject As IDataObject) As Bitmap
        Dim DIBStream As MemoryStream = TryCast(DataObject.GetData("DeviceIndependentBitmap"), MemoryStream)
        If DIBStream IsNot Nothing Then
            Dim DIBBytes(CInt(DIBStream.Length - 1)) As Byte 'CInt won't fail, DIBStream would overflow if > Int32.MaxValue
            DIBStream.Read(DIBBytes, 0, DIBBytes.Length)

            Dim BmpInfoHeader As BITMAPINFOHEADER = BinaryStructConverter.FromByteArray(Of BITMAPINFOHEADER)(DIBBytes)
            Dim FileHeaderSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(GetType(BITMAPFILEHEADER))
            Dim InfoHeaderSize As Integer = BmpInfoHeader.biSize
            ' FileSize counts the two headers plus biSizeImage only; the colour table is not
            ' included.
            Dim FileSize As Integer = FileHeaderSize + BmpInfoHeader.biSize + BmpInfoHeader.biSizeImage

            ' The pixels follow the colour table: biClrUsed entries, or 2 ^ biBitCount when that is 0
            ' at 8 bits or less, and after a 40-byte header with BI_BITFIELDS (3) the three colour masks.
            Dim ColorTableEntries As Integer = BmpInfoHeader.biClrUsed
            If ColorTableEntries = 0 AndAlso BmpInfoHeader.biBitCount <= 8 Then ColorTableEntries = 1 << BmpInfoHeader.biBitCount
            ' For example, with a 40-byte header, 8 bits and biClrUsed 0, there are 256 entries,
            ' so bfOffBits = 14 + 40 + 1024 = 1078. A 32-bit BI_BITFIELDS image with a 40-byte
            ' header gets 3 entries, giving 14 + 40 + 12 = 66.
            If BmpInfoHeader.biCompression = 3 AndAlso InfoHeaderSize = 40 Then ColorTableEntries += 3

            'FileSize  (4byte), Reserved1(2byte), Reserved2(2byte), BitmapArray(4byte): offset to start of RGBQUAD
            Dim BmpFileHeaderBytes() As Byte = BinaryStructConverter.ToByteArray(New BITMAPFILEHEADER() With {.bfType = BITMAPFILEHEADER.BM, _
                                             .bfSize = FileSize, _
                                             .bfReserved1 = 0, _
                                             .bfReserved2 = 0, _
                                             .bfOffBits = (FileHeaderSize + InfoHeaderSize + (ColorTableEntries * 4))})

            Dim FinalDIBStream As New MemoryStream
            FinalDIBStream.Write(BmpFileHeaderBytes, 0, FileHeaderSize)
            FinalDIBStream.Write(DIBBytes, 0, DIBBytes.Length)
            ' The stream must be rewound after writing, or FromStream would start reading at its
            ' end.
            FinalDIBStream.Seek(0, SeekOrigin.Begin)
            Try

                Return DirectCast(Bitmap.FromStream(FinalDIBStream), Bitmap)
            Catch ex As Exception
                MsgBox(ex.Message)
                Exit Try
            End Try

        End If
        Return Nothing
    End Function
End Class
