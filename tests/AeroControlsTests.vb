Imports System.IO
Imports System.Runtime.InteropServices
Imports Xunit
Imports AeroControls

Public Class AeroControlsTests

    Private Shared Sub Click(ByVal Control As Control)
        GetType(Control).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(Control, {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
    End Sub

    <Fact>
    Public Sub ExpanderClickTogglesAndRaisesOncePerChange()
        Dim expander As New Expander
        Dim icon = DirectCast(expander.Controls("pbIcon"), PictureBox)
        Dim changes As Integer = 0
        AddHandler expander.ExpandedChanged, Sub() changes += 1

        Dim image As Image = icon.Image
        Click(expander)
        Assert.True(expander.Expanded)
        Assert.NotSame(image, icon.Image)
        expander.Expanded = True
        Assert.Equal(1, changes)
        Click(expander)
        Assert.False(expander.Expanded)
        Assert.Equal(2, changes)
    End Sub

    <Fact>
    Public Sub ExpanderPanelHeightFollowsItsState()
        Dim panel As New ExpanderPanel
        Click(panel.Controls.OfType(Of Expander).Single)
        Assert.False(panel.Expanded)
        Assert.Equal(panel.CollapsedHeight, panel.Height)

        panel.Expanded = True
        Assert.Equal(80, panel.Height)
        panel.Height = 120
        Assert.Equal(120, panel.ExpandedHeight)
        panel.Expanded = False
        panel.Expanded = True
        Assert.Equal(120, panel.Height)
    End Sub

    <Fact>
    Public Sub LinkWhoseCaptionNamesNothingToStartTakesTheClick()
        Dim link As New AeroLinkLabel With {.Text = "View details"}
        Dim clicks As Integer = 0
        AddHandler link.MouseClick, Sub() clicks += 1
        Click(link)
        Assert.Equal(1, clicks)
    End Sub

    <Fact>
    Public Sub IllegalPathCharsAreFound()
        Assert.True(Utils.ContainsIllegalPathChars("a/b"))
        Assert.True(Utils.ContainsIllegalPathChars("a:b"))
        Assert.False(Utils.ContainsIllegalPathChars("report 2012.txt"))
    End Sub

    <Fact>
    Public Sub ThumbnailsShrinkToFit()
        Assert.Equal(New Size(100, 50), Utils.MakeThumbnail(New Bitmap(400, 200), 100, 100).Size)
        Assert.Equal(New Size(50, 100), Utils.MakeThumbnail(New Bitmap(200, 400), 100, 100).Size)
        Assert.Equal(New Size(40, 30), Utils.MakeThumbnail(New Bitmap(40, 30), 100, 100).Size)
    End Sub

    <Fact>
    Public Sub BitmapsCompareByPixels()
        Dim red As New Bitmap(4, 4)
        red.SetPixel(1, 1, Color.Red)
        Dim sameRed As New Bitmap(4, 4)
        sameRed.SetPixel(1, 1, Color.Red)
        Dim blue As New Bitmap(4, 4)
        blue.SetPixel(1, 1, Color.Blue)

        Assert.True(Utils.BitmapsEqual(red, sameRed))
        Assert.False(Utils.BitmapsEqual(red, blue))
        Assert.False(Utils.BitmapsEqual(red, New Bitmap(4, 5)))
        Assert.False(Utils.BitmapsEqual(red, Nothing))
    End Sub

    <Fact>
    Public Sub DeviceIndependentBitmapBecomesABitmap()
        ' A BITMAPINFOHEADER of a 3 x 2 bitmap of 32 bits per pixel, then its pixels.
        Dim header As Integer() = {40, 3, 2, &H200001, 0, 24, 0, 0, 0, 0}
        Dim dib As New MemoryStream
        For Each value As Integer In header
            dib.Write(BitConverter.GetBytes(value), 0, 4)
        Next
        dib.Write(New Byte(23) {}, 0, 24)
        dib.Position = 0
        Dim data As New DataObject("DeviceIndependentBitmap", dib)

        Assert.Equal(New Size(3, 2), Utils.GetDeviceIndependentBitmap(data).Size)
        Assert.Null(Utils.GetDeviceIndependentBitmap(New DataObject("Text", "no image")))
    End Sub

    <Fact>
    Public Sub NormalizeFontTakesTheSystemFontForDefaultSizes()
        Dim panel As Control = New Panel
        Dim button As New Button With {.Font = New Font("Arial", 8.5F)}
        Dim caption As New Label With {.Font = New Font("Arial", 14.0F)}
        Dim inner As New Panel With {.Font = New Font("Arial", 9.0F)}
        Dim nested As New CheckBox With {.Font = New Font("Arial", 9.0F)}
        inner.Controls.Add(nested)
        panel.Controls.AddRange({button, caption, inner})

        Utils.NormalizeFont(panel)
        Assert.Equal(FlatStyle.System, button.FlatStyle)
        Assert.Equal(SystemFonts.MessageBoxFont.Size, button.Font.Size)
        Assert.Equal(14.0F, caption.Font.Size)
        Assert.Equal(SystemFonts.MessageBoxFont.Name, caption.Font.Name)
        Assert.Equal(FlatStyle.System, nested.FlatStyle)
    End Sub

    <StructLayout(LayoutKind.Sequential)>
    Private Structure Sample
        Dim Number As Integer
        Dim Small As Short
    End Structure

    <Fact>
    Public Sub StructureRoundTripsThroughBytes()
        Dim bytes As Byte() = BinaryStructConverter.ToByteArray(New Sample With {.Number = 123456, .Small = -2})
        Assert.Equal(8, bytes.Length)
        Dim back As Sample = BinaryStructConverter.FromByteArray(Of Sample)(bytes)
        Assert.Equal(123456, back.Number)
        Assert.Equal(-2S, back.Small)
    End Sub

    ''' <summary>
    ''' Answers WM_MOUSEACTIVATE as Windows does for an inactive window, so that ToolStripEx sees
    ''' the answer it changes.
    ''' </summary>
    Private Class ClickThroughStrip
        Inherits ToolStripEx

        Private _baseAnswer As Integer

        Public Function Answer(ByVal BaseAnswer As Integer) As Integer
            _baseAnswer = BaseAnswer
            Dim m As Message = Message.Create(Handle, &H21, IntPtr.Zero, IntPtr.Zero)
            WndProc(m)
            Return m.Result.ToInt32
        End Function

        Protected Overrides Sub DefWndProc(ByRef m As Message)
            If m.Msg = &H21 Then m.Result = New IntPtr(_baseAnswer) Else MyBase.DefWndProc(m)
        End Sub
    End Class

    <Fact>
    Public Sub ClickThroughActivatesInsteadOfEating()
        Dim strip As New ClickThroughStrip With {.ClickThrough = True}
        Assert.Equal(1, strip.Answer(2))
        Assert.Equal(3, strip.Answer(3))
        strip.ClickThrough = False
        Assert.Equal(2, strip.Answer(2))
    End Sub

    <Fact>
    Public Sub IconExtractorReadsTheProgramFilesIcons()
        Dim icon As Icon = New IconExtractor(GetType(AeroControlsTests).Assembly.Location).GetIcon(0)
        Dim small As Bitmap = IconExtractor.Get16pxIcon(icon).ToBitmap
        Dim large As Bitmap = IconExtractor.Get32pxIcon(icon).ToBitmap
        Assert.Equal(New Size(16, 16), small.Size)
        Assert.Equal(Color.Red.ToArgb, small.GetPixel(8, 8).ToArgb)
        Assert.Equal(New Size(32, 32), large.Size)
        Assert.Equal(Color.Blue.ToArgb, large.GetPixel(16, 16).ToArgb)

        Assert.ThrowsAny(Of Exception)(Function() New IconExtractor(GetType(Clipanizer.Settings.Setting).Assembly.Location))
    End Sub

End Class
