' A WinForms MenuItem that a plugin builds with its text, the areas it should appear in, and
' optionally a small icon. Its LaunchClick and BeforeShow events fire only when the host calls
' OnLaunchClick or OnBeforeShow. Both events pass a PluginMenuItemEventArgs carrying the selected
' clips, a free tag and a Cancel flag that handlers can set for the caller to read once the event
' returns.
Imports System.Windows.Forms
Imports System.Drawing

Public Class PluginMenuItem
    Inherits MenuItem

    ''' <summary>
    ''' The args are passed ByRef, so a handler that replaces e hands the new object back through
    ''' OnLaunchClick or OnBeforeShow to their caller.
    ''' </summary>
    Public Event LaunchClick(ByVal sender As Object, ByRef e As PluginMenuItemEventArgs)
    Public Event BeforeShow(ByVal sender As Object, ByRef e As PluginMenuItemEventArgs)

    Public Sub New(ByVal ShowArea As List(Of PluginMenuItemArea), ByVal Text As String)
        Me.Text = Text
        Me._area = ShowArea
    End Sub

    Private _area As List(Of PluginMenuItemArea)
    Public ReadOnly Property Area As List(Of PluginMenuItemArea)
        Get
            Return _area
        End Get
    End Property

    Private _Icon16 As Image
    Public Property Icon16 As Image
        Get
            Return _Icon16
        End Get
        Set(ByVal value As Image)
            _Icon16 = value
        End Set
    End Property

    ''' <summary>
    ''' Returns this same instance typed as the base MenuItem, not a copy.
    ''' </summary>
    Public Function ToMenuItem() As MenuItem
        Return Me
    End Function

    Public Sub OnLaunchClick(ByRef e As PluginMenuItemEventArgs)
        RaiseEvent LaunchClick(Me, e)
    End Sub

    Public Sub OnBeforeShow(ByRef e As PluginMenuItemEventArgs)
        RaiseEvent BeforeShow(Me, e)
    End Sub

End Class

Public Class PluginMenuItemEventArgs
    Inherits EventArgs

    Private _Tag As Object
    Public Property Tag
        Get
            Return _Tag
        End Get
        Set(ByVal value)
            _Tag = value
        End Set
    End Property

    Private _Clips() As Clipanizer.Clips.IClip
    Public Property Clips() As Clipanizer.Clips.IClip()
        Get
            Return _Clips
        End Get
        Set(ByVal value() As Clipanizer.Clips.IClip)
            _Clips = value
        End Set
    End Property

    ''' <summary>
    ''' Starts False; nothing in this class reads it, so acting on it is left to whoever raised the
    ''' event.
    ''' </summary>
    Private _Cancel As Boolean = False
    Public Property Cancel() As Boolean
        Get
            Return _Cancel
        End Get
        Set(ByVal value As Boolean)
            _Cancel = value
        End Set
    End Property

End Class
