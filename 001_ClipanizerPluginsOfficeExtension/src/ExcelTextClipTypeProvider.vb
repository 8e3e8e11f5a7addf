Imports Clipanizer.Clips

''' <summary>
''' Turns HTML-plus-text copies from EXCEL into ExcelTextClip.
''' </summary>
Public Class ExcelTextClipTypeProvider
    Implements IClipTypeProvider

    Public Function CreateClip(CreateParams As Clips.CreateClipParams) As Clips.Clip Implements Clips.IClipTypeProvider.CreateClip
        Dim ci As UnknownClipInfo = CreateParams.ClipInfo
        If TypeOf ci Is ExcelTextClipInfo Then
            Return New ExcelTextClip(CreateParams.FilePath,
                                            CreateParams.ClipServer,
                                            CreateParams.ClipInfo,
                                            CreateParams.ExtendedClipInfoStream)
        End If
        Return Nothing
    End Function

    Public Function Identify(Params As Clips.ClipTypeIdentifyParams) As Clips.ClipTypeIdentifyInfo Implements Clips.IClipTypeProvider.Identify
        ' Excel copies carry a picture of the cells too, so an image does not exclude them.
        If Params.Data.GetDataPresent(DataFormats.Html) AndAlso Params.Data.ContainsText Then

            If Params.ClipInfo.ApplicationProcess.ToLower = "excel" Then

                'Check for duplicate for Copy-Paste-Copy
                If Params.PreviousClip IsNot Nothing AndAlso TypeOf Params.PreviousClip.ClipInfo Is ExcelTextClipInfo AndAlso TypeOf Params.PreviousClip Is ExcelTextClip Then
                    Dim et As ExcelTextClip = Params.PreviousClip
                    If Params.Data.GetText = et.GetText Then
                        Return New ClipTypeIdentifyInfo(False, True)
                    End If
                End If

                'Matching did not succeed. Create new clip.
                If Settings.Main.GetSetting("CaptureExcelText", "True", "OfficeExtensionPack") = "False" Then
                    Return New ClipTypeIdentifyInfo(True, False)
                End If

                Dim ci = New ExcelTextClipInfo

                ' Any failure while extracting the icon is swallowed, and the clip then uses
                ' the bundled icons.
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
                extendedinfo.Add("EncodedHtml", Params.EncodedHtml)

                Return New ClipTypeIdentifyInfo(ci, ci.Title, extendedinfo, Nothing)

            End If

        End If

        Return Nothing
    End Function
End Class
