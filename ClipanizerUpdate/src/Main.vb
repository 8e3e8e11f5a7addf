Imports System.IO

Public Module Main

    ''' <summary>
    ''' Clipanizer starts the updater as: ClipanizerUpdate.exe ZIPURL PROGRAMFOLDER.
    ''' </summary>
    Public Sub Main(ByVal Args As String())
        Dim form As New frmUpdate
        form.ZipUrl = Args(0)
        form.pathExeDir = Args(1)
        Application.Run(form)
    End Sub

    ''' <summary>
    ''' The German text when Clipanizer's language is German: key Lang in section General of its
    ''' settings.cfg, "de" or "en", else the installed UI culture, as ClipanizerSettings decides.
    ''' </summary>
    Public Function GetString(ByVal English As String, ByVal German As String) As String
        Dim settings As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Clipanizer", "settings.cfg")
        Select Case frmUpdate.INI_Read("General", "Lang", "Auto", settings)
            Case "de"
                Return German
            Case "en"
                Return English
        End Select
        Return If(Globalization.CultureInfo.InstalledUICulture.ToString.StartsWith("de"), German, English)
    End Function

End Module
