Imports System.Text.RegularExpressions

Public Module Utils

    ''' <summary>
    ''' The HTML without the clipboard's HTML Format description (its leading "Name:value" lines,
    ''' such as Version, StartHTML, EndHTML, StartFragment and EndFragment).
    ''' </summary>
    Public Function TrimHtml(ByVal Html As String) As String
        If Html Is Nothing Then Return Nothing
        Return Regex.Replace(Html, "^(?:[A-Za-z]+:[^\r\n]*(?:\r\n|\r|\n))+", "")
    End Function

    ''' <summary>
    ''' A clip's title from its text: the first line that is not blank, or with FirstLine False the
    ''' whole text on one line; longer than 100 characters, it is cut and ends in "...".
    ''' </summary>
    Public Function MakeTitle(ByVal Text As String, ByVal FirstLine As Boolean) As String
        Dim lines As String() = Text.Split({vbCrLf, vbCr, vbLf}, StringSplitOptions.None)
        Dim title As String
        If FirstLine Then
            title = If(lines.FirstOrDefault(Function(line) line.Trim <> ""), "").Trim
        Else
            title = String.Join(" ", lines).Trim
        End If
        If title.Length > 100 Then title = title.Substring(0, 100) & "..."
        Return title
    End Function

    ''' <summary>
    ''' True when the whole text is one http, https, ftp or file address, or a "www." address.
    ''' </summary>
    Public Function IsLink(ByVal Text As String) As Boolean
        Return Text IsNot Nothing AndAlso Regex.IsMatch(Text, "^(?:(?:https?|ftp|file)://|www\.)\S+$", RegexOptions.IgnoreCase)
    End Function

End Module
