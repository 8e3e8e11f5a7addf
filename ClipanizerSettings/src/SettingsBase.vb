' Setting holds one name, value and section, and Save writes it to the shared settings file
' through SaveSetting. GetLangString picks the English or German text from General.Main.Language.
' A settings page implements ISettingsPage: Initialize runs first, ToControl gives its UI, and
' Finalize returns the Setting objects to save.
Imports System.Windows.Forms

Public Class Setting
    Private _Section As String
    Private _Name As String
    Private _Value As String

    ''' <summary>
    ''' The parameter names hide the fields, so each assignment goes through the matching property.
    ''' </summary>
    Public Sub New(ByVal _Name As String, ByVal _Value As String, ByVal _Section As String)
        Name = _Name
        Value = _Value
        Section = _Section
    End Sub

    Public Property Section() As String
        Get
            Return _Section
        End Get
        Set(ByVal value As String)
            _Section = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            _Value = value
        End Set
    End Property

    Function Save() As Boolean
        ' This returns True on success, because a failed write throws IniIOException from
        ' IniIO.Write instead of returning False.
        Return SaveSetting(Name, Value, Section)
    End Function
End Class

Public Class SettingsException
    Inherits Exception

    Public Sub New(ByVal message As String, ByVal innerex As Exception)
        MyBase.New(message, innerex)
    End Sub
End Class

Public Module Utils
    Public Function GetLangString(ByVal strEnglish As String, ByVal strDeutsch As String) As String
        ' The first read of Language takes it from the settings file or the UI culture, and later
        ' reads reuse the cached value.
        If General.Main.Language = Lang.De Then
            Return strDeutsch
        Else
            Return strEnglish
        End If
    End Function
End Module

Public Interface ISettingsPage
    Sub Initialize() 'Is called, when the Setting Page should be initialized
    Function ToControl() As Control  'Is called, when the Control is needed
    Function Finalize() As List(Of Setting)  'Is called, when the users want to save the new settings. Must return all Settings.
    ReadOnly Property RequireRestart() As Boolean
End Interface
