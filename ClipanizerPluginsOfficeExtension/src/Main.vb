' Describes the plugin to the host through IPlugin: fixed metadata, icons from the project
' resources, a localized description and the providers it contributes. The provider properties and
' SettingsPage build new instances on every read, so the host gets fresh objects each time it
' asks. Four clip type providers handle Office object and text clips, and one paste format
' provider and one save format provider handle pasting and saving. Menu items and content views
' are left as Nothing. Initialize and ApplicationExit do no work, so the plugin keeps no state
' between them.
Imports Clipanizer.Settings

Public Class Main
    Implements IPlugin

    Public ReadOnly Property Author As String Implements IPlugin.Author
        Get
            Return "John Sample"
        End Get
    End Property

    Public ReadOnly Property Company As String Implements IPlugin.Company
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Copyright As Copyright Implements IPlugin.Copyright
        Get
            Return New Copyright("John Sample", 2012)
        End Get
    End Property

    Public ReadOnly Property Email As String Implements IPlugin.Email
        Get
            Return "author@clipboardtool.example"
        End Get
    End Property

    Public ReadOnly Property Icon16 As System.Drawing.Image Implements IPlugin.Icon16
        Get
            Return My.Resources.office16
        End Get
    End Property

    Public ReadOnly Property Icon32 As System.Drawing.Image Implements IPlugin.Icon32
        Get
            Return My.Resources.office32
        End Get
    End Property

    Public Sub Initialize() Implements IPlugin.Initialize

    End Sub

    Public ReadOnly Property License As String Implements IPlugin.License
        Get
            Return "Freeware"
        End Get
    End Property

    Public ReadOnly Property MenuItems As System.Collections.Generic.List(Of PluginMenuItem) Implements IPlugin.MenuItems
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Name As String Implements IPlugin.Name
        Get
            Return "Office Extension Pack"
        End Get
    End Property

    Public ReadOnly Property ReleaseDate As Date Implements IPlugin.ReleaseDate
        Get
            Return New Date(2012, 5, 19)
        End Get
    End Property

    Public ReadOnly Property SettingsPage As Settings.ISettingsPage Implements IPlugin.SettingsPage
        Get
            ' A new page is returned on every read, so no page object is shared between uses.
            Return New SettingsPage
        End Get
    End Property

    Public ReadOnly Property Url As String Implements IPlugin.Url
        Get
            Return "http://www.clipboardtool.example"
        End Get
    End Property

    Public ReadOnly Property Version As System.Version Implements IPlugin.Version
        Get
            Return New Version(1, 0, 1, 0)
        End Get
    End Property

    Public ReadOnly Property Description As String Implements IPlugin.Description
        Get
            ' GetLangString picks between the English and the German text, the same pairing used
            ' for each localized string in these files.
            Return Utils.GetLangString("The Office Extension Pack adds support for Microsoft Office objects and text.",
                                       "Das Office Extension Pack fügt neue Clip-Formate für Microsoft-Office-Text und -Objekte hinzu.")
        End Get
    End Property

    Public ReadOnly Property ClipTypeProviders As Clips.IClipTypeProvider() Implements IPlugin.ClipTypeProviders
        Get
            ' Both the OfficeText and WordText providers can accept HTML copied from the winword
            ' process. Which one claims such data may therefore depend on how the host walks this
            ' list.
            Return New Clips.IClipTypeProvider() _
            {New OfficeObjectClipTypeProvider,
             New OfficeTextClipTypeProvider,
             New WordTextClipTypeProvider,
             New ExcelTextClipTypeProvider}
        End Get
    End Property

    Public ReadOnly Property ContentViewProviders As IContentViewProvider() Implements IPlugin.ContentViewProviders
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property PasteFormatProviders As IPasteFormatProvider() Implements IPlugin.PasteFormatProviders
        Get
            Return New IPasteFormatProvider() _
                {New Clipanizer.Plugins.OfficeExtensionPack.PasteFormatProvider}
        End Get
    End Property

    Public ReadOnly Property SaveFormatProviders As ISaveFormatProvider() Implements IPlugin.SaveFormatProviders
        Get
            Return New ISaveFormatProvider() _
                {New Clipanizer.Plugins.OfficeExtensionPack.SaveFormatProvider}
        End Get
    End Property

    Public Sub ApplicationExit() Implements IPlugin.ApplicationExit

    End Sub
End Class
