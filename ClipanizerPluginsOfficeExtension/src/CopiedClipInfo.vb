Imports Clipanizer.Clips

''' <summary>
''' What the Excel text and Office object clip types take over from the host's info on a copy,
''' as the Word and Office text types do in place.
''' </summary>
Friend Module CopiedClipInfo

    ''' <summary>
    ''' The program's icons, when its file can be read, and the copy's process, window, formats,
    ''' creator and date.
    ''' </summary>
    Friend Sub FillFromCopy(ByVal ci As UnknownClipInfo, ByVal Params As ClipTypeIdentifyParams)
        ' Any failure while extracting the icon is swallowed, and the clip then uses the bundled
        ' icons.
        Try
            If IO.File.Exists(Params.ClipInfo.ApplicationProcessPath) Then
                Dim iconx As New AeroControls.IconExtractor(Params.ClipInfo.ApplicationProcessPath)
                Dim icon As Icon = iconx.GetIcon(0)
                ci.ApplicationIcon16 = AeroControls.IconExtractor.Get16pxIcon(icon).ToBitmap
                ci.ApplicationIcon32 = AeroControls.IconExtractor.Get32pxIcon(icon).ToBitmap
            End If
        Catch ex As Exception

        End Try

        ci.ApplicationProcess = Params.ClipInfo.ApplicationProcess
        ci.ApplicationDescription = Params.ClipInfo.ApplicationDescription
        ci.ApplicationProcessPath = Params.ClipInfo.ApplicationProcessPath
        ci.Window = Params.ClipInfo.Window
        ci.Formats = Params.ClipInfo.Formats
        ci.Creator = Params.ClipInfo.Creator
        ci.DateTime = Params.ClipInfo.DateTime
    End Sub

End Module
