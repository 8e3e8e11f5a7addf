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
                FillFromCopy(ci, Params)

                ci.Title = Utils.MakeTitle(Params.Data.GetText, True)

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
