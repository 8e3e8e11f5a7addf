' Settings page choosing which Office clip kinds get captured. Initialize labels four checkboxes
' through GetLangString with English and German text, then loads their states. Finalize returns
' the same four keys in the OfficeExtensionPack section, so each flag round-trips through the
' page.
Imports Clipanizer.Settings
Imports AeroControls.Utils

Public Class SettingsPage
    Implements ISettingsPage

    ''' <summary>
    ''' Called from SettingsPage_Load, so fonts are normalized each time the form loads.
    ''' </summary>
    Public Sub loading()
        NormalizeFont(Me, True)
    End Sub

    Public Function Finalize() As System.Collections.Generic.List(Of Clipanizer.Settings.Setting) Implements Clipanizer.Settings.ISettingsPage.Finalize
        Dim settings As New List(Of Clipanizer.Settings.Setting)

        ' Checked.ToString yields True or False, which CBool in Initialize reads back.
        settings.Add(New Clipanizer.Settings.Setting("CaptureWordText", cbWord.Checked.ToString, "OfficeExtensionPack"))
        settings.Add(New Clipanizer.Settings.Setting("CaptureExcelText", cbExcel.Checked.ToString, "OfficeExtensionPack"))
        settings.Add(New Clipanizer.Settings.Setting("CaptureOfficeText", cbOfficeText.Checked.ToString, "OfficeExtensionPack"))
        settings.Add(New Clipanizer.Settings.Setting("CaptureOfficeObjects", cbOfficeObjects.Checked.ToString, "OfficeExtensionPack"))

        Return settings
    End Function

    Public Sub Initialize() Implements Clipanizer.Settings.ISettingsPage.Initialize
        lblTitle.Text = GetLangString("Capture the following clip types:", "Diese Clip-Typen erfassen:")
        cbWord.Text = GetLangString("Word Text", "Word-Text")
        cbExcel.Text = GetLangString("Excel Text", "Excel-Text")
        cbOfficeText.Text = GetLangString("Office Text (all other MS Office applications)", "Office-Text (alle anderen MS-Office-Anwendungen)")
        cbOfficeObjects.Text = GetLangString("Office Objects", "Office-Objekte")

        ' Lets each following load fail on its own: an unparsable stored value leaves that
        ' checkbox unchanged while the rest still load.
        On Error Resume Next

        ' Each read passes True as the fallback value, so all four kinds are captured until turned
        ' off.
        cbWord.Checked = CBool(Settings.Main.GetSetting("CaptureWordText", "True", "OfficeExtensionPack"))
        cbExcel.Checked = CBool(Settings.Main.GetSetting("CaptureExcelText", "True", "OfficeExtensionPack"))
        cbOfficeText.Checked = CBool(Settings.Main.GetSetting("CaptureOfficeText", "True", "OfficeExtensionPack"))
        cbOfficeObjects.Checked = CBool(Settings.Main.GetSetting("CaptureOfficeObjects", "True", "OfficeExtensionPack"))
    End Sub

    Public ReadOnly Property RequireRestart() As Boolean Implements Clipanizer.Settings.ISettingsPage.RequireRestart
        Get
            ' Saved changes are reported as not needing a restart.
            Return False
        End Get
    End Property

    Public Function ToControl() As System.Windows.Forms.Control Implements Clipanizer.Settings.ISettingsPage.ToControl
        ' The page itself is the control the host displays.
        Return Me
    End Function

    Private Sub SettingsPage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        loading()
    End Sub
End Class
