Imports System.IO
Imports System.Text
Imports Clipanizer.Clips
Imports Clipanizer.Plugins

''' <summary>
''' Does Clipanizer's part with the Office Extension Pack: loads the plug-in, hands it copies,
''' stores the clips it makes in the clip folder, and asks it how to paste and save them.
''' </summary>
Public Module Host

    Public ReadOnly ClipFolder As String = Path.Combine(Clipanizer.Settings.Main.AppDataPath, "Clips")

    Public Sub Main(ByVal Args As String())
        Dim plugin As IPlugin = LoadPlugin()
        Console.WriteLine("{0} {1}, {2}", plugin.Name, plugin.Version, plugin.Copyright)
        Console.WriteLine(plugin.Description)
        Select Case If(Args.Length > 0, Args(0), "")
            Case "copy"
                Dim result As String = Copy(plugin, Args(1), Args.Skip(2).ToArray)
                Console.WriteLine(If(result, "No Office copy: no clip type took it."))
                If File.Exists(result) Then Describe(Reopen(plugin, result))
            Case "paste"
                Paste(plugin, NewestClip(plugin), Args(1))
            Case "save"
                Save(plugin, NewestClip(plugin), Args(1))
            Case "settings"
                ShowSettings(plugin)
        End Select
        plugin.ApplicationExit()
    End Sub

    ''' <summary>
    ''' Loads the plug-in from the host's folder, registers it under "OfficeExtensionPack" and
    ''' initializes it.
    ''' </summary>
    Public Function LoadPlugin() As IPlugin
        Dim assembly = Reflection.Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ClipanizerPluginsOfficeExtension.dll"))
        Dim type As Type = assembly.GetTypes.First(Function(t) GetType(IPlugin).IsAssignableFrom(t))
        Dim plugin = DirectCast(Activator.CreateInstance(type), IPlugin)
        Clipanizer.Plugins.Main.LoadedPlugins = New Dictionary(Of String, IPlugin) From {{"OfficeExtensionPack", plugin}}
        plugin.Initialize()
        Return plugin
    End Function

    ''' <summary>
    ''' A copy from Process (written PROCESS=PROGRAMFILE to name its program file) with the data of
    ''' each "FORMAT=FILE". The first clip type that answers decides: "ignored", "duplicate", or
    ''' the path of the new clip file; Nothing when none answers.
    ''' </summary>
    Public Function Copy(ByVal Plugin As IPlugin, ByVal Process As String, ByVal Files As String()) As String
        Dim data As New DataObject
        For Each file As String In Files
            Dim format As String = file.Substring(0, file.IndexOf("="c))
            Dim filePath As String = file.Substring(format.Length + 1)
            Select Case format
                Case DataFormats.Text, DataFormats.UnicodeText, DataFormats.Html, DataFormats.Rtf
                    data.SetData(format, IO.File.ReadAllText(filePath, Encoding.UTF8))
                Case DataFormats.Bitmap
                    data.SetData(format, New Bitmap(filePath))
                Case Else
                    data.SetData(format, New MemoryStream(IO.File.ReadAllBytes(filePath)))
            End Select
        Next
        Dim info As New UnknownClipInfo With {.ApplicationProcess = Process.Split("="c)(0), .Window = Process.Split("="c)(0),
                                              .Formats = data.GetFormats, .DateTime = Date.Now}
        If Process.Contains("=") Then info.ApplicationProcessPath = Process.Substring(Process.IndexOf("="c) + 1)

        Dim params As New ClipTypeIdentifyParams With {.Data = data, .ClipInfo = info, .PreviousClip = NewestClip(Plugin),
                                                       .EncodedHtml = data.GetData(DataFormats.Html)}
        For Each provider As IClipTypeProvider In Plugin.ClipTypeProviders
            Dim answer As ClipTypeIdentifyInfo = provider.Identify(params)
            If answer Is Nothing Then Continue For
            If answer.Ignore Then Return "ignored"
            If answer.Duplicate Then Return "duplicate"
            Directory.CreateDirectory(ClipFolder)
            Dim clipPath As String = Path.Combine(ClipFolder, Date.Now.ToString("yyyyMMddHHmmssfffffff") & ".clip")
            Serializer.SaveClipFile(clipPath, answer.ClipInfo, If(answer.Data, data), answer.ExtendedInfo)
            Return clipPath
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The stored clip, made by the clip type that knows its info.
    ''' </summary>
    Public Function Reopen(ByVal Plugin As IPlugin, ByVal ClipPath As String) As Clip
        Dim params As New CreateClipParams With {.FilePath = New FileInfo(ClipPath),
                                                 .ClipInfo = DirectCast(Serializer.LoadClipFile(ClipPath), ClipFile).ClipInfo}
        Return Plugin.ClipTypeProviders.Select(Function(provider) provider.CreateClip(params)).FirstOrDefault(Function(clip) clip IsNot Nothing)
    End Function

    Public Function NewestClip(ByVal Plugin As IPlugin) As Clip
        If Not Directory.Exists(ClipFolder) Then Return Nothing
        Dim newest As String = Directory.GetFiles(ClipFolder, "*.clip").OrderBy(Function(name) name).LastOrDefault
        Return If(newest Is Nothing, Nothing, Reopen(Plugin, newest))
    End Function

    Private Sub Describe(ByVal Clip As Clip)
        Console.WriteLine("{0}: {1}", Clip, Clip.GetTitle)
        Console.WriteLine("Description: " & Clip.GetDescription)
        If Clip.GetDetails IsNot Nothing Then
            For Each detail In Clip.GetDetails
                Console.WriteLine("{0}: {1}", detail.Key, detail.Value)
            Next
        End If
        If TypeOf Clip Is ITextContainer Then Console.WriteLine("Text: " & DirectCast(Clip, ITextContainer).GetText)
        If TypeOf Clip Is ILinkContainer AndAlso DirectCast(Clip, ILinkContainer).HasLink Then Console.WriteLine("Link: " & DirectCast(Clip, ILinkContainer).GetLink)
        If TypeOf Clip Is IHtmlContainer Then Console.WriteLine("HTML: " & DirectCast(Clip, IHtmlContainer).GetHtml(True))
        If TypeOf Clip Is IImageContainer Then Console.WriteLine("Image: " & DirectCast(Clip, IImageContainer).HasImage)
    End Sub

    ''' <summary>
    ''' Shows the paste formats of the clip and places its standard formats for the process on the
    ''' clipboard.
    ''' </summary>
    Public Sub Paste(ByVal Plugin As IPlugin, ByVal Clip As Clip, ByVal Process As String)
        For Each provider As IPasteFormatProvider In Plugin.PasteFormatProviders
            For Each choice As PasteDataFormats In If(provider.GetPasteFormats(Clip), New List(Of PasteDataFormats))
                Console.WriteLine("Paste as {0}: {1}", choice.Name, String.Join(", ", choice.Formats))
            Next
            Dim formats As List(Of String) = provider.GetStandardFormats(Clip, New StandardFormatArgs With {.CurrentProcess = Process})
            Console.WriteLine("Standard formats in {0}: {1}", Process, If(formats Is Nothing, "none", String.Join(", ", formats)))
            If formats IsNot Nothing Then
                Clip.GetDataObject(True, formats)
                Console.WriteLine("Clipboard: " & String.Join(", ", Clipboard.GetDataObject.GetFormats(False)))
            End If
        Next
    End Sub

    Public Sub Save(ByVal Plugin As IPlugin, ByVal Clip As Clip, ByVal Folder As String)
        For Each provider As ISaveFormatProvider In Plugin.SaveFormatProviders.Where(Function(p) p.IsPreferredFileAvailable(Clip))
            Dim saver As IPreferredFileSaver = provider.GetPreferredFileSaver(Clip)
            Dim name As String = If(AeroControls.Utils.ContainsIllegalPathChars(Clip.GetTitle), Clip.ToString, Clip.GetTitle)
            Dim filePath As String = Path.Combine(Folder, name & "." & saver.Extension)
            Console.WriteLine("{0}: {1}", filePath, saver.SaveToFile(filePath))
        Next
    End Sub

    ''' <summary>
    ''' The plug-in's settings page in a window; OK saves its settings.
    ''' </summary>
    Private Sub ShowSettings(ByVal Plugin As IPlugin)
        Dim page As Clipanizer.Settings.ISettingsPage = Plugin.SettingsPage
        page.Initialize()
        Dim form As New Form With {.Text = Plugin.Name, .ClientSize = New Size(434, 200)}
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
        buttons.Controls.AddRange({cancel, ok})
        Dim control As Control = page.ToControl
        control.Dock = DockStyle.Fill
        form.Controls.AddRange({control, buttons})
        form.AcceptButton = ok
        form.CancelButton = cancel
        If form.ShowDialog() = DialogResult.OK Then
            For Each setting In page.Finalize()
                setting.Save()
            Next
        End If
    End Sub

End Module
