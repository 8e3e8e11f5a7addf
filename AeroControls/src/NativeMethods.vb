Imports System.Drawing.Drawing2D
Imports System.Security
Imports System.Runtime.InteropServices

Friend Class NativeMethods

    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto)>
    Public Shared Function SendMessage(hWnd As IntPtr, Msg As UInteger, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Passing the strings as Unicode matches the wide-character SetWindowTheme entry point.
    ''' </summary>
    <DllImport("uxtheme.dll", EntryPoint:="SetWindowTheme", ExactSpelling:=True, CharSet:=CharSet.Unicode)>
    Public Shared Function SetWindowTheme(hWnd As IntPtr, pszSubAppName As String, pszSubIdList As String) As Integer
    End Function

    <DllImport("uxtheme.dll", EntryPoint:="IsThemeActive", CharSet:=CharSet.Unicode)>
    Public Shared Function IsThemeActive() As Boolean
    End Function

    <DllImport("uxtheme.dll", EntryPoint:="IsAppThemed", CharSet:=CharSet.Unicode)>
    Public Shared Function IsAppThemed() As Boolean
    End Function

    ''' <summary>
    ''' PreserveSig False turns a failing HRESULT into an exception, and the out value becomes
    ''' the Boolean result.
    ''' </summary>
    <DllImport("dwmapi.dll", EntryPoint:="DwmIsCompositionEnabled", PreserveSig:=False)>
    Public Shared Function DwmIsCompositionEnabled() As Boolean
    End Function

End Class
