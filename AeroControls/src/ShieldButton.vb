Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Public Class ShieldButton
    Inherits Button

    Private Const BCM_SETSHIELD As Integer = &H160C

    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function SendMessage(hWnd As HandleRef, msg As Integer, wParam As IntPtr, lParam As IntPtr) As Integer
    End Function

    Public Sub New()
        Me.Font = New Font("Segoe UI", 9.0F)
        AddShieldToButton(Me)
    End Sub

    Public Shared Sub AddShieldToButton(btn As Button)
        ' The native button draws the shield only with FlatStyle.System.
        btn.FlatStyle = FlatStyle.System
        ' Reading Handle creates the window if needed, so the message has a target, and
        ' HandleRef keeps btn alive during the call.
        Dim buttonHandle As New HandleRef(btn, btn.Handle)
        SendMessage(buttonHandle, BCM_SETSHIELD, IntPtr.Zero, New IntPtr(1))
    End Sub

End Class
