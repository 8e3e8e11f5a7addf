Imports System.IO
Imports Xunit
Imports Clipanizer.Clips
Imports Clipanizer.Plugins
Imports Clipanizer.Plugins.OfficeExtensionPack
Imports OfficeExtensionHost

''' <summary>
''' The Office Extension Pack as the host joins it: each test starts with an empty clip folder and
''' every clip type captured.
''' </summary>
Public Class OfficeExtensionTests

    Private ReadOnly _plugin As IPlugin = Host.LoadPlugin()

    Public Sub New()
        If Directory.Exists(Host.ClipFolder) Then Directory.Delete(Host.ClipFolder, True)
        For Each name In {"CaptureWordText", "CaptureExcelText", "CaptureOfficeText", "CaptureOfficeObjects"}
            Clipanizer.Settings.Main.SaveSetting(name, "True", "OfficeExtensionPack")
        Next
    End Sub

    Private Shared Function Sample(ByVal Name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "samples", Name)
    End Function

    Private Shared Function TextFile(ByVal Text As String) As String
        Dim file As String = Path.GetTempFileName
        IO.File.WriteAllText(file, Text)
        Return file
    End Function

    ''' <summary>
    ''' A picture of the sample's size that differs from it.
    ''' </summary>
    Private Shared Function OtherPng() As String
        Dim other As New Bitmap(40, 30)
        other.SetPixel(1, 1, Color.Red)
        Dim file As String = Path.GetTempFileName
        other.Save(file, Imaging.ImageFormat.Png)
        Return file
    End Function

    Private Function Copy(ByVal Process As String, ByVal ParamArray Files As String()) As String
        Return Host.Copy(_plugin, Process, Files)
    End Function

    Private Function WordCopy(ByVal Process As String, ByVal Sample As String) As String
        Return Copy(Process, "HTML Format=" & OfficeExtensionTests.Sample(Sample & ".html"), "Text=" & OfficeExtensionTests.Sample(Sample & ".txt"))
    End Function

    <Fact>
    Public Sub WordCopiesGoToTheFirstProviderInMainsOrder()
        Dim withNamespace As Clip = Host.Reopen(_plugin, WordCopy("WINWORD", "word-office"))
        Assert.IsType(Of OfficeTextClip)(withNamespace)
        Assert.Equal("Quarterly report", withNamespace.GetTitle)
        Assert.Equal("Office Text", withNamespace.ToString)

        Dim plain As Clip = Host.Reopen(_plugin, WordCopy("WINWORD", "word-plain"))
        Assert.IsType(Of WordTextClip)(plain)
        Assert.Equal("Word Text", plain.ToString)
    End Sub

    <Fact>
    Public Sub ExcelCopiesBecomeExcelTextClips()
        Dim clip = Assert.IsType(Of ExcelTextClip)(Host.Reopen(_plugin, Copy("excel", "HTML Format=" & Sample("excel.html"),
                                                                             "Text=" & Sample("excel.txt"), "Bitmap=" & Sample("shape.png"))))
        Assert.Equal("Region" & vbTab & "Sales", clip.GetTitle)
        Assert.Equal("Excel Text", clip.ToString)
        Assert.Contains("<td>North</td>", clip.GetHtml(True))
        ' With the Office namespace, the Office text type comes first.
        Assert.IsType(Of OfficeTextClip)(Host.Reopen(_plugin, Copy("EXCEL", "HTML Format=" & Sample("word-office.html"), "Text=" & Sample("excel.txt"))))
    End Sub

    <Fact>
    Public Sub OfficeObjectsKeepTheirImage()
        Dim clip = Assert.IsType(Of OfficeObjectClip)(Host.Reopen(_plugin, Copy("powerpnt", "PNG=" & Sample("shape.png"), "Art::GVML ClipFormat=" & Sample("shape.png"))))
        Assert.True(clip.HasImage)
        Assert.Equal(New Size(40, 30), clip.GetImage.Size)
        Assert.Equal("Office Object", clip.GetTitle)
        Assert.Equal("powerpnt", clip.GetDescription)

        Dim titled = Assert.IsType(Of OfficeObjectClip)(Host.Reopen(_plugin, Copy("MSPUB", "Embedded Object=" & Sample("shape.png"), "Text=" & TextFile("Logo"))))
        Assert.Equal("Logo", titled.GetTitle)
        Assert.False(titled.HasImage)
        Assert.Null(Copy("POWERPNT", "PNG=" & Sample("shape.png")))
        Assert.Null(Copy("mspaint", "PNG=" & Sample("shape.png"), "Embedded Object=" & Sample("shape.png")))
    End Sub

    <Fact>
    Public Sub RepeatedCopiesAreDuplicates()
        WordCopy("WINWORD", "word-plain")
        Assert.Equal("duplicate", WordCopy("WINWORD", "word-plain"))
        WordCopy("WINWORD", "word-office")
        Assert.Equal("duplicate", WordCopy("OUTLOOK", "word-office"))
        Copy("EXCEL", "HTML Format=" & Sample("excel.html"), "Text=" & Sample("excel.txt"))
        Assert.Equal("duplicate", Copy("Excel", "HTML Format=" & Sample("excel.html"), "Text=" & Sample("excel.txt")))
        Copy("WINWORD", "PNG=" & Sample("shape.png"), "Office Drawing Shape Format=" & Sample("shape.png"))
        Assert.Equal("duplicate", Copy("POWERPNT", "PNG=" & Sample("shape.png"), "Embedded Object=" & Sample("shape.png")))

        ' Another text or picture is a new clip.
        Assert.True(File.Exists(Copy("EXCEL", "HTML Format=" & Sample("excel.html"), "Text=" & TextFile("Other"))))
        Copy("WINWORD", "PNG=" & Sample("shape.png"), "Embedded Object=" & Sample("shape.png"))
        Assert.True(File.Exists(Copy("WINWORD", "PNG=" & OtherPng(), "Embedded Object=" & Sample("shape.png"))))
    End Sub

    <Fact>
    Public Sub CaptureSwitchedOffIgnoresTheCopy()
        For Each setting In {"CaptureWordText", "CaptureExcelText", "CaptureOfficeText", "CaptureOfficeObjects"}
            Clipanizer.Settings.Main.SaveSetting(setting, "False", "OfficeExtensionPack")
        Next
        Assert.Equal("ignored", WordCopy("WINWORD", "word-plain"))
        Assert.Equal("ignored", Copy("EXCEL", "HTML Format=" & Sample("excel.html"), "Text=" & Sample("excel.txt")))
        Assert.Equal("ignored", WordCopy("OUTLOOK", "word-office"))
        Assert.Equal("ignored", Copy("WINWORD", "PNG=" & Sample("shape.png"), "Art::GVML ClipFormat=" & Sample("shape.png")))
    End Sub

    <Fact>
    Public Sub StoredClipReopensWithItsTextLinkAndHtml()
        Dim clip = Assert.IsType(Of WordTextClip)(Host.Reopen(_plugin, WordCopy("WINWORD", "word-plain")))
        Assert.Equal("www.example.org", clip.GetTitle)
        Assert.Equal("www.example.org", clip.GetText)
        Assert.True(clip.HasLink)
        Assert.Equal("www.example.org", clip.GetLink)
        Assert.Equal("www.example.org", clip.GetDetails("Link"))
        Assert.StartsWith("<html>", clip.GetHtml(True))
        Assert.StartsWith("Version:0.9", clip.GetHtml(False))
        Assert.StartsWith("Version:0.9", clip.GetEncodedHtml(False))
        Assert.StartsWith("<html>", clip.GetEncodedHtml(True))
        Assert.Equal("WINWORD", clip.GetDescription)

        Dim office = Assert.IsType(Of OfficeTextClip)(Host.Reopen(_plugin, WordCopy("WINWORD", "word-office")))
        Assert.False(office.HasLink)
        Assert.Null(office.GetDetails)
        Assert.Contains("Sales rose by", office.GetText)
    End Sub

    <Fact>
    Public Sub ProgramFileGivesTheClipItsIcons()
        Dim program As String = GetType(OfficeExtensionTests).Assembly.Location
        Dim withIcon As Clip = Host.Reopen(_plugin, Copy("WINWORD=" & program, "HTML Format=" & Sample("word-plain.html"), "Text=" & Sample("word-plain.txt")))
        Assert.Equal(New Size(16, 16), withIcon.GetIcon16.Size)
        Assert.Equal(Color.Red.ToArgb, DirectCast(withIcon.GetIcon16, Bitmap).GetPixel(8, 8).ToArgb)
        Assert.Equal(Color.Blue.ToArgb, DirectCast(withIcon.GetIcon32, Bitmap).GetPixel(16, 16).ToArgb)

        ' The Office text type takes icons only from the exact upper-case process names.
        Dim lowerCase As Clip = Host.Reopen(_plugin, Copy("outlook=" & program, "HTML Format=" & Sample("word-office.html"), "Text=" & Sample("excel.txt")))
        Assert.Equal(New Size(32, 32), lowerCase.GetIcon32.Size)
        Assert.NotEqual(Color.Blue.ToArgb, DirectCast(lowerCase.GetIcon32, Bitmap).GetPixel(16, 16).ToArgb)
    End Sub

    <Fact>
    Public Sub PasteFormatsDependOnClipAndProcess()
        Dim provider As IPasteFormatProvider = _plugin.PasteFormatProviders.Single
        Dim text As Clip = Host.Reopen(_plugin, WordCopy("WINWORD", "word-office"))
        Dim shape As Clip = Host.Reopen(_plugin, Copy("POWERPNT", "PNG=" & Sample("shape.png"), "Art::GVML ClipFormat=" & Sample("shape.png")))
        Dim inProcess = Function(clip As Clip, process As String) provider.GetStandardFormats(clip, New StandardFormatArgs With {.CurrentProcess = process})

        Assert.Null(provider.GetPasteFormats(text))
        Assert.Equal("Office Object", provider.GetPasteFormats(shape).Single.Name)
        Assert.Equal(6, provider.GetPasteFormats(shape).Single.Formats.Count)
        Assert.Equal({"HTML Format"}, inProcess(text, "EXCEL"))
        Assert.Null(inProcess(text, "notepad"))
        Assert.Equal(7, inProcess(shape, "WINWORD").Count)
        Assert.Null(inProcess(shape, "MSPUB"))

        Dim placed As DataObject = shape.GetDataObject(True, inProcess(shape, "POWERPNT"))
        Assert.Equal({"Art::GVML ClipFormat"}, placed.GetFormats(False))
        Assert.True(Clipboard.GetDataObject.GetDataPresent("Art::GVML ClipFormat"))
    End Sub

    <Fact>
    Public Sub PreferredFilesAreHtmlTextOrPng()
        Dim provider As ISaveFormatProvider = _plugin.SaveFormatProviders.Single
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, Path.GetRandomFileName)).FullName
        Dim saved = Function(clip As Clip) As String
                        Assert.True(provider.IsPreferredFileAvailable(clip))
                        Dim saver As IPreferredFileSaver = provider.GetPreferredFileSaver(clip)
                        Dim file As String = Path.Combine(folder, "clip." & saver.Extension)
                        Assert.True(saver.SaveToFile(file))
                        Return file
                    End Function

        Dim html As String = saved(Host.Reopen(_plugin, WordCopy("WINWORD", "word-plain")))
        Assert.EndsWith(".html", html)
        Assert.StartsWith("<html>", File.ReadAllText(html))
        Dim png As String = saved(Host.Reopen(_plugin, Copy("POWERPNT", "PNG=" & Sample("shape.png"), "Art::GVML ClipFormat=" & Sample("shape.png"))))
        Assert.EndsWith(".png", png)
        Assert.Equal(New Size(40, 30), Image.FromFile(png).Size)
        ' Text comes before a picture.
        Dim text As String = saved(Host.Reopen(_plugin, Copy("POWERPNT", "PNG=" & OtherPng(), "Embedded Object=" & Sample("shape.png"), "Text=" & TextFile("Logo"))))
        Assert.EndsWith(".txt", text)
        Assert.Equal("Logo", File.ReadAllText(text))
    End Sub

    <Fact>
    Public Sub SettingsPageShowsAndReturnsTheStoredSettings()
        Clipanizer.Settings.Main.SaveSetting("CaptureExcelText", "False", "OfficeExtensionPack")
        Clipanizer.Settings.Main.SaveSetting("CaptureOfficeObjects", "maybe", "OfficeExtensionPack")
        Dim page As Clipanizer.Settings.ISettingsPage = _plugin.SettingsPage
        page.Initialize()
        Assert.IsType(Of SettingsPage)(page.ToControl)

        Dim values = page.Finalize().ToDictionary(Function(setting) setting.Name, Function(setting) setting.Value)
        Assert.Equal("True", values("CaptureWordText"))
        Assert.Equal("False", values("CaptureExcelText"))
        Assert.Equal("True", values("CaptureOfficeText"))
        ' A value that is no Boolean leaves its box checked.
        Assert.Equal("True", values("CaptureOfficeObjects"))
        Assert.All(page.Finalize(), Sub(setting) Assert.Equal("OfficeExtensionPack", setting.Section))
    End Sub

    <Fact>
    Public Sub OtherCopiesAreNoOfficeClips()
        Assert.Null(Copy("notepad", "HTML Format=" & Sample("word-office.html"), "Text=" & Sample("word-office.txt")))
        ' Word text with a picture is left to other types, and plain HTML is no Office text.
        Assert.Null(Copy("WINWORD", "HTML Format=" & Sample("word-plain.html"), "Text=" & Sample("word-plain.txt"), "Bitmap=" & Sample("shape.png")))
        ' PowerPoint's HTML needs no Office namespace; Publisher's name is matched in capitals only.
        Assert.IsType(Of OfficeTextClip)(Host.Reopen(_plugin, WordCopy("powerpnt", "word-plain")))
        Assert.Null(WordCopy("mspub", "word-plain"))
    End Sub

End Class
