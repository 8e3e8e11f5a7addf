Imports Xunit
Imports Clipanizer.Settings

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SettingsTests

    <Fact>
    Public Sub SavedSettingsAreReadBackPerSection()
        Assert.True(Main.SaveSetting("Width", "640", "Window"))
        Assert.True(New Setting("Width", "800", "Viewer").Save())

        Assert.Equal("640", Main.GetSetting("Width", "0", "Window"))
        Assert.Equal("800", Main.GetSetting("Width", "0", "Viewer"))
        Assert.Equal("0", Main.GetSetting("Height", "0", "Window"))
        Assert.True(IO.File.Exists(IO.Path.Combine(Main.AppDataPath, "settings.cfg")))
    End Sub

    ''' <summary>
    ''' General.Main.Language reads the setting once per process and keeps it, so each stored value
    ''' is read in a new application domain, where the settings library starts afresh.
    ''' </summary>
    <Fact>
    Public Sub LanguageSettingPicksTheText()
        Dim systemText As String = If(Globalization.CultureInfo.InstalledUICulture.ToString.StartsWith("de"), "Deutsch", "English")
        For Each pair In {({"de", "Deutsch"}), ({"en", "English"}), ({"Auto", systemText}), ({"DE", systemText})}
            Main.SaveSetting("Lang", pair(0), "General")
            Assert.Equal(pair(1), InNewDomain())
        Next

        General.Main.Language = Lang.De
        Assert.Equal("de", Main.GetSetting("Lang", "", "General"))
        General.Main.Language = Lang.En
        Assert.Equal("en", Main.GetSetting("Lang", "", "General"))
    End Sub

    Private Shared Function InNewDomain() As String
        Dim domain As AppDomain = AppDomain.CreateDomain("Language", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            domain.DoCallBack(AddressOf ReadLanguage)
            Return CStr(domain.GetData("Text"))
        Finally
            AppDomain.Unload(domain)
        End Try
    End Function

    Private Shared Sub ReadLanguage()
        AppDomain.CurrentDomain.SetData("Text", Utils.GetLangString("English", "Deutsch"))
    End Sub

End Class
