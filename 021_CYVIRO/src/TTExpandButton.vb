' A flat button that flips an expanded flag on each click and shows that flag in two ways: through
' its own image and through the visibility of an optional panel. Changes to Expanded go through
' the property setter, which updates the image and panel, notifies accessibility clients and
' raises ExpandedChanged, but only when the value actually changes. The nested accessible object
' reports Expanded or Collapsed from the same flag. Hiding the button also hides the panel, and
' showing it again brings the panel back only when expanded. Scaling resizes the two state images
' together with the image currently shown.
Option Explicit On

Imports System
Imports System.Drawing
Imports System.Windows.Forms

Public Class TTExpandButton
    Inherits Button

#Region "Variable"
    Private kTransitionTime As Integer = 250
    Private _TransitionEndTime As Date = Now
    Private _HasTransition As Boolean = True
    Private WithEvents _Timer As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Backing flag for Expanded. The handlers read it directly, but only the Expanded setter
    ''' changes it, so the image, panel and event side effects always run with the change.
    ''' </summary>
    Private _expanded As Boolean = False
    ''' <summary>
    ''' Panel whose Visible follows the expanded state; while it is Nothing, only the button image
    ''' changes.
    ''' </summary>
    Private _panel As Panel
    Private _ExpandedImage As Image = Nothing
    Private _CollapsedImage As Image = Nothing
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Sets the default alignments and flat appearance.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TextImageRelation = TextImageRelation.ImageBeforeText
        ' With a flat style, a zero border and a transparent hover colour, only the text and image
        ' are drawn, with no button chrome around them.
        Me.FlatStyle = FlatStyle.Flat
        Me.FlatAppearance.BorderSize = 0
        Me.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
    End Sub

    Protected Overrides Sub ScaleControl(factor As System.Drawing.SizeF, specified As System.Windows.Forms.BoundsSpecified)
        MyBase.ScaleControl(factor, specified)
        ' The stored state images go through the same ScaleImage call and factor as the displayed
        ' image, so a later toggle swaps in an image of matching scale.
        _CollapsedImage = TurningControls.DrawingCommon.ScaleImage(_CollapsedImage, factor)
        _ExpandedImage = TurningControls.DrawingCommon.ScaleImage(_ExpandedImage, factor)
        Dim img = Me.Image
        Dim scaledImage = TurningControls.DrawingCommon.ScaleImage(img, factor)
        Me.Image = img
        Me.Image = scaledImage
    End Sub

    ''' <summary>
    ''' Supplies the custom accessible object so assistive tools can read the expanded or collapsed
    ''' state.
    ''' </summary>
    Protected Overrides Function CreateAccessibilityInstance() As AccessibleObject
        Return New TTExpandButtonAccessibleObject(Me)
    End Function

    Public Class TTExpandButtonAccessibleObject
        Inherits ButtonBase.ButtonBaseAccessibleObject

        Private _myButton As TTExpandButton

        Public Sub New(ByVal owner As TTExpandButton)
            MyBase.New(owner)
            _myButton = owner
        End Sub

        ''' <summary>
        ''' Returns only the Expanded or Collapsed flag, in place of the state the base object would
        ''' report.
        ''' </summary>
        Public Overrides ReadOnly Property State() As AccessibleStates
            Get
                If _myButton.Expanded Then
                    Return AccessibleStates.Expanded
                Else
                    Return AccessibleStates.Collapsed
                End If
            End Get
        End Property
    End Class

#End Region

#Region "Changing it's state"
    <System.ComponentModel.Category("Appearance"), System.ComponentModel.DefaultValue(True), System.ComponentModel.Description("Whether the expansion occurs all at once or over a short period of time.")> _
    Public Property HasTransition() As Boolean
        Get
            Return _HasTransition
        End Get
        Set(ByVal Value As Boolean)
            _HasTransition = Value
        End Set
    End Property

    Public Event ExpandedChanged()

    <System.ComponentModel.Category("Appearance"), System.ComponentModel.DefaultValue(False), System.ComponentModel.Description("The current expanded state of the panel.")> _
    Public Property Expanded() As Boolean
        Get
            Return (_expanded)
        End Get
        Set(ByVal Value As Boolean)
            ' Assigning the current value does nothing, so ExpandedChanged fires only on a real
            ' change. A click always flips the value, so every click raises it.
            If _expanded <> Value Then
                _expanded = Value
                UpdatePanelState()
                ' The child id -1 aims the state-change notification at the button itself rather
                ' than at a child element.
                Me.AccessibilityNotifyClients(AccessibleEvents.StateChange, -1)
                RaiseEvent ExpandedChanged()
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValueAttribute(GetType(Object), Nothing)> _
    Public Property ExpandablePanel() As Panel
        Get
            Return (_panel)
        End Get
        Set(ByVal Value As Panel)
            ' Assigning a panel does not apply the current state to it; its visibility is synced
            ' at the next Expanded change or VisibleChanged.
            _panel = Value
        End Set
    End Property

    ''' <summary>
    ''' A defined image for the expanded state.
    ''' </summary>
    <System.ComponentModel.Category("Appearance"), System.ComponentModel.Description("Defines the image used when the Panel is expanded.")> _
    Public Property ExpandedImage() As Image
        Get
            Return _ExpandedImage
        End Get
        Set(ByVal Value As Image)
            _ExpandedImage = Value
            Me.Invalidate()
            ' This setter re-applies the state, so the new image shows at once. The CollapsedImage
            ' setter does not, so a new collapsed image appears only after the next state change
            ' or ExpandedImage assignment.
            UpdatePanelState()
        End Set
    End Property

    ''' <summary>
    ''' A defined image for the collapsed state.
    ''' </summary>
    <System.ComponentModel.Category("Appearance"), System.ComponentModel.Description("Defines the image used when the Panel is collapsed.")> _
    Public Property CollapsedImage() As Image
        Get
            Return _CollapsedImage
        End Get
        Set(ByVal Value As Image)
            _CollapsedImage = Value
            Me.Invalidate()
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Changes the state of the shown panel.
    ''' </summary>
    Private Sub UpdatePanelState()
        If Expanded Then

            Me.Image = _ExpandedImage
        Else
            Me.Image = _CollapsedImage
        End If
        If _panel IsNot Nothing Then
            ' Visibility is copied straight from the flag: collapsing hides the panel and
            ' expanding shows it.
            _panel.Visible = _expanded
        End If

    End Sub
#End Region

#Region "Button Click"
    Private Sub TTExpandButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
        ' Toggles through the property rather than the field, so the guarded setter runs every
        ' side effect.
        Expanded = Not _expanded
    End Sub
#End Region

#Region "Appearance"

    Private Sub TTExpandButton_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If _panel IsNot Nothing Then
            ' When the button is shown again while collapsed, the panel is left as it is, which is
            ' hidden from the earlier branch or from the collapse.
            If Not Me.Visible Then
                _panel.Visible = False
            Else
                If Expanded Then
                    _panel.Visible = True
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
        MyBase.OnPaint(pevent)
    End Sub
#End Region 'Appearance
End Class
