''' <summary>
''' Shared registry of loaded plugins keyed by string; PluginSetting looks keys up here.
''' </summary>
Public Module Main

    Public Property LoadedPlugins As Dictionary(Of String, IPlugin)

End Module
