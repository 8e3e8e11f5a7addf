' Clickable header whose Expanded flag toggles on a click of the control, its icon or its text,
' and which swaps the icon between the expanded and collapsed images. The same three parts share
' enter, move and leave handlers that show hovered versions of the current icon. ExpandedChanged
' is raised only when the flag actually changes, and its event arguments are Nothing.
Imports System.ComponentModel
Imports System.Drawing.Imaging

<DefaultEvent("ExpandedChanged"), DefaultProperty("Label")> _
Public Class Expander

    ''' <summary>
    ''' Raised when the Expander expanded or collapsed.
    ''' </summary>
    <Description("Raised when the Expander expanded or collapsed.")> _
    Public Event ExpandedChanged(ByVal sender As Object, ByVal e As EventArgs)

    Private _expanded As Boolean = False

    ''' <summary>
    ''' The text displayed inside the expander
    ''' </summary>
    <DefaultValue("View details"), Browsable(True), Category("Expander"), Description("The text displayed inside the expander")> _
    Public Property Label() As String
        Get
            ' The text lives only in lblText; the DefaultValue attribute does not set it, so the
            ' starting text is whatever lblText holds.
            Return lblText.Text
        End Get
        Set(ByVal value As String)
            lblText.Text = value
        End Set
    End Property

    <Category("Expander"), DefaultValue(False)> _
    Public Property Expanded() As Boolean
        Get
            Return _expanded
        End Get
        Set(ByVal value As Boolean)
            'Setting value same as being..
            Dim toRaiseEvent As Boolean

            ' Assigning the current value again still resets the icon to the non-hovered image but
            ' raises no event.
            If Not value = _expanded Then
                toRaiseEvent = True
            End If
            _expanded = value

            If _expanded Then
                pbIcon.Image = My.Resources.expander_up
            Else
                pbIcon.Image = My.Resources.expander
            End If

            If toRaiseEvent Then
                RaiseEvent ExpandedChanged(Me, Nothing)
            End If

        End Set
    End Property

    ''' <summary>
    ''' Moves re-apply the hovered image because a click runs the Expanded setter, which puts back
    ''' the non-hovered image while the pointer is still over the control.
    ''' </summary>
    Private Sub Expander_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove, pbIcon.MouseMove, lblText.MouseMove
        If Expanded Then
            pbIcon.Image = My.Resources.expander_up_hovered
        Else
            pbIcon.Image = My.Resources.expander_hovered
        End If
    End Sub

    Private Sub Expander_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter, pbIcon.MouseEnter, lblText.MouseEnter
        If Expanded Then
            pbIcon.Image = My.Resources.expander_up_hovered
        Else
            pbIcon.Image = My.Resources.expander_hovered
        End If
    End Sub

    Private Sub Expander_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave, pbIcon.MouseLeave, lblText.MouseLeave
        If Expanded Then
            pbIcon.Image = My.Resources.expander_up
        Else
            pbIcon.Image = My.Resources.expander
        End If
    End Sub

    Private Sub clicked() Handles MyBase.MouseClick, lblText.MouseClick, pbIcon.MouseClick
        ' Going through the property means the icon swap and the ExpandedChanged event both happen
        ' on every click.
        Expanded = Not Expanded
    End Sub


End Class
