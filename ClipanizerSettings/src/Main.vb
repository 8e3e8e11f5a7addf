Imports System.IO

Public Module Main
    Private _appdatapath As String = Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), "Clipanizer")
    ''' <summary>
    ''' Module fields initialize in declaration order, so _appdatapath must stay above this line;
    ''' otherwise AppDataPath would still be Nothing here.
    ''' </summary>
    Private _IniPath As String = Path.Combine(AppDataPath, "settings.cfg")

    ''' <summary>
    ''' Gets the AppData path.
    ''' </summary>
    ''' <value>System.IO.Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), "Clipanizer")</value>
    ''' <remarks>This value should be constant for all Clipanizer components.</remarks>
    ReadOnly Property AppDataPath() As String
        Get
            Return _appdatapath
        End Get
    End Property

    ''' <summary>
    ''' Reads out a setting.
    ''' </summary>
    ''' <param name="Name">The name of the setting.</param>
    ''' <param name="DefaultValue">The default value that is returned when the setting was not found.</param>
    ''' <param name="Section">The section, in which the setting is located.</param>
    Public Function GetSetting(ByVal Name As String, ByVal DefaultValue As String, ByVal Section As String) As String
        ' Section, Name and DefaultValue are reordered to match IniIO.Read, which takes section
        ' first and the default third.
        Return IniIO.Read(Section, Name, DefaultValue, _IniPath)
    End Function

    ''' <summary>
    ''' Saves a new setting.
    ''' </summary>
    ''' <param name="Name">The name of the setting.</param>
    ''' <param name="Value">The value of the setting.</param>
    ''' <param name="Section">The section, in which the setting should be saved.</param>
    ''' <remarks>Returns True when the setting was saved successfully.</remarks>
    Public Function SaveSetting(ByVal Name As String, ByVal Value As String, ByVal Section As String) As Boolean
        ' The profile write can create the file but not its folder, so the folder is made first on
        ' every save.
        If Not Directory.Exists(AppDataPath) Then
            Directory.CreateDirectory(AppDataPath)
        End If
        ' The result is True or an IniIOException; False is never returned.
        Return IniIO.Write(Section, Name, Value, _IniPath)
    End Function

    Enum Lang
        En
        De
    End Enum

End Module

''' <summary>
''' Handles Reading and Writing of Ini files.
''' </summary>
Class IniIO
    Private Declare Function [GetPrivateProfileString] Lib "kernel32.dll" Alias _
    "GetPrivateProfileStringA" ( _
        ByVal [lpApplicationName] As String, _
        ByVal [lpKeyName] As String, _
        ByVal [lpDefault] As String, _
        ByVal [lpReturnedString] As String, _
        ByVal [nSize] As Int32, _
        ByVal [lpFileName] As String) As Int32
    '*******************************************************************************
    '
    ' PROCEDURE:      WritePrivateProfileString
    ' ASSEMBLY:       KERNEL32.DLL
    '
    ' Writes the String lpString to the Profile-Entry 
    ' lpKeyName in the Section lpApplicationName 
    ' in lpFileName.
    '*******************************************************************************
    Private Declare Function [WritePrivateProfileString] Lib "kernel32.dll" Alias _
    "WritePrivateProfileStringA" ( _
        ByVal [lpApplicationName] As String, _
        ByVal [lpKeyName] As String, _
        ByVal [lpString] As String, _
        ByVal [lpFileName] As String) As Int32

    Overloads Shared Function Read( _
    ByVal strSection As String, _
    ByVal strKey As String, _
    ByVal strDefault As String, _
    ByVal strFile As String) As String

        Dim intCharCount As Integer
        Dim strTemp As String

        ' Fixed 1024-character buffer: longer values come back cut to at most 1023 characters.
        strTemp = Space(1024)
        ' The count excludes the terminating null, and a missing key copies strDefault into the
        ' buffer, so the default also comes back through the Substring below.
        intCharCount = GetPrivateProfileString( _
            strSection, strKey, strDefault, _
            strTemp, strTemp.Length, strFile)
        Return strTemp.Substring(0, intCharCount)

    End Function

    Overloads Shared Function Write( _
         ByVal strSection As String, _
         ByVal strKey As String, _
         ByVal strValue As String, _
         ByVal strFile As String) As Boolean

        Dim intCharCount As Integer

        intCharCount = WritePrivateProfileString( _
            strSection, strKey, strValue, strFile)

        ' Zero means the write failed; the message carries section, key and value for diagnosis.
        If intCharCount = 0 Then
            Throw New IniIOException( _
            "Error writing private profile string " & _
            strSection & ";" & strKey & "=" & strValue)
        End If

        Return True

    End Function

    Public Class IniIOException
        Inherits ApplicationException

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class

End Class

Namespace General
    Public Module Main
        Private _lang As Lang = Lang.En
        Private _langset As Boolean = False

        ''' <summary>
        ''' Gets or sets the language.
        ''' </summary>
        ''' <value>Either English or German.</value>
        ''' <returns>English or German.</returns>
        Public Property Language() As Lang
            Get
                ' Resolved once per process and cached; the setter only writes the file, so this
                ' getter keeps returning the first result until restart.
                If Not _langset Then
                    ' Only lowercase "de" and "en" are matched; "Auto", a missing key or any other
                    ' text falls through to the system culture.
                    Select Case GetSetting("Lang", "Auto", "General")
                        Case "de"
                            _lang = Lang.De
                            _langset = True
                        Case "en"
                            _lang = Lang.En
                            _langset = True
                        Case Else
                            ' Any German culture, such as "de-DE" or "de-AT", starts with "de";
                            ' everything else becomes English.
                            If My.Computer.Info.InstalledUICulture.ToString.StartsWith("de") Then
                                _lang = Lang.De
                                _langset = True
                            Else
                                _lang = Lang.En
                                _langset = True
                            End If
                    End Select
                End If
                Return _lang
            End Get
            Set(ByVal value As Lang)
                If value = Lang.De Then
                    SaveSetting("Lang", "de", "General")
                ElseIf value = Lang.En Then
                    SaveSetting("Lang", "en", "General")
                End If
            End Set
        End Property
    End Module
End Namespace
