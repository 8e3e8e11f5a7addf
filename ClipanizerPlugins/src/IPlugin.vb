' Defines everything a plugin exposes: descriptive metadata and icons, a settings page, menu
' items, and arrays of providers for clip types, paste formats, save formats and content views.
' Each provider array is typed to one of the provider interfaces, and the host uses them per clip.
' Initialize and ApplicationExit are the two lifecycle hooks a plugin must implement.
Imports System.Drawing
Imports Clipanizer.Clips
Imports Clipanizer.Settings

Public Interface IPlugin

    ReadOnly Property Name As String
    ReadOnly Property Version As Version
    ReadOnly Property ReleaseDate As Date

    ReadOnly Property Author As String
    ReadOnly Property Company As String
    ReadOnly Property Copyright As Copyright
    ReadOnly Property License As String

    ReadOnly Property Url As String
    ReadOnly Property Email As String

    ReadOnly Property Description As String
    ReadOnly Property Icon16 As Image
    ReadOnly Property Icon32 As Image

    ReadOnly Property SettingsPage As ISettingsPage

    ReadOnly Property MenuItems As List(Of PluginMenuItem)
    ReadOnly Property ClipTypeProviders As IClipTypeProvider()
    ReadOnly Property PasteFormatProviders As IPasteFormatProvider()
    ReadOnly Property SaveFormatProviders As ISaveFormatProvider()
    ReadOnly Property ContentViewProviders As IContentViewProvider()

    Sub Initialize()
    Sub ApplicationExit()

End Interface
