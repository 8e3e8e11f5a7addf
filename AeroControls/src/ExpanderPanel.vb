''' <summary>
''' Collapsible panel, docked to the bottom by default, that switches its height between
''' CollapsedHeight and ExpandedHeight when its expanded state changes. The state is held in
''' _expanded and mirrored into a child Expander. A change from either side goes through OnChanged,
''' which resizes the panel and raises ExpandedChanged. SizeChanged treats a resize above
''' CollapsedHeight as a new ExpandedHeight and expands the panel, and snaps any smaller height back
''' to CollapsedHeight.
''' </summary>
<System.ComponentModel.DefaultProperty("Label"), System.ComponentModel.DefaultEvent("ExpandedChanged")> Public Class ExpanderPanel
    Inherits Panel

#Region "Internal implementation"

    ''' <summary>
    ''' Child toggle whose ExpandedChanged event drives expander_changed; it stays Nothing until
    ''' partway through the constructor.
    ''' </summary>
    Private WithEvents _expander As Expander
    Private _expanded As Boolean = True
    Private _expandedHeight As Integer
    Private _collapsedHeight As Integer

    ''' <summary>
    ''' Heights are set before _expander exists. Each Height change raises SizeChanged, but its
    ''' Expanded = True returns early because _expanded starts True, so the Nothing _expander is
    ''' never touched.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        BackColor = Color.FromArgb(240, 240, 240)
        CollapsedHeight = 40
        ExpandedHeight = 80
        Height = 80
        Width = 300
        Dock = DockStyle.Bottom

        _expander = New Expander()
        _expander.Expanded = True
        _expander.Location = New Point(12, 9)
        _expander.Text = "View details"
        Controls.Add(_expander)
        _expander.Width = 150
        _expander.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

    End Sub

    'design border top, down
    Private Sub ExpanderPanel_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        ' Painting uses _collapsedHeight, which is why the CollapsedHeight setter invalidates. The
        ' gray line at that height and the white line one pixel below it mark the edge of the
        ' collapsed strip.
        Using borderPen As New Pen(Color.FromArgb(223, 223, 223))
            e.Graphics.DrawLine(borderPen, New Point(0, 0), New Point(Width, 0))
            e.Graphics.DrawLine(borderPen, New Point(0, _collapsedHeight), New Point(Width, _collapsedHeight))
        End Using

        Using whitePen As New Pen(Color.FromArgb(255, 255, 255))
            e.Graphics.DrawLine(whitePen, New Point(0, _collapsedHeight + 1), New Point(Width, _collapsedHeight + 1))
        End Using
    End Sub

#End Region

#Region "Methods"

    Private Sub OnChanged()
        If _expanded Then
            Height = ExpandedHeight
        Else : Height = CollapsedHeight
        End If

        ' Handlers receive Nothing as the EventArgs.
        RaiseEvent ExpandedChanged(Me, Nothing)
    End Sub

    Private Sub expander_changed() Handles _expander.ExpandedChanged
        ' This comparison prevents a second OnChanged when the Expanded setter has already stored
        ' the value before it pushed that value into the child.
        If _expanded <> _expander.Expanded Then
            _expanded = _expander.Expanded
            OnChanged()
        End If
    End Sub

    Private Sub Size_changed() Handles Me.SizeChanged
        ' Heights up to CollapsedHeight count as collapsed. With CollapsedHeight 40, a height of
        ' 40 stays put, so OnChanged's own collapse is not mistaken for an expand. A height of 41
        ' becomes ExpandedHeight and expands the panel.
        If Height < CollapsedHeight + 1 Then
            Height = CollapsedHeight
        Else
            ExpandedHeight = Height
            Me.Expanded = True
        End If

    End Sub

#End Region

#Region "Properties"

    <System.ComponentModel.Description("Raised when the ExpanderPanel expanded or collapsed.")> Public Event ExpandedChanged(ByVal sender As Object, ByVal e As EventArgs)

    <System.ComponentModel.Category("Expander"), System.ComponentModel.DefaultValue(True)> Public Property Expanded() As Boolean
        Get
            Return _expanded
        End Get
        Set(ByVal value As Boolean)
            ' _expanded is assigned before the child, so expander_changed ignores the child's
            ' echoed event.
            If value = _expanded Then Return

            _expanded = value
            _expander.Expanded = value
            OnChanged()
        End Set
    End Property

    <System.ComponentModel.Category("Expander"), System.ComponentModel.DefaultValue(80), System.ComponentModel.Description("The panel height in expanded state")> Public Property ExpandedHeight() As Integer
        Get
            Return _expandedHeight
        End Get
        Set(ByVal value As Integer)
            _expandedHeight = value
            ' While the panel is collapsed, the new value is only stored and takes effect on the
            ' next expand.
            If _expanded Then Height = value
        End Set
    End Property

    <System.ComponentModel.Category("Expander"), System.ComponentModel.DefaultValue(40), System.ComponentModel.Description("The panel height in collapsed state")> Public Property CollapsedHeight() As Integer
        Get
            Return _collapsedHeight
        End Get
        Set(ByVal value As Integer)
            _collapsedHeight = value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Expander"), System.ComponentModel.Browsable(True), System.ComponentModel.Description("The expander's label text."), System.ComponentModel.DefaultValue("View details")> Public Property Label() As String
        Get
            Return _expander.Label
        End Get
        Set(ByVal value As String)
            _expander.Label = value
        End Set
    End Property

    <System.ComponentModel.Category("Expander"), System.ComponentModel.Description("Defines whether the expander button is visible or not."), System.ComponentModel.DefaultValue(True)> Public Property ExpanderVisible() As Boolean
        Get
            Return _expander.Visible
        End Get
        Set(ByVal value As Boolean)
            _expander.Visible = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Redeclared only to attach a DefaultValue that matches the constructor's DockStyle.Bottom.
    ''' </summary>
    <System.ComponentModel.DefaultValue(DockStyle.Bottom)> _
    Public Overrides Property Dock As DockStyle
        Get
            Return MyBase.Dock
        End Get
        Set(value As DockStyle)
            MyBase.Dock = value
        End Set
    End Property
End Class
