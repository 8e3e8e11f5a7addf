' Saves and reads settings under the key a plugin is registered with in Main.LoadedPlugins.
Imports Clipanizer.Settings
Public Class PluginSetting
    Inherits Setting

    Sub New(ByVal _Name As String, ByVal _Value As String, ByVal _Plugin As IPlugin)
        ' The key is found by the plugin's index among the dictionary values; an unregistered
        ' plugin gives index -1, and ElementAt then throws.
        MyBase.New(_Name, _Value, Main.LoadedPlugins.Keys.ElementAt(Main.LoadedPlugins.Values.ToList.IndexOf(_Plugin)))
    End Sub

    Public Shared Function GetSetting(ByVal Name As String, ByVal DefaultValue As String, ByVal Plugin As IPlugin) As String
        Return Settings.Main.GetSetting(Name, DefaultValue, Main.LoadedPlugins.Keys.ElementAt(Main.LoadedPlugins.Values.ToList.IndexOf(Plugin)))
    End Function

End Class
