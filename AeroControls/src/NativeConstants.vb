Friend NotInheritable Class NativeConstants

    ''' <summary>
    ''' Win32 mouse-activation message and its reply codes, kept as IntPtr to compare directly
    ''' with Message.
    ''' </summary>
    Friend Shared WM_MOUSEACTIVATE As IntPtr = New IntPtr(33)
    Friend Shared MA_ACTIVATE As IntPtr = New IntPtr(1)
    Friend Shared MA_ACTIVATEANDEAT As IntPtr = New IntPtr(2)
    Friend Shared MA_NOACTIVATE As IntPtr = New IntPtr(3)
    Friend Shared MA_NOACTIVATEANDEAT As IntPtr = New IntPtr(4)

    Private Sub New()
    End Sub

End Class
