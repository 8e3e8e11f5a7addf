' Recognizes HTML clipboard data without an image from the winword process and turns it into a
' Word text clip. Identify filters the data and drops a single-format drawing copy or a repeat of
' the previous Word text clip. It then honors the CaptureWordText setting and builds a
' WordTextClipInfo, storing the encoded HTML under EncodedHtml. CreateClip turns saved info of
' that type back into a WordTextClip and leaves other info to other providers.
Imports Clipanizer.Clips

Public Class WordTextClipTypeProvider
    Implements IClipTypeProvider

    Public Function CreateClip(CreateParams As Clips.CreateClipParams) As Clips.Clip Implements Clips.IClipTypeProvider.CreateClip
        Dim ci As UnknownClipInfo = CreateParams.ClipInfo
        If TypeOf ci Is WordTextClipInfo Then
            Return New WordTextClip(CreateParams.FilePath,
                                            CreateParams.ClipServer,
                                            CreateParams.ClipInfo,
                                            CreateParams.ExtendedClipInfoStream)
        End If
        Return Nothing
    End Function

    Public Function Identify(Params As Clips.ClipTypeIdentifyParams) As Clips.ClipTypeIdentifyInfo Implements Clips.IClipTypeProvider.Identify
        ' Data that holds an image is left to other providers, so a picture copied from the same
        ' process is not taken as text.
        If Params.Data.GetDataPresent(DataFormats.Html) AndAlso Not Params.Data.ContainsImage Then

            Dim s As String = Params.Data.GetData(DataFormats.Html)
            If s Is Nothing Then
                Return Nothing
            End If

            If Params.ClipInfo.ApplicationProcess.ToLower = "winword" Then

                ' When Art::GVML ClipFormat is the only format, the data gets the same result as a
                ' duplicate and is not captured as a new clip.
                If Params.Data.GetFormats.Length = 1 AndAlso Params.Data.GetFormats.Contains("Art::GVML ClipFormat") Then
                    Return New ClipTypeIdentifyInfo(False, True)
                End If

                'Check for duplicate for Copy-Paste-Copy
                If Params.PreviousClip IsNot Nothing AndAlso TypeOf Params.PreviousClip.ClipInfo Is WordTextClipInfo AndAlso TypeOf Params.PreviousClip Is WordTextClip Then
                    Dim wt As WordTextClip = Params.PreviousClip
                    ' Both sides are compared in trimmed form, so pasting a clip and copying it
                    ' again does not store it twice.
                    If Utils.TrimHtml(s) = wt.GetHtml(True) Then
                        Return New ClipTypeIdentifyInfo(False, True)
                    End If
                End If

                'Matching did not succeed. Create new clip.
                If Settings.Main.GetSetting("CaptureWordText", "True", "OfficeExtensionPack") = "False" Then
                    ' Only the exact string False disables capture; any other stored value, or
                    ' none, keeps the default True.
                    Return New ClipTypeIdentifyInfo(True, False)
                End If

                ' Text is checked after the duplicate and setting steps. HTML without text still
                ' goes through those steps but never becomes a clip.
                If Params.Data.ContainsText = False Then
                    Return Nothing
                End If

                Dim ci = New WordTextClipInfo

                Try
                    If IO.File.Exists(Params.ClipInfo.ApplicationProcessPath) Then
                        Dim iconx As New AeroControls.IconExtractor(Params.ClipInfo.ApplicationProcessPath)
                        Dim icon As Icon = iconx.GetIcon(0)
                        ci.ApplicationIcon16 = AeroControls.IconExtractor.Get16pxIcon(icon).ToBitmap
                        ci.ApplicationIcon32 = AeroControls.IconExtractor.Get32pxIcon(icon).ToBitmap
                    End If
                Catch ex As Exception

                End Try

                ci.Title = Utils.MakeTitle(Params.Data.GetText, True)
                ci.ApplicationProcess = Params.ClipInfo.ApplicationProcess
                ci.ApplicationDescription = Params.ClipInfo.ApplicationDescription
                ci.ApplicationProcessPath = Params.ClipInfo.ApplicationProcessPath
                ci.Window = Params.ClipInfo.Window
                ci.Formats = Params.ClipInfo.Formats
                ci.Creator = Params.ClipInfo.Creator
                ci.DateTime = Params.ClipInfo.DateTime

                If Utils.IsLink(Params.Data.GetText.Trim) Then
                    ci.Link = Params.Data.GetText.Trim
                End If

                Dim extendedinfo As New Dictionary(Of String, Object)
                ' WordTextClip.GetEncodedHtml reads this value back from the clip file's custom
                ' fields.
                extendedinfo.Add("EncodedHtml", Params.EncodedHtml)

                Return New ClipTypeIdentifyInfo(ci, ci.Title, extendedinfo, Nothing)

            End If

        End If

        Return Nothing
    End Function
End Class
