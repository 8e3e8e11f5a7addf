' Tree view that paints itself with double buffering by having the native control draw into the
' paint Graphics. Once its window handle exists, it takes on the Explorer theme and, on OS major
' versions above 5, extra extended styles.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

<System.ComponentModel.DesignerCategory("Code"), ToolboxBitmap(GetType(System.Windows.Forms.TreeView))> _
Public Class AeroTreeView
    Inherits System.Windows.Forms.TreeView
    Public Sub New()

        ' With UserPaint and double buffering, drawing goes through OnPaint, where the native
        ' drawing is redirected into the buffered Graphics.
        Me.SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer, True)

        Me.ShowLines = False
        Me.HideSelection = False

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Me.GetStyle(System.Windows.Forms.ControlStyles.UserPaint) Then
            Dim m As New Message()
            m.HWnd = Me.Handle
            m.Msg = &H318
            ' The device context taken here must be released before the base paint can use the
            ' Graphics again.
            m.WParam = e.Graphics.GetHdc()
            m.LParam = CType(4, IntPtr)
            Me.DefWndProc(m)
            e.Graphics.ReleaseHdc(m.WParam)
        End If
        MyBase.OnPaint(e)
    End Sub

    Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
        MyBase.OnHandleCreated(e)
    
        Utils.SetExplorerWindowTheme(Me)

        If Environment.OSVersion.Version.Major > 5 Then
            ' The current extended style is read first so the bits already set are kept when the
            ' new ones are ORed in.
            Dim style As System.IntPtr = NativeMethods.SendMessage(Me.Handle, Utils.TVM_GETEXTENDEDSTYLE, IntPtr.Zero, IntPtr.Zero)
            'TVS_EX_AUTOHSCROLL Or TVS_EX_FADEINOUTEXPANDOS
            style = style.ToInt32() Or &H60
            NativeMethods.SendMessage(Me.Handle, Utils.TVM_SETEXTENDEDSTYLE, IntPtr.Zero, style)
        End If

    End Sub

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim parms As System.Windows.Forms.CreateParams = MyBase.CreateParams
            ' Same version test as in OnHandleCreated, so the no-horizontal-scroll style and the
            ' extended styles apply together.
            If Environment.OSVersion.Version.Major > 5 Then
                parms.Style = parms.Style Or Utils.TVS_NOHSCROLL
            End If
            Return parms
        End Get
    End Property

   
End Class
