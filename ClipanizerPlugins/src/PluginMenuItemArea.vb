''' <summary>
''' Lists the areas a PluginMenuItem can name in its Area list.
''' </summary>
Public Enum PluginMenuItemArea
    ContextMain
    ContextLibrary
    MenuLibrary
    MenuViewer
End Enum
