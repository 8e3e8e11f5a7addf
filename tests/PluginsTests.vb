Imports System.IO
Imports Xunit
Imports Clipanizer.Clips
Imports Clipanizer.Plugins
Imports OfficeExtensionHost

Public Class PluginsTests

    <Fact>
    Public Sub CopyrightNamesOneOrTwoYears()
        Assert.Equal("© John Sample, 2012", New Copyright("John Sample", 2012).ToString)
        Assert.Equal("© John Sample, 2010 - 2012", New Copyright("John Sample", 2010, 2012).ToString)
    End Sub

    <Fact>
    Public Sub PluginSettingsLiveInThePluginsSection()
        Dim plugin As IPlugin = Host.LoadPlugin()
        Dim setting As New PluginSetting("Color", "Blue", plugin)
        Assert.Equal("OfficeExtensionPack", setting.Section)
        Assert.True(setting.Save())
        Assert.Equal("Blue", Clipanizer.Settings.Main.GetSetting("Color", "", "OfficeExtensionPack"))
        Assert.Equal("Blue", PluginSetting.GetSetting("Color", "", plugin))

        Dim notLoaded As New Clipanizer.Plugins.OfficeExtensionPack.Main
        Assert.ThrowsAny(Of ArgumentException)(Function() New PluginSetting("Color", "Red", notLoaded))
        Assert.ThrowsAny(Of ArgumentException)(Function() PluginSetting.GetSetting("Color", "", notLoaded))
    End Sub

    <Fact>
    Public Sub MenuItemHandlersCanCancel()
        Dim item As New PluginMenuItem(New List(Of PluginMenuItemArea) From {PluginMenuItemArea.ContextMain}, "Send")
        Dim seen As New List(Of String)
        AddHandler item.LaunchClick, Sub(sender As Object, ByRef e As PluginMenuItemEventArgs)
                                         seen.Add("launch " & CStr(e.Tag))
                                     End Sub
        AddHandler item.BeforeShow, Sub(sender As Object, ByRef e As PluginMenuItemEventArgs)
                                        seen.Add("show")
                                        e.Cancel = True
                                    End Sub

        Dim launch As New PluginMenuItemEventArgs With {.Tag = "now"}
        item.OnLaunchClick(launch)
        Assert.False(launch.Cancel)
        Dim show As New PluginMenuItemEventArgs
        item.OnBeforeShow(show)
        Assert.True(show.Cancel)
        Assert.Equal({"launch now", "show"}, seen)
    End Sub

    <Fact>
    Public Sub TrimHtmlDropsTheDescription()
        Dim html As String = "<html><body>Hi</body></html>"
        Assert.Equal(html, Utils.TrimHtml("Version:0.9" & vbCrLf & "StartHTML:0000000105" & vbCrLf & "EndHTML:0000000133" & vbCrLf &
                                          "StartFragment:0000000111" & vbCrLf & "EndFragment:0000000125" & vbCrLf & html))
        Assert.Equal(html, Utils.TrimHtml("Version:1.0" & vbLf & "StartHTML:97" & vbLf & "SourceURL:http://a.example/x" & vbLf & html))
        Assert.Equal(html, Utils.TrimHtml(html))
        Assert.Null(Utils.TrimHtml(Nothing))
    End Sub

    <Fact>
    Public Sub MakeTitleTakesALineOrTheWholeText()
        Assert.Equal("First", Utils.MakeTitle(vbCrLf & "   " & vbCrLf & "  First  " & vbCrLf & "Second", True))
        Assert.Equal("First Second", Utils.MakeTitle("First" & vbCrLf & "Second ", False))
        Assert.Equal("", Utils.MakeTitle("  " & vbLf, True))
        Dim title As String = Utils.MakeTitle(New String("x"c, 150), True)
        Assert.Equal(New String("x"c, 100) & "...", title)
        Assert.Equal(New String("x"c, 100), Utils.MakeTitle(New String("x"c, 100), False))
    End Sub

    <Fact>
    Public Sub IsLinkTakesOnlyAWholeAddress()
        For Each link In {"http://example.org", "HTTPS://example.org/a?b=c", "ftp://files.example.org", "file:///home/a.txt", "www.example.org"}
            Assert.True(Utils.IsLink(link), link)
        Next
        For Each notLink In {"see http://example.org", "http://example.org now", "example.org", "/home/a.txt", "mailto:a@example.org", "http://", "", Nothing}
            Assert.False(Utils.IsLink(notLink), notLink)
        Next
    End Sub

    <Fact>
    Public Sub ClipFileKeepsInfoDataAndFields()
        Dim path As String = IO.Path.GetTempFileName
        Dim info As New Clipanizer.Plugins.OfficeExtensionPack.WordTextClipInfo With {.Title = "Report", .Window = "WINWORD",
                                                                                     .Formats = {"Text", "HTML Format", "PNG"}}
        Dim data As New DataObject
        data.SetData("Text", "Report")
        data.SetData("HTML Format", "<p>Report</p>")
        data.SetData("PNG", New MemoryStream({1, 2, 3}))
        Serializer.SaveClipFile(path, info, data, New Dictionary(Of String, Object) From {{"EncodedHtml", "<p>Report</p>"}})

        Assert.Equal("<p>Report</p>", Serializer.LoadClipFile(path).CustomFields("EncodedHtml"))
        Dim clip As New Clipanizer.Plugins.OfficeExtensionPack.WordTextClip(New FileInfo(path), Nothing, DirectCast(Serializer.LoadClipFile(path), ClipFile).ClipInfo, Nothing)
        Assert.Equal("Report", clip.GetTitle)
        Assert.Equal({"Text", "HTML Format", "PNG"}, clip.ClipInfo.Formats)

        Dim all As DataObject = clip.GetDataObject(False, Nothing)
        Assert.Equal("<p>Report</p>", all.GetData("HTML Format"))
        Assert.Equal({1, 2, 3}, DirectCast(all.GetData("PNG"), MemoryStream).ToArray)
        Dim onlyText As DataObject = clip.GetDataObject(False, New List(Of String) From {"Text"})
        Assert.Equal("Report", onlyText.GetData("Text"))
        Assert.False(onlyText.GetDataPresent("HTML Format"))
        Assert.False(onlyText.GetDataPresent("PNG"))
        File.Delete(path)
    End Sub

End Class
