' Represents a stored HTML text clip and exposes it to the host as text, link and HTML. The clip
' info captured at identify time supplies the title, window description, link and application
' icons. Plain text and HTML come from the clip's data object, and the encoded HTML comes from the
' clip file's EncodedHtml custom field. The protected constructor lets derived clips reuse all of
' this while changing only the English and German type name used by GetTitle and ToString.
Imports System.Windows.Forms
Imports Clipanizer.Settings

Public Class WordTextClip
    Inherits Clips.Clip
    Implements Clips.ITextContainer
    Implements Clips.ILinkContainer
    Implements Clips.IHtmlContainer

    Sub New(filepath As IO.FileInfo, clipserver As Clips.IClipServer, clipinfo As WordTextClipInfo, extendedinfostream As System.IO.Stream)
        MyBase.New(filepath, clipserver, clipinfo, extendedinfostream)
        _Info = clipinfo
    End Sub
    Sub New(filepath As IO.FileInfo, clipinfo As WordTextClipInfo, extendedinfostream As System.IO.Stream)
        MyBase.New(filepath, clipinfo, extendedinfostream)
        _Info = clipinfo
    End Sub
    ''' <summary>
    ''' For OfficeTextClip and ExcelTextClip, which differ from this clip only in the name of their
    ''' type, in English and German.
    ''' </summary>
    Protected Sub New(filepath As IO.FileInfo, clipserver As Clips.IClipServer, clipinfo As Clips.HtmlClipInfo, extendedinfostream As System.IO.Stream,
                      english As String, german As String)
        MyBase.New(filepath, clipserver, clipinfo, extendedinfostream)
        _Info = clipinfo
        _English = english
        _German = german
    End Sub

    ''' <summary>
    ''' Typed as the shared base so each constructor can store its info here. The getters below all
    ''' read from this field.
    ''' </summary>
    Private _Info As Clips.HtmlClipInfo
    ''' <summary>
    ''' These defaults are used by the public constructors, and the protected one overwrites both.
    ''' </summary>
    Private _English As String = "Word Text"
    Private _German As String = "Word-Text"

    Public Overrides Function GetDescription() As String
        ' The description is the window value captured with the clip, not the clip's content.
        Return _Info.Window
    End Function

    Public Overrides Function GetDetails() As System.Collections.Generic.Dictionary(Of String, String)
        If HasLink Then
            Dim dc = New Dictionary(Of String, String)
            dc.Add("Link", _Info.Link)
            Return dc
        Else
            Return Nothing
        End If
    End Function

    Public Overrides Function GetIcon16() As System.Drawing.Image
        ' Both icons must be present before either is used. If only one was extracted, the clip
        ' shows the resource pair rather than a mixed set.
        If _Info.ApplicationIcon16 IsNot Nothing AndAlso _Info.ApplicationIcon32 IsNot Nothing Then
            Return _Info.ApplicationIcon16
        Else
            Return My.Resources.officetext16
        End If
    End Function

    Public Overrides Function GetIcon32(Optional ThumbnailIfAvailable As Boolean = False) As System.Drawing.Image
        If _Info.ApplicationIcon16 IsNot Nothing AndAlso _Info.ApplicationIcon32 IsNot Nothing Then
            Return _Info.ApplicationIcon32
        Else
            Return My.Resources.officetext32
        End If
    End Function

    Public Overrides Function GetTitle() As String
        ' A missing title falls back to the localized name of the type ("Word Text").
        If _Info.Title IsNot Nothing Then
            Return _Info.Title
        Else
            Return Utils.GetLangString(_English, _German)
        End If
    End Function

    Public Overrides Function ToString() As String
        Return Utils.GetLangString(_English, _German)
    End Function

    Public Function GetText() As String Implements Clips.ITextContainer.GetText
        ' Plain text is read from the data object on each call. HasText is always True because the
        ' Word identify step only creates clips from data that contains text.
        Return GetDataObject(False, Nothing).GetText
    End Function

    Public ReadOnly Property HasText As Boolean Implements Clips.ITextContainer.HasText
        Get
            Return True
        End Get
    End Property

    Public Function GetLink() As String Implements Clips.ILinkContainer.GetLink
        Return _Info.Link
    End Function

    Public ReadOnly Property HasLink As Boolean Implements Clips.ILinkContainer.HasLink
        Get
            ' A link exists only when identify found that the trimmed text was a link.
            If _Info.Link IsNot Nothing Then Return True Else Return False
        End Get
    End Property

    Public Function GetEncodedHtml(ByVal Trim As Boolean) As String Implements Clips.IHtmlContainer.GetEncodedHtml
        Try
            ' The clip file is loaded from disk on each call. Any exception, including a missing
            ' field, returns a fixed message string instead of throwing.
            Dim clipfile As Clips.IClipFile = Clips.Serializer.LoadClipFile(ClipFilePath.FullName)
            Dim html As String = clipfile.CustomFields("EncodedHtml")
            If Trim Then html = Clips.Utils.TrimHtml(html)
            ' Dropping the reference and forcing a collection releases the loaded clip file's
            ' memory at once.
            clipfile = Nothing
            GC.Collect()
            Return html
        Catch ex As Exception
            Return "Encoded HTML failed to load."
        End Try
    End Function

    Public Function GetHtml(Trim As Boolean) As String Implements Clips.IHtmlContainer.GetHtml
        Try
            Dim clipfile As Clips.IClipFile = Clips.Serializer.LoadClipFile(ClipFilePath.FullName)
            ' The returned HTML is the data object's HTML Format. With Trim it goes through
            ' TrimHtml, the form WordTextClipTypeProvider compares against when checking for
            ' duplicates.
            Dim html As String = GetDataObject(False, Nothing).GetData(DataFormats.Html)
            If Trim Then html = Clips.Utils.TrimHtml(html)
            clipfile = Nothing
            GC.Collect()
            Return html
        Catch ex As Exception
            Return "HTML failed to load."
        End Try
    End Function

    Public Function GetHtmlTitle() As String Implements Clips.IHtmlContainer.GetHtmlTitle
        Return _Info.PageTitle
    End Function

    Public Function GetHtmlUrl() As String Implements Clips.IHtmlContainer.GetHtmlUrl
        Return _Info.Url
    End Function

    Public ReadOnly Property HasEncodedHtml As Boolean Implements Clips.IHtmlContainer.HasEncodedHtml
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property HasHtml As Boolean Implements Clips.IHtmlContainer.HasHtml
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property HasHtmlTitle As Boolean Implements Clips.IHtmlContainer.HasHtmlTitle
        Get
            ' Title and URL are reported absent, even though GetHtmlTitle and GetHtmlUrl still
            ' return the info's values.
            Return False
        End Get
    End Property

    Public ReadOnly Property HasHtmlUrl As Boolean Implements Clips.IHtmlContainer.HasHtmlUrl
        Get
            Return False
        End Get
    End Property
End Class
