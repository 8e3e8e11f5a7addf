Public Class ToolStripEx
    Inherits ToolStrip

    Private m_clickThrough As Boolean = False

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property ClickThrough As Boolean
        Get
            Return m_clickThrough
        End Get
        Set(value As Boolean)
            m_clickThrough = value
        End Set
    End Property

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        ' While the window is inactive, the base may reply MA_ACTIVATEANDEAT and discard the
        ' click. MA_ACTIVATE lets the click reach the item.
        If m_clickThrough AndAlso New IntPtr(m.Msg) = NativeConstants.WM_MOUSEACTIVATE AndAlso m.Result = NativeConstants.MA_ACTIVATEANDEAT Then
            m.Result = NativeConstants.MA_ACTIVATE
        End If
    End Sub

End Class
