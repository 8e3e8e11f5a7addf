Imports Clipanizer.Clips

''' <summary>
''' Turns objects copied from EXCEL, OUTLOOK, WINWORD, POWERPNT or MSPUB (shapes, drawings,
''' embedded objects) into OfficeObjectClip.
''' </summary>
Public Class OfficeObjectClipTypeProvider
    Implements IClipTypeProvider

    Public Function CreateClip(CreateParams As Clips.CreateClipParams) As Clips.Clip Implements Clips.IClipTypeProvider.CreateClip
        Dim ci As UnknownClipInfo = CreateParams.ClipInfo
        If TypeOf ci Is OfficeObjectClipInfo Then
            Return New OfficeObjectClip(CreateParams.FilePath,
                                            CreateParams.ClipServer,
                                            CreateParams.ClipInfo,
                                            CreateParams.ExtendedClipInfoStream)
        End If
        Return Nothing
    End Function

    Public Function Identify(Params As Clips.ClipTypeIdentifyParams) As Clips.ClipTypeIdentifyInfo Implements Clips.IClipTypeProvider.Identify
        Dim process As String = Params.ClipInfo.ApplicationProcess.ToUpper
        If process = "EXCEL" OrElse process = "OUTLOOK" OrElse process = "WINWORD" OrElse process = "POWERPNT" OrElse process = "MSPUB" Then

            Dim formats As String() = Params.Data.GetFormats
            If formats.Contains("Office Drawing Shape Format") OrElse formats.Contains("Art::GVML ClipFormat") OrElse formats.Contains("Embedded Object") Then

                ' The same picture as the previous Office object is a duplicate.
                If Params.PreviousClip IsNot Nothing AndAlso TypeOf Params.PreviousClip.ClipInfo Is OfficeObjectClipInfo AndAlso TypeOf Params.PreviousClip Is OfficeObjectClip Then
                    Dim oo As OfficeObjectClip = Params.PreviousClip
                    If AeroControls.Utils.BitmapsEqual(OfficeObjectClip.GetImage(Params.Data), oo.GetImage) Then
                        Return New ClipTypeIdentifyInfo(False, True)
                    End If
                End If

                'Matching did not succeed. Create new clip.
                If Settings.Main.GetSetting("CaptureOfficeObjects", "True", "OfficeExtensionPack") = "False" Then
                    Return New ClipTypeIdentifyInfo(True, False)
                End If

                Dim ci = New OfficeObjectClipInfo
                FillFromCopy(ci, Params)

                ' An object that comes with text is titled by it; else the clip's own title is used.
                If Params.Data.ContainsText Then ci.Title = Utils.MakeTitle(Params.Data.GetText, True)

                Return New ClipTypeIdentifyInfo(ci, ci.Title, Nothing, Nothing)

            End If

        End If

        Return Nothing
    End Function
End Class
