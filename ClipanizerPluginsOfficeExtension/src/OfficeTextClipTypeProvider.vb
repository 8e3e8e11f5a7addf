' Recognizes clipboard data that holds both HTML and text, copied from the excel, outlook,
' winword, powerpnt or MSPUB processes, and turns it into Office text clips. Identify gets the new
' data and the previous clip. It either drops a repeat copy, declines to capture when the
' CaptureOfficeText setting is False, or returns an OfficeTextClipInfo with the encoded HTML under
' the EncodedHtml key. CreateClip later rebuilds an OfficeTextClip only from info of that type, so
' the two methods meet through the info's type.
Imports Clipanizer.Clips

Public Class OfficeTextClipTypeProvider
    Implements IClipTypeProvider

    Public Function CreateClip(CreateParams As Clips.CreateClipParams) As Clips.Clip Implements Clips.IClipTypeProvider.CreateClip
        ' The info is held as the base type so the TypeOf test decides. Any other info yields
        ' Nothing, leaving the clip to another provider.
        Dim ci As UnknownClipInfo = CreateParams.ClipInfo
        If TypeOf ci Is OfficeTextClipInfo Then
            Return New OfficeTextClip(CreateParams.FilePath,
                                            CreateParams.ClipServer,
                                            CreateParams.ClipInfo,
                                            CreateParams.ExtendedClipInfoStream)
        End If
        Return Nothing
    End Function

    Public Function Identify(Params As Clips.ClipTypeIdentifyParams) As Clips.ClipTypeIdentifyInfo Implements Clips.IClipTypeProvider.Identify
        If Params.Data.GetDataPresent(DataFormats.Html) AndAlso Params.Data.ContainsText Then

            ' The excel, outlook, winword and powerpnt names are compared case-insensitively. Data
            ' from any process not listed falls through to Nothing at the end.
            If Params.ClipInfo.ApplicationProcess.ToLower = "excel" _
                OrElse Params.ClipInfo.ApplicationProcess.ToLower = "outlook" _
                OrElse Params.ClipInfo.ApplicationProcess.ToLower = "winword" _
                OrElse Params.ClipInfo.ApplicationProcess.ToLower = "powerpnt" _
                OrElse Params.ClipInfo.ApplicationProcess = "MSPUB" Then

                Dim s As String = Params.Data.GetData(DataFormats.Html)
                If s Is Nothing Then
                    Return Nothing
                End If

                ' Office HTML carries the office namespace URN, and data without it is rejected
                ' unless it comes from powerpnt or MSPUB. Example: HTML from excel without the URN
                ' returns Nothing, while the same HTML from powerpnt goes on.
                If s.Contains("urn:schemas-microsoft-com:office") = False _
                AndAlso Not Params.ClipInfo.ApplicationProcess.ToLower = "powerpnt" _
                AndAlso Not Params.ClipInfo.ApplicationProcess = "MSPUB" Then
                    Return Nothing
                End If

                ' This handles copy, paste, copy again. When the previous clip is an Office text
                ' clip with the same plain text, the (False, True) result treats the data as that
                ' clip repeated instead of storing a second one.
                If Params.PreviousClip IsNot Nothing AndAlso TypeOf Params.PreviousClip.ClipInfo Is OfficeTextClipInfo AndAlso TypeOf Params.PreviousClip Is OfficeTextClip Then
                    Dim ot As OfficeTextClip = Params.PreviousClip
                    If Params.Data.GetText = ot.GetDataObject(False, Nothing).GetText Then
                        Return New ClipTypeIdentifyInfo(False, True)
                    End If
                End If

                'Matching did not succeed. Create new clip.
                If Settings.Main.GetSetting("CaptureOfficeText", "True", "OfficeExtensionPack") = "False" Then
                    ' The setting is read as a string that defaults to True, so only the exact
                    ' text False turns capture off. The (True, False) result differs from the
                    ' duplicate result above.
                    Return New ClipTypeIdentifyInfo(True, False)
                End If

                Dim ci = New OfficeTextClipInfo

                If Params.ClipInfo.ApplicationProcess = "WINWORD" _
                            OrElse Params.ClipInfo.ApplicationProcess = "EXCEL" _
                            OrElse Params.ClipInfo.ApplicationProcess = "OUTLOOK" _
                            OrElse Params.ClipInfo.ApplicationProcess = "MSPUB" _
                            OrElse Params.ClipInfo.ApplicationProcess = "POWERPNT" Then
                    ' Icon extraction is best-effort: a missing executable or any exception leaves
                    ' both icons unset and identification goes on.
                    Try
                        If IO.File.Exists(Params.ClipInfo.ApplicationProcessPath) Then
                            Dim iconx As New AeroControls.IconExtractor(Params.ClipInfo.ApplicationProcessPath)
                            Dim icon As Icon = iconx.GetIcon(0)
                            ci.ApplicationIcon16 = AeroControls.IconExtractor.Get16pxIcon(icon).ToBitmap
                            ci.ApplicationIcon32 = AeroControls.IconExtractor.Get32pxIcon(icon).ToBitmap
                        End If
                    Catch ex As Exception

                    End Try
                End If

                ' The title is made from the plain text and is also passed in the identify result.
                ci.Title = Utils.MakeTitle(Params.Data.GetText, True)
                ci.ApplicationProcess = Params.ClipInfo.ApplicationProcess
                ci.ApplicationDescription = Params.ClipInfo.ApplicationDescription
                ci.ApplicationProcessPath = Params.ClipInfo.ApplicationProcessPath
                ci.Window = Params.ClipInfo.Window
                ci.Formats = Params.ClipInfo.Formats
                ci.Creator = Params.ClipInfo.Creator
                ci.DateTime = Params.ClipInfo.DateTime

                ' Text that is a link once trimmed is kept as the clip's link.
                If Utils.IsLink(Params.Data.GetText.Trim) Then
                    ci.Link = Params.Data.GetText.Trim
                End If

                ' The HTML is not stored in the info. It travels as an extended field under
                ' EncodedHtml, which is saved with the clip.
                Dim extendedinfo As New Dictionary(Of String, Object)
                extendedinfo.Add("EncodedHtml", Params.EncodedHtml)

                Return New ClipTypeIdentifyInfo(ci, ci.Title, extendedinfo, Nothing)

            End If

        End If

        Return Nothing
    End Function
End Class
