' Implements a collapsible panel whose title button toggles between a collapsed height equal to
' the title and an expanded height, optionally animated by a timer. Clicking the button flips the
' button's Expanded flag, which raises its ExpandedChanged event; the panel then runs
' SetExpandedState and re-raises its own ExpandedChanged. SetExpandedState either sets the height
' at once or starts the timer, and each tick moves the height toward the target until it snaps and
' stops. The stored AutoSize value reaches MyBase.AutoSize only while expanded, and child size or
' visibility changes resize the panel when it is expanded and no animation is running.
Imports System.Windows.Forms.Layout
Imports TurningControls

Public Class TTExpandingPanel
    Inherits TTDoubleBufferedPanel

    ''' <summary>
    ''' Transition length in milliseconds; _TransitionEndTime is set this far ahead each time the
    ''' state changes.
    ''' </summary>
    Private kTransitionTime As Integer = 250
    Private WithEvents _Timer As New Timer

    Private WithEvents oButton As TTExpandingButton
    Private _controlVisibility As New SortedList(Of Control, Boolean)

    Private _ExpandedHeight As Double = 100.0
    Private _HasTransition As Boolean = True
    Private _ExpandedImage As Image = Nothing
    Private _CollapsedImage As Image = Nothing
    Private _autoLayout As Boolean = False
    Private _AutoSize As Boolean = False
    Private _WorkingHeight As Integer = 0
    ''' <summary>
    ''' Collapsed height, which is also the title button's height; ScaleControl rescales it from 23.
    ''' </summary>
    Private _BaseHeight As Integer = 23
    Private _TransitionEndTime As Date = Now

    Event ExpandedChanged()

    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Localizable(True), _
     System.ComponentModel.Description("Defines the text used for the Panel title.")> _
    Public Property Title() As String
        Get
            ' The button text always carries a leading space added by the setter, so the first
            ' character is dropped: " Foo" returns "Foo".
            Return oButton.Text.Substring(1)
        End Get
        Set(ByVal Value As String)
            oButton.Text = " " & Value
        End Set
    End Property

    Public Overrides Property AutoSize() As Boolean
        Get
            Return _AutoSize
        End Get
        Set(ByVal value As Boolean)
            ' The value is always stored, but MyBase.AutoSize only follows it while expanded,
            ' because a collapsed panel must stay at _BaseHeight; SetExpandedState and the timer
            ' reapply it after expanding.
            _AutoSize = value
            If oButton.Expanded Then
                MyBase.AutoSize = value
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.DefaultValue(False), _
     System.ComponentModel.Description("Defines whether we use the auto layout mechanism.")> _
    Public Property AutoLayout() As Boolean
        Get
            Return _autoLayout
        End Get
        Set(ByVal value As Boolean)
            _autoLayout = value
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("Defines the font used for the Panel title.")> _
    Public Property TitleFont() As System.Drawing.Font
        Get
            Return Me.oButton.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            Me.oButton.Font = value
        End Set
    End Property

    Public Overrides Property Font() As System.Drawing.Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            MyBase.Font = value
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("Defines the image used when the Panel is expanded.")> _
    Public Property ExpandedImage() As System.Drawing.Image
        Get
            Return _ExpandedImage
        End Get
        Set(ByVal value As System.Drawing.Image)
            _ExpandedImage = value
            If oButton.Expanded Then
                oButton.Image = _ExpandedImage
            End If
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("Defines the image used when the Panel is collapsed.")> _
    Public Property CollapsedImage() As System.Drawing.Image
        Get
            Return _CollapsedImage
        End Get
        Set(ByVal value As System.Drawing.Image)
            _CollapsedImage = value
            If oButton.Expanded = False Then
                oButton.Image = _CollapsedImage
            End If
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.DefaultValue(100), _
     System.ComponentModel.Description("Defines the height of the Panel when expanded.")> _
    Public Property ExpandedHeight() As Double
        Get
            ' With AutoSize on, the stored height is ignored and the target comes from
            ' GetPreferredSize, so it tracks the current children.
            If _AutoSize = False Then
                Return _ExpandedHeight
            Else
                Return Me.PreferredSize.Height
            End If
        End Get
        Set(ByVal Value As Double)
            If _ExpandedHeight <> Value Then
                _ExpandedHeight = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    Private Sub SetExpandedState()
        ' Both tick formulas measure progress against this end time, so it is reset on every state
        ' change before the timer starts.
        _TransitionEndTime = Now.AddMilliseconds(kTransitionTime)
        ' Children of a collapsed panel lose their tab stops so keyboard focus cannot reach hidden
        ' controls.
        SetTabStop(Me)
        If oButton.Expanded Then
            ' An invisible panel skips the animation and jumps straight to the expanded height.
            If _HasTransition = False OrElse Me.Visible = False Then
                Me.Height = Me.ExpandedHeight
                MyBase.AutoSize = _AutoSize
            Else
                _Timer.Start()
            End If
            oButton.Image = _ExpandedImage
        Else
            If _HasTransition = False Then
                MyBase.AutoSize = False
                Me.Height = _BaseHeight
            Else
                ' Captures the current height and reapplies it after MyBase.AutoSize is switched
                ' off, so the collapse animation starts from the height the panel had.
                _WorkingHeight = Me.Height
                _Timer.Start()
                MyBase.AutoSize = False
                Me.Height = _WorkingHeight
            End If
            oButton.Image = _CollapsedImage
        End If
    End Sub

    <System.ComponentModel.Category("Appearance"), _
    System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("The current expanded state of the panel.")> _
    Public Property Expanded() As Boolean
        Get
            Return Me.oButton.Expanded
        End Get
        Set(ByVal value As Boolean)
            Me.oButton.Expanded = value
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.DefaultValue(True), _
     System.ComponentModel.Description("Whether the expansion occurs all at once or over a short period of time.")> _
    Public Property HasTransition() As Boolean
        Get
            Return _HasTransition
        End Get
        Set(ByVal value As Boolean)
            _HasTransition = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        Me.oButton = New TTExpandingButton
        Me.Controls.Add(oButton)
        Me.oButton.Left = 0
        Me.oButton.Width = Me.Width
        Me.oButton.Top = 1
        Me.oButton.Height = Me._BaseHeight
        Me.oButton.Text = " Default Title"

        Me.oButton.ImageAlign = ContentAlignment.MiddleLeft
        Me.oButton.TextAlign = ContentAlignment.MiddleLeft
        Me.oButton.TextImageRelation = TextImageRelation.ImageBeforeText

        Me.oButton.BackColor = Color.Transparent
        Me.oButton.UseVisualStyleBackColor = False
        Me.oButton.ForeColor = Color.Black

        ' Ticks every 100 ms, so a 250 ms transition is covered in a few steps before the snap
        ' condition stops the timer.
        Me._Timer.Interval = 100
        Me.DoubleBuffered = True

        ' Applies the button's initial expanded state so height, AutoSize, tab stops and image
        ' agree from the start.
        Me.SetExpandedState()
    End Sub

    Protected Overrides Sub ScaleControl(ByVal factor As System.Drawing.SizeF, ByVal specified As System.Windows.Forms.BoundsSpecified)
        ' Base height is scaled before MyBase.ScaleControl, so the SizeChanged handler raised
        ' during scaling clamps against the new value; with factor 1.5, 23 * 1.5 = 34.5 converts
        ' to 34 under VB's round-half-to-even.
        Me._BaseHeight = 23 * factor.Height
        Me._ExpandedHeight = Me._ExpandedHeight * factor.Height

        MyBase.ScaleControl(factor, specified)

        Me._CollapsedImage = DrawingCommon.ScaleImage(Me._CollapsedImage, factor)
        Me._ExpandedImage = DrawingCommon.ScaleImage(Me._ExpandedImage, factor)
        Me.oButton.Image = DrawingCommon.ScaleImage(Me.oButton.Image, factor)
    End Sub

    Private Sub ControlSizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Skipped during animation so the timer alone drives the height; otherwise an expanded
        ' panel follows its preferred size when a child resizes.
        If Me.Expanded AndAlso _Timer.Enabled = False Then
            Me.Height = Me.PreferredSize.Height
        End If
    End Sub

    Private Sub ControlVisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Me.Expanded AndAlso _Timer.Enabled = False Then
            Me.Height = Me.PreferredSize.Height
        End If
    End Sub

    Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
        ' The title button is added in the constructor, so it is subscribed here too and its
        ' resizing also triggers the resize logic.
        AddHandler e.Control.SizeChanged, AddressOf ControlSizeChanged
        AddHandler e.Control.VisibleChanged, AddressOf ControlVisibleChanged
        MyBase.OnControlAdded(e)
    End Sub

    Protected Overrides Sub OnControlRemoved(ByVal e As System.Windows.Forms.ControlEventArgs)
        RemoveHandler e.Control.SizeChanged, AddressOf ControlSizeChanged
        RemoveHandler e.Control.VisibleChanged, AddressOf ControlVisibleChanged
        MyBase.OnControlRemoved(e)
    End Sub

    Private Sub TTExpandingPanel_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.SizeChanged
        ' While the timer runs, intermediate heights must not be recorded as the expanded height.
        If Me._Timer.Enabled = False Then
            oButton.Width = Me.Width
            If Me.Expanded Then
                ' A manual resize of an expanded panel becomes the new expanded height, clamped to
                ' at least the title height.
                _ExpandedHeight = Me.Height
                If _ExpandedHeight < _BaseHeight Then
                    Me.Height = _BaseHeight
                End If
            Else
                ' A collapsed panel is pinned to the title height whatever size was requested.
                Me.Height = _BaseHeight
            End If
        End If
    End Sub

    Private Sub oButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles oButton.Click
        ' Toggling goes through the button, whose setter raises ExpandedChanged only on a real
        ' change, which then drives SetExpandedState.
        Me.Expanded = Not Me.Expanded
    End Sub

    Private Sub oButton_ExpandedChanged() Handles oButton.ExpandedChanged
        Me.SetExpandedState()
        Me.Invalidate()

        RaiseEvent ExpandedChanged()
    End Sub

    ''' <summary>
    ''' Recurses into nested Panels, so every control below this panel except the title button gets
    ''' TabStop equal to the expanded state.
    ''' </summary>
    Private Sub SetTabStop(ByVal oPanel As Panel)
        For Each oControl As Control In oPanel.Controls
            If oControl IsNot oButton Then oControl.TabStop = oButton.Expanded
            If TypeOf oControl Is Panel Then SetTabStop(CType(oControl, Panel))
        Next
    End Sub

    Private Sub _Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer.Tick
        SetTabStop(Me)
        Dim newHeight As Integer
        If Me.Expanded Then
            ' Interpolates from base up to target by the time left: with target 100, base 23 and
            ' 125 ms remaining, 100 - 77 * 0.5 = 61.5 rounds to 62. Once the end time passes the
            ' remaining time goes negative, newHeight exceeds the target and the branch below
            ' snaps and stops.
            newHeight = Math.Round(ExpandedHeight - ((ExpandedHeight - _BaseHeight) * (_TransitionEndTime - Now).Milliseconds * (1.0 / kTransitionTime)))
            If Me.Height < ExpandedHeight Then
                If newHeight > ExpandedHeight Then
                    Me.Height = ExpandedHeight
                    _Timer.Stop()
                    ' AutoSize is restored only after the animation ends, because it would
                    ' otherwise fight the stepped heights.
                    MyBase.AutoSize = _AutoSize
                Else
                    Me.Height = newHeight
                End If
            Else
                Me.Height = ExpandedHeight
                _Timer.Stop()
                MyBase.AutoSize = _AutoSize
            End If
        Else
            ' Shrinks the current height's excess over base by the fraction of time left: height
            ' 100, base 23, 150 ms left gives 23 + 77 * 0.6 = 69.2, rounded to 69. A negative
            ' remaining time pushes newHeight below base and triggers the snap.
            newHeight = Math.Round(_BaseHeight + (Me.Height - _BaseHeight) * (_TransitionEndTime - Now).Milliseconds * (1.0 / kTransitionTime))
            Me.TabStop = True
            If Me.Height > _BaseHeight Then
                If newHeight < _BaseHeight Then
                    Me.Height = _BaseHeight
                    _Timer.Stop()
                    MyBase.AutoSize = False
                Else
                    Me.Height = newHeight
                End If
            Else
                Me.Height = _BaseHeight
                _Timer.Stop()
                MyBase.AutoSize = False
            End If
        End If

    End Sub

    Public Overrides Function GetPreferredSize(ByVal proposedSize As System.Drawing.Size) As System.Drawing.Size
        If _autoLayout Then
            ' Starting at -5 puts a 5-pixel gap only between visible controls: button 23 plus
            ' children 40 and 30 gives -5 + 28 + 45 + 35 = 103.
            Dim PanelHeight As Integer = -5
            For Each oControl As Control In Controls
                If oControl.Visible Then
                    PanelHeight += oControl.Height + 5
                End If
            Next
            ' Width is passed through unchanged; only the height is computed.
            Return New Size(proposedSize.Width, PanelHeight)
        Else
            Return MyBase.GetPreferredSize(proposedSize)
        End If
    End Function

    Private Sub TTExpandingPanel_HandleCreated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.HandleCreated
        Dim c As Control
        For Each c In Controls
            ' Reading Handle forces each child's window handle to be created as soon as the
            ' panel's handle exists.
            Dim handle = c.Handle
        Next
    End Sub

    Public Overrides ReadOnly Property LayoutEngine() As System.Windows.Forms.Layout.LayoutEngine
        Get
            ' A new TTExpandingPanelLayout instance is returned on each call while AutoLayout is
            ' on.
            If _autoLayout Then
                Return New TTExpandingPanelLayout
            Else
                Return MyBase.LayoutEngine
            End If
        End Get
    End Property

    ''' <summary>
    ''' Title button that owns the expanded flag; the panel reads and writes its state through this
    ''' class rather than keeping its own copy.
    ''' </summary>
    Friend Class TTExpandingButton
        Inherits NoFocusButton

        Private _expanded As Boolean = True

        Public Event ExpandedChanged()

        <System.ComponentModel.Category("Appearance"), _
         System.ComponentModel.DefaultValue(True), _
         System.ComponentModel.Description("The current expanded state of the button.")> _
        Public Property Expanded() As Boolean
            Get
                Return Me._expanded
            End Get
            Set(ByVal value As Boolean)
                ' Event and accessibility notification fire only on an actual change, so setting
                ' the same value twice does not restart the transition.
                If Me._expanded <> value Then
                    Me._expanded = value
                    RaiseEvent ExpandedChanged()
                    MyBase.AccessibilityNotifyClients(AccessibleEvents.StateChange, -1)
                End If
            End Set
        End Property

        Protected Overrides Function CreateAccessibilityInstance() As System.Windows.Forms.AccessibleObject
            Return New TTExpandingButtonAccessibleObject(Me)
        End Function

        Public Sub New()
            Me.FlatStyle = FlatStyle.Flat
            Me.FlatAppearance.BorderSize = 0
            Me.FlatAppearance.MouseOverBackColor = Color.Transparent
        End Sub

        Private Sub TTExpandingButton_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
            ' Draws the focus cue 2 pixels inside the edge; with a transparent background the
            ' parent's color decides contrast, and a dark color (brightness below 0.5) gets a
            ' white rectangle.
            If Me.Focused Then
                Dim r As Rectangle = Me.ClientRectangle
                r.Inflate(-2, -2)
                Dim c As Color = Me.BackColor
                If Me.BackColor = Color.Transparent Then
                    c = Parent.BackColor
                End If
                If c.GetBrightness() < 0.5 Then
                    ControlPaint.DrawFocusRectangle(e.Graphics, r, Color.White, Color.Transparent)
                Else
                    ControlPaint.DrawFocusRectangle(e.Graphics, r)
                End If
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Reports only Expanded or Collapsed as the accessible state, taken from the owning button's
    ''' flag.
    ''' </summary>
    Friend Class TTExpandingButtonAccessibleObject
        Inherits ButtonBase.ButtonBaseAccessibleObject
        Private _myButton As TTExpandingButton

        Public Sub New(ByVal owner As TTExpandingButton)
            MyBase.New(owner)
            Me._myButton = owner
        End Sub

        Public Overrides ReadOnly Property State() As System.Windows.Forms.AccessibleStates
            Get
                If Me._myButton.Expanded Then
                    Return AccessibleStates.Expanded
                End If
                Return AccessibleStates.Collapsed
            End Get
        End Property

    End Class


End Class
